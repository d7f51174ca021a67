' Records which existing individuals a new individual was matched against as possible duplicates.
' LogAudit reduces the search results to their IDs and passes them to the common data service's
' WriteAudit, together with the new ID.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DuplicateAudit
    Inherits ModelBase
    Public Property IndividualID As Integer

    Public Property DuplicateAuditDetails As List(Of DuplicateAuditDetail)
        Get
            Return m_DuplicateAuditDetails
        End Get
        Set(ByVal value As List(Of DuplicateAuditDetail))
            m_DuplicateAuditDetails = value
        End Set
    End Property
    Private m_DuplicateAuditDetails As New List(Of DuplicateAuditDetail)

#Region "Service Methods"
    Public Shared Sub LogAudit(NewIndividualID As Integer, Matches As List(Of IndividualDuplicateSearchResult))
        Dim _Service As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        ' Select throws when Matches is Nothing. An empty Matches passes an empty ID list.
        _Service.WriteAudit(NewIndividualID, Matches.Select(Function(_Item) _Item.ID).ToList())
    End Sub

#End Region

End Class

<DataContract()>
Public Class DuplicateAuditDetail
    Inherits ModelBase
    <DataMember()> Public Property IndividualID As Integer
    <DataMember()> Public Property AuditID As Integer
    <DataMember()> Public Property DuplicateAuditID As Integer

    Public Property DuplicateAudit As DuplicateAudit

End Class
