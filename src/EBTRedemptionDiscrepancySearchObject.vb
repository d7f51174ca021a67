' Extends a redemption discrepancy with the details a search result shows: the redemption
' transaction, participation month, family, food subcategory, UPC and NTE figures, vendor name and
' card deactivation data. The class only stores these values, and whoever builds the object fills
' them in. Description reads them to compose one readable sentence, chosen by the discrepancy
' type. GetRedemptionDiscrepancy goes the other way: it copies only the core discrepancy fields
' into a new plain EBTRedemptionDiscrepancy, so the extra display values are left behind.
Imports System.Runtime.Serialization
Partial Public Class EBTRedemptionDiscrepancySearchObject
    Inherits EBTRedemptionDiscrepancy

#Region " Properties "
    Private _RedemptionTransaction As EBTRedemptionTransaction
    <DataMember()>
    Public Property RedemptionTransaction() As EBTRedemptionTransaction
        Get
            Return _RedemptionTransaction
        End Get
        Set(ByVal value As EBTRedemptionTransaction)
            _RedemptionTransaction = value
        End Set
    End Property
    Private _ParticipationMonthID As Integer
    <DataMember()>
    Public Property ParticipationMonthID() As Integer
        Get
            Return _ParticipationMonthID
        End Get
        Set(ByVal value As Integer)
            _ParticipationMonthID = value
        End Set
    End Property
    Private _FamilyWicID As String
    <DataMember()>
    Public Property FamilyWicID() As String
        Get
            Return _FamilyWicID
        End Get
        Set(ByVal value As String)
            _FamilyWicID = value
        End Set
    End Property
    Private _FoodSubcategoryDescription As String
    <DataMember()>
    Public Property FoodSubcategoryDescription() As String
        Get
            Return _FoodSubcategoryDescription
        End Get
        Set(ByVal value As String)
            _FoodSubcategoryDescription = value
        End Set
    End Property
    ''' <summary>
    ''' Nullable, so an NTE discrepancy with no known limit shows the limit as an empty string in
    ''' Description, because String.Format prints a boxed empty nullable as nothing.
    ''' </summary>
    Private _NTE As Decimal?
    <DataMember()>
    Public Property NTE() As Decimal?
        Get
            Return _NTE
        End Get
        Set(ByVal value As Decimal?)
            _NTE = value
        End Set
    End Property
    Private _NTEApprovedDate As Date?
    <DataMember()>
    Public Property NTEApprovedDate() As Date?
        Get
            Return _NTEApprovedDate
        End Get
        Set(ByVal value As Date?)
            _NTEApprovedDate = value
        End Set
    End Property
    Private _UPCCode As String
    <DataMember()>
    Public Property UPCCode() As String
        Get
            Return _UPCCode
        End Get
        Set(ByVal value As String)
            _UPCCode = value
        End Set
    End Property
    Private _UPCID As Integer?
    <DataMember()>
    Public Property UPCID() As Integer?
        Get
            Return _UPCID
        End Get
        Set(ByVal value As Integer?)
            _UPCID = value
        End Set
    End Property
    ''' <summary>
    ''' Held as text and placed into the NTEExceeded sentence exactly as stored, with no number
    ''' formatting.
    ''' </summary>
    Private _UPCPurchaseAmount As String
    <DataMember()>
    Public Property UPCPurchaseAmount() As String
        Get
            Return _UPCPurchaseAmount
        End Get
        Set(ByVal value As String)
            _UPCPurchaseAmount = value
        End Set
    End Property
    Private _VendorName As String
    <DataMember()>
    Public Property VendorName() As String
        Get
            Return _VendorName
        End Get
        Set(ByVal value As String)
            _VendorName = value
        End Set
    End Property
    Private _CardNumber As String
    <DataMember()>
    Public Property CardNumber() As String
        Get
            Return _CardNumber
        End Get
        Set(ByVal value As String)
            _CardNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Not nullable, so if it is never set it stays Date.MinValue, and the card deactivation
    ''' sentence prints that value.
    ''' </summary>
    Private _CardDeactivationDate As Date
    <DataMember()>
    Public Property CardDeactivationDate() As Date
        Get
            Return _CardDeactivationDate
        End Get
        Set(ByVal value As Date)
            _CardDeactivationDate = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other properties it has no DataMember attribute, and nothing in this class reads
    ''' it.
    ''' </summary>
    Private _ParticipationMonthDescription As String
    Public Property ParticipationMonthDescription() As String
        Get
            Return _ParticipationMonthDescription
        End Get
        Set(ByVal Value As String)
            _ParticipationMonthDescription = Value
        End Set
    End Property
#End Region

#Region " Methods "

    ''' <summary>
    ''' Reads RedemptionTransaction without a Nothing check, so it must be assigned before this
    ''' property is read. Each case also needs the fields that its own sentence uses.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            ' Without a vendor transaction time every sentence would lack its purchase date, so
            ' the property returns an empty string at this point. This also means the .Value calls
            ' on that time further down never meet an empty value.
            If RedemptionTransaction.VendorTransactionDateTime Is Nothing Then Return String.Empty

            ' An id that matches none of the five listed discrepancy types falls through to Case
            ' Else and produces an empty string.
            Select Case RedemptionDiscrepancyId
                Case Utility.Enumerations.EBTRedemptionDiscrepancyType.ExceededIssuance
                    Return String.Format("The redemption associated to the Unique Transaction ID {0} for Food Subcategory {1} exceeded the known Issuance Quantity for the Month.", RedemptionTransaction.EBTUniqueTransactionID, Me.FoodSubcategoryDescription)
                Case Utility.Enumerations.EBTRedemptionDiscrepancyType.PurchaseNotWithinFDTSandLDTS
                    ' Calls .Value on FirstUseDate and LastUseDate, so both must be set for this
                    ' case. They print as short dates, while the purchase time keeps its time of
                    ' day.
                    Return String.Format("The Purchase was outside of the timeframe; the FDTS was {0}, the LDTS was {1} and the Vendor transacted the purchase on {2}.", RedemptionTransaction.FirstUseDate.Value.ToShortDateString(), RedemptionTransaction.LastUseDate.Value.ToShortDateString(), RedemptionTransaction.VendorTransactionDateTime.Value.ToString())
                Case Utility.Enumerations.EBTRedemptionDiscrepancyType.VendorOutSideOfOperatingHours
                    ' Fills the vendor number slot with VendorName and passes the nullable time
                    ' straight to String.Format, which prints it with default formatting.
                    Return String.Format("The Purchase occurred to Vendor #{0}, outside of their authorized timeframes. Purchase date and time was {1}.", VendorName, RedemptionTransaction.VendorTransactionDateTime)
                Case Utility.Enumerations.EBTRedemptionDiscrepancyType.CardValueAfterCardDeactivation
                    Return String.Format("The Purchase occurred after the Card was Deactivated. Purchase Date was {0}. Card # {1} was deactivated on {2}.", RedemptionTransaction.VendorTransactionDateTime.Value.ToString(), Me.CardNumber, Me.CardDeactivationDate.ToString())
                Case Utility.Enumerations.EBTRedemptionDiscrepancyType.NTEExceeded
                    ' NTEApprovedDate must be set here because .Value is called on it. For
                    ' example, UPCPurchaseAmount "1.25" with NTE 4.00 gives "...was for 1.25 more
                    ' than the NTE 4.00 approved on ...".
                    Return String.Format("The Purchase on {0} of UPC Code {1} was for {2} more than the NTE {3} approved on {4}.", RedemptionTransaction.VendorTransactionDateTime.Value.ToString(), Me.UPCCode, Me.UPCPurchaseAmount, Me.NTE, Me.NTEApprovedDate.Value.ToString())
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property


    ''' <summary>
    ''' Copies nine values, from the discrepancy type id through IsDismissed, onto a fresh
    ''' EBTRedemptionDiscrepancy. Search-only properties such as RedemptionTransaction, VendorName
    ''' and UPCCode are not carried over.
    ''' </summary>
    Public Function GetRedemptionDiscrepancy() As EBTRedemptionDiscrepancy
        Dim discrepancy As EBTRedemptionDiscrepancy = New EBTRedemptionDiscrepancy()
        discrepancy.RedemptionDiscrepancyId = RedemptionDiscrepancyId
        discrepancy.EBTRedemptionTransactionID = EBTRedemptionTransactionID
        discrepancy.FamilyID = FamilyID
        discrepancy.IndividualID = IndividualID
        discrepancy.MockParticipantID = MockParticipantID
        discrepancy.NTEUPCID = NTEUPCID
        discrepancy.FoodSubcategoryID = FoodSubcategoryID
        discrepancy.CardDeactivationID = CardDeactivationID
        discrepancy.IsDismissed = IsDismissed
        Return discrepancy
    End Function

#End Region
End Class
