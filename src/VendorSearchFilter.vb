' Turns vendor search criteria into named parameters; the block compiles only when NoMap is not
' defined. Callers set properties directly or through AddSortFields and AddShowClosedVendors.
' Those two methods change SortFields and VendorStatusIDs, which ToObjectParameters later reads as
' the Sort and StatusIDs entries. CreateNonPagingFilter returns a filter that fetches everything
' in one large page. The training compliance search passes its agency IDs and two configured day
' limits to the vendor data service.
#If Not NoMap Then
Imports Tormevo.Model.Lookup
Imports System.ComponentModel
Imports System.Runtime.Serialization

''' <summary>
''' Only members marked DataMember are serialized, so a new criterion needs that attribute to cross
''' the contract.
''' </summary>
<DataContract>
Public Class VendorSearchFilter
    <DataMember> Public Property VendorName() As String
    <DataMember> Public Property LocalAgencyIDs() As List(Of Integer)
    <DataMember> Public Property PeerGroupIDs() As List(Of Integer)
    <DataMember> Public Property VendorParentID() As Integer?
    <DataMember> Public Property VendorStatusIDs() As List(Of Integer)
    <DataMember> Public Property VendorWicId() As String
    <DataMember> Public Property GeographicAreaIDs() As List(Of Integer)
    <DataMember> Public Property StoreTypeIDs() As List(Of Integer)
    <DataMember> Public Property VendorAppID() As String
    <DataMember> Public Property HasOpenInvestigation() As Boolean
    <DataMember> Public Property HighRisk() As Boolean
    <DataMember> Public Property OpenMonitoringVisit() As Boolean
    <DataMember> Public Property SNAPID() As String
    <DataMember> Public Property Phone() As String
    <DataMember> Public Property Address() As String
    <DataMember> Public Property OwnerLastName() As String
    <DataMember> Public Property ContractExpiresInDays() As Integer?
    <DataMember> Public Property StartRow() As Integer
    <DataMember> Public Property RecordsPerPage() As Integer
    <DataMember> Public Property CountOnly() As Boolean
    <DataMember> Public Property Probationable() As Boolean?
    <DataMember> Public Property VendorIDs() As List(Of Integer)
    <DataMember> Public Property IncludeUnsubmittedVendors() As Boolean
    <DataMember> Public Property SortFields() As List(Of SortDescription)

    ''' <summary>
    ''' Non-empty lists become one comma-joined string, so {4, 9} gives "4,9", and an empty or
    ''' Nothing list adds no entry. Scalar criteria are always added, even when they are Nothing or
    ''' False. The keys StatusIDs, VendorWicID, PHONE, ProbationEndingDays and Sort are literals, so
    ''' renaming those properties leaves those keys unchanged.
    ''' </summary>
    Public Function ToObjectParameters() As ObjectParameters
        Dim p As New ObjectParameters

        If PeerGroupIDs IsNot Nothing AndAlso PeerGroupIDs.Any Then
            p.Add(NameOf(Me.PeerGroupIDs), String.Join(",", Me.PeerGroupIDs))
        End If

        If LocalAgencyIDs IsNot Nothing AndAlso LocalAgencyIDs.Any Then
            p.Add(NameOf(Me.LocalAgencyIDs), String.Join(",", Me.LocalAgencyIDs))
        End If


        If VendorStatusIDs IsNot Nothing AndAlso VendorStatusIDs.Any Then
            p.Add("StatusIDs", String.Join(",", Me.VendorStatusIDs))
        End If

        p.Add(NameOf(Me.VendorName), Me.VendorName)
        p.Add(NameOf(Me.VendorParentID), Me.VendorParentID)
        p.Add("VendorWicID", Me.VendorWicId)
        p.Add(NameOf(Me.VendorAppID), Me.VendorAppID)

        If GeographicAreaIDs IsNot Nothing AndAlso GeographicAreaIDs.Any Then
            p.Add(NameOf(Me.GeographicAreaIDs), String.Join(",", GeographicAreaIDs))
        End If
        If StoreTypeIDs IsNot Nothing AndAlso StoreTypeIDs.Any Then
            p.Add(NameOf(Me.StoreTypeIDs), String.Join(",", StoreTypeIDs))
        End If
        p.Add(NameOf(Me.HasOpenInvestigation), Me.HasOpenInvestigation)
        p.Add(NameOf(Me.HighRisk), Me.HighRisk)
        p.Add(NameOf(Me.OpenMonitoringVisit), Me.OpenMonitoringVisit)
        p.Add(NameOf(Me.SNAPID), Me.SNAPID)
        p.Add("PHONE", Me.Phone)
        p.Add(NameOf(Me.Address), Me.Address)
        p.Add(NameOf(Me.OwnerLastName), OwnerLastName)
        p.Add(NameOf(Me.ContractExpiresInDays), Me.ContractExpiresInDays)
        p.Add(NameOf(Me.CountOnly), Me.CountOnly)
        p.Add(NameOf(Me.StartRow), StartRow)
        p.Add(NameOf(Me.RecordsPerPage), RecordsPerPage)

        p.Add(NameOf(Me.Probationable), Probationable)
        ' This value is not a filter property; it is read from SystemConfiguration on every call.
        p.Add("ProbationEndingDays", SystemConfiguration.Current.GetVendorProbationaryDays)

        If VendorIDs IsNot Nothing AndAlso VendorIDs.Any Then
            p.Add(NameOf(Me.VendorIDs), String.Join(",", Me.VendorIDs))
        End If

        p.Add(NameOf(Me.IncludeUnsubmittedVendors), IncludeUnsubmittedVendors)

        If SortFields IsNot Nothing AndAlso SortFields.Any Then
            ' GetSortString merges all collected SortFields into one Sort value, keeping the order
            ' in which AddSortFields added them.
            p.Add("Sort", SortDescription.GetSortString(Me.SortFields))
        End If
        Return p
    End Function

    ''' <summary>
    ''' Sets row 1 and 1,000,000 records per page, so one page holds any result up to that size; all
    ''' other criteria keep their defaults.
    ''' </summary>
    Public Shared Function CreateNonPagingFilter() As VendorSearchFilter
        Dim filter As New VendorSearchFilter()
        filter.StartRow = 1
        filter.RecordsPerPage = 1000000
        Return filter
    End Function

    ''' <summary>
    ''' Maps display column names to sortable expressions, then appends one SortDescription. A blank
    ''' ColumnName returns before SortFields is created.
    ''' </summary>
    Public Sub AddSortFields(ByVal ColumnName As String, SortDirection As String)
        'check ColumnName
        If String.IsNullOrWhiteSpace(ColumnName) Then Exit Sub
        If SortFields Is Nothing Then SortFields = New List(Of SortDescription)
        Select Case ColumnName
            Case "FullAddress"
                ColumnName = "Address1"
                Exit Select
            Case "StatusDisplay"
                'update sort fields to order by vendor sort order
                Dim i As Integer = 0
                Dim sb As New System.Text.StringBuilder
                ' Statuses are ranked by Name. For example, A (ID 2) and B (ID 5) give "CASE WHEN
                ' Status = 2 THEN 0 WHEN Status = 5 THEN 1 END ", so rows sort by status name, not
                ' by ID.
                For Each Status In Configuration.Current.VendorAuthorizationStatuses.OrderBy(Function(s) s.Name)
                    Dim sbExpression As String
                    If sb.Length = 0 Then sb.Append("CASE ")
                    sbExpression = "WHEN Status = " & Status.ID.ToString & " THEN " & i.ToString & " "
                    sb.Append(sbExpression)
                    i += 1
                Next
                sb.Append("END ")
                ColumnName = sb.ToString
        End Select

        ' Blank text, or text containing ASC in any letter case, sorts ascending; any other text,
        ' such as "DESC", sorts descending.
        If String.IsNullOrWhiteSpace(SortDirection) OrElse SortDirection.ToUpper.Contains("ASC") Then
            SortFields.Add(New SortDescription(ColumnName, ListSortDirection.Ascending))
        Else
            SortFields.Add(New SortDescription(ColumnName, ListSortDirection.Descending))
        End If
    End Sub
    ''' <summary>
    ''' True clears VendorStatusIDs, so no StatusIDs parameter is sent. False or Nothing replaces
    ''' any earlier list with the four fixed IDs.
    ''' </summary>
    Public Sub AddShowClosedVendors(showClosedVendors As Boolean?)
        If showClosedVendors = True Then
            VendorStatusIDs = Nothing
        Else
            VendorStatusIDs = New List(Of Integer)
            VendorStatusIDs.Add(0)
            VendorStatusIDs.Add(1)
            VendorStatusIDs.Add(3)
            VendorStatusIDs.Add(6)
        End If
    End Sub
End Class


<DataContract>
Public Class VendorSearchResultCount
    <DataMember> Public Property Count As Integer
End Class
<DataContract>
Public Class VendorTrainingComplianceSearchResult
    <DataMember> Public Property VendorID As Integer
    <DataMember> Public Property VendorWICId As String
    <DataMember> Public Property Name As String
    <DataMember> Public Property LocalAgencyName As String
    <DataMember> Public Property HasNeverAttended As Boolean
    <DataMember> Public Property AnnualDaysDue As Integer?
    <DataMember> Public Property MandatoryDaysDue As Integer?

    ''' <summary>
    ''' Shared, so it needs no filter instance; it returns the data service's list directly.
    ''' </summary>
    Public Shared Function VendorTrainingComplianceSearch(LocalAgencyIDs As List(Of Integer)) As List(Of VendorTrainingComplianceSearchResult)
        Return DataServicesFactory.GetVendorDataservice.VendorTrainingComplianceSearch(SystemConfiguration.Current.VendorAnnualTrainingDueDays, SystemConfiguration.Current.VendorMandatoryTrainingDueDays, LocalAgencyIDs)
    End Function
End Class
#End If
