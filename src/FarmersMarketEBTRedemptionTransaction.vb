' Holds one farmers market EBT redemption transaction: who redeemed and at which vendor and peer
' group, the requested, paid, adjustment and discount amounts, EBT network identifiers,
' reconciliation state and its detail lines. The vendor and peer group display values are looked
' up from their IDs the first time a display property finds them blank, and they are then kept on
' the instance. Shared methods return lists of transactions from the food data service by serial
' number, EBA ID, individual and family within a date range, or food instrument.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Partial Public Class FarmersMarketEBTRedemptionTransaction
    Inherits ModelBase

#Region "Model Properties"
    <DataMember()>
    Public Property FamilyID As Integer?
    <DataMember()>
    Public Property MockParticipantID As Integer?
    <DataMember()>
    Public Property IndividualID As Integer?
    <DataMember()>
    Public Property FamilyWicID As String
    <DataMember()>
    Public Property FarmersMarketVendorID As Integer
    <DataMember()>
    Public Property StateAgencyID As Integer
    <DataMember()>
    Public Property PeerGroupID As Integer
    <DataMember()>
    Public Property IsDebit As Boolean
    <DataMember()>
    Public Property PaidDate As Date
    <DataMember()>
    Public Property RequestedAmount As Decimal
    <DataMember()>
    Public Property PaidAmount As Decimal
    <DataMember()>
    Public Property TotalNTEAdjustment As Decimal
    <DataMember()>
    Public Property DiscountAmount As Decimal
    <DataMember()>
    Public Property EBTUniqueTransactionID As String
    <DataMember()>
    Public Property EBTTransactionDateTime As Date
    <DataMember()>
    Public Property ctEBTRedemptionTransactionTypeID As Integer
    <DataMember()>
    Public Property lkEBTRejectionReasonID As Integer
    <DataMember()>
    Public Property EBTCardInventoryItemID As Integer?
    <DataMember()>
    Public Property FirstUseDate As Date?
    <DataMember()>
    Public Property LastUseDate As Date?
    <DataMember()>
    Public Property VendorTransactionDateTime As Date?
    <DataMember()>
    Public Property VendorCardTerminalId As String
    <DataMember()>
    Public Property ForwardingInstitutionId As String
    <DataMember()>
    Public Property ReceivingInstitutionId As String
    <DataMember()>
    Public Property AcquiringInstitutionId As String
    <DataMember()>
    Public Property IsReconciled As Boolean
    ''' <summary>
    ''' Has no DataMember attribute, so data contract serialization leaves out the participation
    ''' month.
    ''' </summary>
    Public Property ParticipationMonth As ParticipationMonth
    <DataMember()>
    Public Property FarmersMarketRedemptionPeriodID As Integer?
    <DataMember()>
    Public Property NTEAvg As Decimal?
    <DataMember()>
    Public Property NTEMax As Decimal?
#End Region

#Region "Collections"
''' <summary>
''' The getter creates an empty list on first read, and again after Nothing is assigned, so callers
''' reading the property never get Nothing.
''' </summary>
Private m_FMRedemptionTransactionDetails As List(Of FarmersMarketEBTRedemptionTransactionDetail)
<DataMember()>
Public Overridable Property FarmersMarketEBTRedemptionTransactionDetails As List(Of FarmersMarketEBTRedemptionTransactionDetail)
        Get
            If m_FMRedemptionTransactionDetails Is Nothing Then
                m_FMRedemptionTransactionDetails = New List(Of FarmersMarketEBTRedemptionTransactionDetail)
            End If
            Return m_FMRedemptionTransactionDetails
        End Get
        Set(value As List(Of FarmersMarketEBTRedemptionTransactionDetail))
            m_FMRedemptionTransactionDetails = value
        End Set
    End Property
''' <summary>
''' VendorWicId is serialized and is also overwritten by LoadVendorFields, so its value can come
''' either from the sender or from the vendor lookup.
''' </summary>
<DataMember()>
Public Property VendorWicId As String
#End Region

#Region "Field Properties"

    ''' <summary>
    ''' A blank VendorWicId triggers the vendor lookup, which replaces it with the vendor's Stamp.
    ''' If the vendor ID is not positive or no vendor is found, it stays blank and every later read
    ''' repeats the lookup.
    ''' </summary>
    Public ReadOnly Property VendorWicIdForDisplay As String
        Get
            If String.IsNullOrWhiteSpace(VendorWicId) Then
                LoadVendorFields()
            End If
            Return VendorWicId
        End Get
    End Property
    Private m_VendorName As String
    ''' <summary>
    ''' Reading this can also overwrite a VendorWicId that is already set, because LoadVendorFields
    ''' always sets both fields together from the same vendor.
    ''' </summary>
    Public ReadOnly Property Vendorname As String
        Get
            If String.IsNullOrWhiteSpace(m_VendorName) Then
                LoadVendorFields()
            End If
            Return m_VendorName
        End Get
    End Property
    Private m_PeerGroupName As String
    Public ReadOnly Property PeerGroupName As String
        Get
            ' The lookup runs on every read until it yields a non-blank name, so a missing peer
            ' group causes repeated lookups.
            If String.IsNullOrWhiteSpace(m_PeerGroupName) Then
                LoadPeerGroupFields()
            End If
            Return m_PeerGroupName
        End Get
    End Property

    Private Sub LoadVendorFields()
        ' IDs of 0 or below skip the lookup entirely and leave both fields as they are.
        If FarmersMarketVendorID > 0 Then
            Dim vendor As FarmersMarketVendor = FarmersMarketVendor.GetFarmersMarketVendorbyID(FarmersMarketVendorID)
            If vendor IsNot Nothing Then
                VendorWicId = vendor.Stamp
                m_VendorName = vendor.Name
            End If
        End If

    End Sub

    Private Sub LoadPeerGroupFields()
        If PeerGroupID > 0 Then
            Dim selectedPeerGroup As PeerGroup = PeerGroup.GetPeerGroup(PeerGroupID)
            If selectedPeerGroup IsNot Nothing Then
                ' The name is built from the loaded group's own ID. For example, group 4 named
                ' North gives "4 - North".
                m_PeerGroupName = selectedPeerGroup.ID.ToString() & " - " & selectedPeerGroup.Name
            End If
        End If

    End Sub
#End Region

#Region "Method Calls"
    ''' <summary>
    ''' Every lookup in this region calls the food data service directly and returns its list
    ''' without further filtering or caching.
    ''' </summary>
    Public Shared Function GetFarmersMarketEBTRedemptionTransactionBySerialNumber(SerialNumber As Decimal) As List(Of FarmersMarketEBTRedemptionTransaction)
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketEBTRedemptionTransactionBySerialNumber(SerialNumber)
    End Function
    Public Shared Function GetFarmersMarketEBTRedemptionTransactionByEBAID(EBANumber As Integer) As List(Of FarmersMarketEBTRedemptionTransaction)
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketEBTRedemptionTransactionByEBAID(EBANumber)
    End Function

    ''' <summary>
    ''' StartDate and EndDate are passed unchanged, so whether the range includes its ends is
    ''' decided by the service.
    ''' </summary>
    Public Shared Function GetFarmersMarketEBTRedemptionTransaction(IndividualID As Integer, FamilyID As Integer, StartDate As Date, EndDate As Date) As List(Of FarmersMarketEBTRedemptionTransaction)
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketEBTRedemptionTransaction(IndividualID, FamilyID, StartDate, EndDate)
    End Function

    Public Shared Function GetFarmersMarketEBTRedemptionTransactionByFoodInstrumentID(FoodInstrumentID As Integer, FamilyID As Integer, IndividualID As Integer) As List(Of FarmersMarketEBTRedemptionTransaction)
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketEBTRedemptionTransactionByFoodInstrumentID(FoodInstrumentID, FamilyID, IndividualID)
    End Function

#End Region
End Class
