' Defines the serializable contracts for a mass peer-group evaluation. MassPeerGroupEvalFilter
' carries peer group and vendor ID lists and turns them into a VendorSearchFilter.
' MassPeerGroupEvalItem is one vendor row holding its current, suggested and next-best peer
' groups, sales figures and selection flags. PeerFoodBasketTotal ranks a vendor's food basket
' price. Only members marked DataMember belong to the contracts, so the object-typed properties
' without it, such as VendorAuthorization and CurrentPeerGroup, are not part of the serialized
' shape.
Imports System.Runtime.Serialization

<DataContract>
Public Class MassPeerGroupEvalFilter

    <DataMember>
    Public Property PeerGroupIDs As List(Of Integer)
    <DataMember>
    Public Property VendorIDs As List(Of Integer)

    ''' <summary>
    ''' Builds a single unpaged search starting at row 1 with RecordsPerPage set to -1. Of the
    ''' item's members, only VendorIDs is copied, so PeerGroupIDs has no effect on the resulting
    ''' filter.
    ''' </summary>
    Public Shared Function ToVendorSearchFilter(ByVal Item As MassPeerGroupEvalFilter) As VendorSearchFilter
        Dim filter As New VendorSearchFilter
        filter.StartRow = 1
        filter.RecordsPerPage = -1

        ' A Nothing item is accepted and produces a filter with no vendor IDs.
        If Item IsNot Nothing Then
            filter.VendorIDs = Item.VendorIDs
        End If

        ' Status 1 is used only when no vendor list arrived, either because Item or Item.VendorIDs
        ' was Nothing. An empty but non-null list is copied as is and skips this fallback.
        If filter.VendorIDs Is Nothing Then
            filter.VendorStatusIDs = New List(Of Integer) From {1}
        End If

        Return filter
    End Function

End Class

<DataContract>
Public Class MassPeerGroupEvalItem
    <DataMember>
    Public Property VendorID As Integer
    <DataMember>
    Public Property WicID As String
    <DataMember>
    Public Property VendorAuthorizationID As Nullable(Of Integer)
    <DataMember>
    Public Property ctVendorAuthorizationStatusID As Nullable(Of Integer)
    ''' <summary>
    ''' Has no DataMember attribute, so only VendorAuthorizationID and the status ID above travel in
    ''' the contract.
    ''' </summary>
    Public Property VendorAuthorization As VendorAuthorization
    <DataMember>
    Public Property VendorOperationID As Integer
    Public Property VendorOperation As VendorOperation
    <DataMember>
    Public Property VendorName As String
    <DataMember>
    Public Property ParentID As Nullable(Of Integer)
    <DataMember>
    Public Property ParentName As String
    <DataMember>
    Public Property ParentOwner As String
    <DataMember>
    Public Property MajorityOwnerID As Nullable(Of Integer)
    <DataMember>
    Public Property MajorityOwnerName As String
    <DataMember>
    Public Property StoreTypeID As Nullable(Of Integer)
    <DataMember>
    Public Property StoreType As String
    <DataMember>
    Public Property Sales03Months As Nullable(Of Decimal)
    <DataMember>
    Public Property Sales06Months As Nullable(Of Decimal)
    <DataMember>
    Public Property Sales12Months As Nullable(Of Decimal)
    <DataMember>
    Public Property InitialAuthDate As Nullable(Of Date)
    <DataMember>
    Public Property CurrentPeerGroupAssignmentID As Nullable(Of Integer)
    Public Property CurrentPeerGroupAssignment As PeerGroupAssignment
    <DataMember>
    Public Property CurrentPeerGroupID As Integer
    Public Property CurrentPeerGroup As PeerGroup
    <DataMember>
    Public Property CurrentPeerGroupName As String
    <DataMember>
    Public Property PeerGroupChangeDate As Nullable(Of Date)

    ''' <summary>
    ''' The suggested and next-best choices each pair an ID with a name and a selection flag.
    ''' Nothing in this class keeps SelectedSuggested, SelectedNextBest and Selected consistent with
    ''' one another.
    ''' </summary>
    <DataMember>
    Public Property SuggestedPeerGroupID As Integer
    <DataMember>
    Public Property SuggestedPeerGroupName As String
    <DataMember>
    Public Property SelectedSuggested As Boolean
    <DataMember>
    Public Property NextBestPeerGroupID As Integer
    <DataMember>
    Public Property NextBestPeerGroupName As String
    <DataMember>
    Public Property SelectedNextBest As Boolean
    <DataMember>
    Public Property Selected As Boolean
    <DataMember>
    Public Property Enabled As Boolean
    <DataMember>
    Public Property Applicant As Boolean
    <DataMember>
    Public Property Override As Boolean
    <DataMember>
    Public Property VendorsAnnualSales As Decimal
    <DataMember>
    Public Property VendorsNumberOfParticipantsServed As Integer
    <DataMember>
    Public Property VendorsPopulationCenterSize As Integer
    <DataMember>
    Public Property SelectedStateAgencyID As Nullable(Of Integer)
    <DataMember>
    Public Property GeographicAreaID As Nullable(Of Integer)
    Public Property GeographicArea As GeographicArea
    <DataMember>
    Public Property PhysicalZipCode As String
End Class

''' <summary>
''' A plain class with no DataContract attributes, holding a vendor's total food basket price
''' together with its Position and Percentile rank values.
''' </summary>
Public Class PeerFoodBasketTotal
    Public Property Position As Integer
    Public Property VendorId As Integer
    Public Property VendorName As String
    Public Property VendorWicId As String
    Public Property PriceSurveyId As Nullable(Of Integer)
    Public Property TotalFoodBasketPrice As Decimal
    Public Property Percentile As Integer
End Class
