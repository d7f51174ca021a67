' Declares serializable data shapes for sanction and EBT redemption work: criteria objects that
' describe a search, and rows that hold transaction, sanction or override payment details. Each
' class marked DataContract exposes only its DataMember properties to the data contract
' serializer, so a new property left without that attribute is not sent or received. The types
' hold no logic and share no state; callers fill the properties and read them back.
Imports System.Runtime.Serialization

<DataContract>
Public Class SanctionTransactionHistory
    <DataMember>
    Public Property ID As Integer
    <DataMember>
    Public Property TransactionDate As DateTime
    <DataMember>
    Public Property TransactionAmount As Decimal
    <DataMember>
    Public Property lkSanctionTransactionTypeID As Integer?
End Class

<DataContract>
Public Class SanctionFilter
    <DataMember>
    Property CaseNumber As String
    <DataMember>
    Property VendorName As String
    <DataMember>
    Property FirstName As String
    <DataMember>
    Property LastName As String
    <DataMember>
    Property ViewAll As Boolean
    ''' <summary>
    ''' SanctionType is a type nested inside Sanction, not declared in this file.
    ''' </summary>
    <DataMember>
    Property SanctionType As Sanction.SanctionType
End Class

<DataContract>
Public Class EBTRedemptionOverrideSearchCriteria
    ''' <summary>
    ''' This nullable filter and the nullable date bounds below can be left unset, which the plain
    ''' Boolean IncludePriorAdjustments cannot.
    ''' </summary>
    <DataMember>
    Public Property StateAgencyID As Integer?
    <DataMember>
    Public Property VendorWICIDNumber As String

    <DataMember>
    Public Property VendorName As String

    <DataMember>
    Public Property PeerGroupName As String

    <DataMember>
    Public Property CorporateParentName As String

    <DataMember>
    Public Property StartDate As Date?

    <DataMember>
    Public Property EndDate As Date?

    <DataMember>
    Public Property UniqueRedemptionNumber As String

    <DataMember>
    Public Property FamilyFirstName As String

    <DataMember>
    Public Property FamilyLastName As String

    <DataMember>
    Public Property FamilyID As String

    <DataMember>
    Public Property SelectedFoodCategoryID As Integer?

    <DataMember>
    Public Property SelectedFoodSubcategoryID As Integer?

    <DataMember>
    Public Property SelectedUPCID As Integer?

    <DataMember>
    Public Property IncludePriorAdjustments As Boolean
End Class

<DataContract>
Public Class EBTRedemptionOverridePayment
    <DataMember>
    Public Property UniqueTransactionNumber As String

    <DataMember>
    Public Property VendorName As String

    <DataMember>
    Public Property VendorID As Integer

    <DataMember>
    Public Property VendorWICID As Integer

    <DataMember>
    Public Property AdjustedAmount As Decimal?

    <DataMember>
    Public Property AdjustedByUser As String

    <DataMember>
    Public Property AdjustedDate As Date?

    <DataMember>
    Public Property ACHPaymentRequestTrace As String
    <DataMember>
    Public Property ACHFileName As String
    <DataMember>
    Public Property ACHPaymentRequestTransmittedDateTime As Date?

    ''' <summary>
    ''' Despite its ID-style name, this holds a whole EBTACHPaymentRequest object rather than an
    ''' integer key.
    ''' </summary>
    <DataMember>
    Public Property ACHPaymentID As EBTACHPaymentRequest

    <DataMember>
    Public Property EBTRedemptionOverride As EBTRedemptionOverride

    <DataMember>
    Public Property canDelete As Boolean

    <DataMember>
    Public Property VendorWicIdForDisplay As String
End Class

''' <summary>
''' Unlike the classes around it, this one has no data contract attributes and holds a single
''' integer.
''' </summary>
Public Class EBTTransactionByVendorSearchCount
    Public Property Count As Integer
End Class

<DataContract>
Public Class EBTTransactionByVendorSearchCriteria
    <DataMember>
    Public Property StartDate As Date?
    <DataMember>
    Public Property EndDate As Date?
    <DataMember>
    Public Property VendorID As Integer?
    ''' <summary>
    ''' StartRow and TakeRecordCount are plain integers, so both default to zero when a caller
    ''' leaves them unset.
    ''' </summary>
    <DataMember>
    Public Property StartRow As Integer
    <DataMember>
    Public Property TakeRecordCount As Integer
    <DataMember>
    Public Property SortFields As List(Of SortDescription)
    <DataMember>
    Public Property CountOnly As Boolean
End Class
