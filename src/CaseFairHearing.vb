' Holds one fair hearing against a case file as field-backed data-contract properties. An
' unserialized SanctionStatus resolves the nullable lkSanctionStatusID against
' Configuration.Current and caches the result. Save passes the object to the family data service
' and returns that service's integer result.
Imports System.Runtime.Serialization
Imports Tormevo.Common.WebServices


<DataContract()>
Partial Public Class CaseFairHearing
   Inherits ModelBase

   Private _CaseFileID As Integer
   <DataMember()>
   Public Overridable Property CaseFileID As Integer
      Get
         Return _CaseFileID
      End Get
      Set(ByVal value As Integer)
         _CaseFileID = value
      End Set
   End Property

   Private _HearingDate As Date
   <DataMember()>
   Public Overridable Property HearingDate As Date
      Get
         Return _HearingDate
      End Get
      Set(ByVal value As Date)
         _HearingDate = value
      End Set
   End Property

   Private _RulingOfficer As String
   <DataMember()>
   Public Overridable Property RulingOfficer As String
      Get
         Return _RulingOfficer
      End Get
      Set(ByVal value As String)
         _RulingOfficer = value
      End Set
   End Property

   Private _Location As String
   <DataMember()>
   Public Overridable Property Location As String
      Get
         Return _Location
      End Get
      Set(ByVal value As String)
         _Location = value
      End Set
   End Property

   Private _CommentThreadID As Integer?
   <DataMember()>
   Public Overridable Property CommentThreadID As Integer?
      Get
         Return _CommentThreadID
      End Get
      Set(ByVal value As Integer?)
         _CommentThreadID = value
      End Set
   End Property

   ''' <summary>
   ''' Nothing here means no sanction status, and SanctionStatus then returns Nothing.
   ''' </summary>
   Private _lkSanctionStatusID As Integer?
   <DataMember()>
   Public Overridable Property lkSanctionStatusID As Integer?
      Get
         Return _lkSanctionStatusID
      End Get
      Set(ByVal value As Integer?)
         _lkSanctionStatusID = value
      End Set
   End Property

   ''' <summary>
   ''' The status is resolved on first read, and only when this field is empty and
   ''' lkSanctionStatusID is neither Nothing nor 0. Single throws if the configured statuses hold no
   ''' match or several matches. The cached object is kept even if lkSanctionStatusID is later
   ''' changed directly.
   ''' </summary>
   Private m_SanctionStatus As Lookup.SanctionStatus
   Public Property SanctionStatus As Lookup.SanctionStatus
      Get
         If m_SanctionStatus Is Nothing AndAlso lkSanctionStatusID <> 0 Then
            m_SanctionStatus = Configuration.Current.SanctionStatuses.Where(Function(_Item) _Item.ID = lkSanctionStatusID).Single
         End If
         Return m_SanctionStatus
      End Get
      Set(ByVal value As Lookup.SanctionStatus)
         ' The value needs to be non-Nothing, since its ID is copied into lkSanctionStatusID.
         m_SanctionStatus = value
         lkSanctionStatusID = value.ID
      End Set
   End Property

   Public Shared Function Save(ByVal _CaseFairHearing As CaseFairHearing) As Int32
      Return DataServicesFactory.GetFamilyDataservice.SaveCaseFairHearing(_CaseFairHearing)
   End Function

End Class
