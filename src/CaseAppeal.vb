' Holds one appeal recorded against a case file. Plain data-contract properties carry the raw IDs
' that are serialized. Three unserialized properties turn the nullable lookup IDs into lookup
' objects taken from Configuration.Current and cache them. Setting one of those object properties
' also writes its ID, so the object and the ID stay in step when they are changed that way. Save
' hands the whole object to the family data service and returns the integer that the service gives
' back.
Imports System.Runtime.Serialization
Imports Tormevo.Common.WebServices

<DataContract()>
Partial Public Class CaseAppeal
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

   Private _RequestedDate As Date
   <DataMember()>
   Public Overridable Property RequestedDate As Date
      Get
         Return _RequestedDate
      End Get
      Set(ByVal value As Date)
         _RequestedDate = value
      End Set
   End Property

   ''' <summary>
   ''' This ID is nullable, so an appeal may have no reason; both Nothing and 0 make
   ''' CaseAppealReason return Nothing without searching.
   ''' </summary>
   Private _ctCaseAppealReasonID As Integer?
   <DataMember()>
   Public Overridable Property ctCaseAppealReasonID As Integer?
      Get
         Return _ctCaseAppealReasonID
      End Get
      Set(ByVal value As Integer?)
         _ctCaseAppealReasonID = value
      End Set
   End Property

   Private _NameOfAppellant As String
   <DataMember()>
   Public Overridable Property NameOfAppellant As String
      Get
         Return _NameOfAppellant
      End Get
      Set(ByVal value As String)
         _NameOfAppellant = value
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

   Private _lkCaseAppealStatusID As Integer?
   <DataMember()>
   Public Overridable Property lkCaseAppealStatusID As Integer?
      Get
         Return _lkCaseAppealStatusID
      End Get
      Set(ByVal value As Integer?)
         _lkCaseAppealStatusID = value
      End Set
   End Property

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
   ''' The reason is looked up on first read and then cached here. The lookup runs only when this
   ''' field is empty and the ID is neither Nothing nor 0; a Nothing ID makes the comparison
   ''' Nothing, which If treats as False. Single throws unless exactly one configured reason has
   ''' that ID, for example ID 4 with no reason 4 configured. Changing ctCaseAppealReasonID directly
   ''' afterwards does not clear this cache.
   ''' </summary>
   Private m_CaseAppealReason As Lookup.CaseAppealReason
   Public Property CaseAppealReason As Lookup.CaseAppealReason
      Get
         If m_CaseAppealReason Is Nothing AndAlso ctCaseAppealReasonID <> 0 Then
            m_CaseAppealReason = Configuration.Current.CaseAppealReasons.Where(Function(_Item) _Item.ID = ctCaseAppealReasonID).Single
         End If
         Return m_CaseAppealReason
      End Get
      Set(ByVal value As Lookup.CaseAppealReason)
         ' The value must not be Nothing, because its ID is read to keep ctCaseAppealReasonID in
         ' step.
         m_CaseAppealReason = value
         ctCaseAppealReasonID = value.ID
      End Set
   End Property

   ''' <summary>
   ''' Uses the same lazy, cached lookup as CaseAppealReason, keyed on lkCaseAppealStatusID against
   ''' the configured appeal statuses.
   ''' </summary>
   Private m_CaseAppealStatus As Lookup.CaseAppealStatus
   Public Property CaseAppealStatus As Lookup.CaseAppealStatus
      Get
         If m_CaseAppealStatus Is Nothing AndAlso lkCaseAppealStatusID <> 0 Then
            m_CaseAppealStatus = Configuration.Current.CaseAppealStatuses.Where(Function(_Item) _Item.ID = lkCaseAppealStatusID).Single
         End If
         Return m_CaseAppealStatus
      End Get
      Set(ByVal value As Lookup.CaseAppealStatus)
         m_CaseAppealStatus = value
         lkCaseAppealStatusID = value.ID
      End Set
   End Property

   Private m_SanctionStatus As Lookup.SanctionStatus
   Public Property SanctionStatus As Lookup.SanctionStatus
      Get
         If m_SanctionStatus Is Nothing AndAlso lkSanctionStatusID <> 0 Then
            m_SanctionStatus = Configuration.Current.SanctionStatuses.Where(Function(_Item) _Item.ID = lkSanctionStatusID).Single
         End If
         Return m_SanctionStatus
      End Get
      Set(ByVal value As Lookup.SanctionStatus)
         m_SanctionStatus = value
         lkSanctionStatusID = value.ID
      End Set
   End Property

   ''' <summary>
   ''' Returns whatever Int32 SaveCaseAppeal yields; this class does not use that value to update
   ''' its own fields.
   ''' </summary>
   Public Shared Function Save(ByVal _CaseAppeal As CaseAppeal) As Int32
      Return DataServicesFactory.GetFamilyDataservice.SaveCaseAppeal(_CaseAppeal)
   End Function

End Class
