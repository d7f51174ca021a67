' Models a farmers market food instrument and links it to its family, clinic, creation status and
' participation rows. Family, Clinic and FICreationStatus are loaded on demand: from CACHE, from
' Clinic.GetClinic and from the configured status list. AddOrUpdate sends the instrument to the
' food data service, which fills two ID lists. It then writes those IDs back onto the
' participation rows by position. The shared methods pass straight through to the food or
' inventory data services.
Imports System.Data.SqlClient
Imports Tormevo.Enumerations
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Messaging
Imports System.Runtime.Serialization

''' <summary>
'''     Represents a food instrument.
''' </summary>
''' <remarks></remarks>
Public Class FarmersMarketFoodInstrument
    Inherits ModelBase

    ''' <summary>
    ''' Backing field for Family; whenever FamilyID is positive, the getter overwrites it from
    ''' CACHE.
    ''' </summary>
    Private m_Family As Family
    Private m_Clinic As Clinic
    ''' <summary>
    ''' Filled once from configuration, so changing FICreationStatusID after the first read does not
    ''' refresh it.
    ''' </summary>
    Private m_FICreationStatus As Lookup.FICreationStatus
    ''' <summary>
    ''' Stays Nothing until the property getter creates an empty list.
    ''' </summary>
    Private m_FarmersMarketFoodInstrumentParticipations As IList(Of FarmersMarketFoodInstrumentParticipation)

#Region "Properties"
    ''' <summary>
    '''     Gets the associated family ID.
    ''' </summary>
    ''' <value>An integer representing the associated family ID.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property FamilyID As Integer?

    <DataMember()>
    Public Property ClinicID As Integer?

    ''' <summary>
    '''     Gets or sets the serial number.
    ''' </summary>
    ''' <value>A decimal representing the serial number.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property SerialNumber As Decimal
    <DataMember()>
    Public Property IssuedDate As Date?
    <DataMember()>
    Public Property PrintDate As Date?
    <DataMember()>
    Public Property FirstUseDate As Date?
    <DataMember()>
    Public Property LastUseDate As Date?
    <DataMember()>
    Public Property FICreationStatusID As Integer
    <DataMember()>
    Public Property ObligationAmount As Decimal?
    <DataMember()>
    Public Property PresentmentAmount As Decimal?
    <DataMember()>
    Public Property PaidAmount As Decimal?
    <DataMember()>
    Public Property ExpirationDate As Date?
    <DataMember()>
    Public Property FarmersMarketVendorID As Integer?
    <DataMember()>
    Public Property PeerGroupID As Integer?
    <DataMember()>
    Public Property FoodInstrumentTypeID As Integer?
    <DataMember()>
    Public Property SignatureID As Integer?
    <DataMember()>
    Public Property SignatureParentGuardianCareTakerID As Integer?
    <DataMember()> _
    Public Property SignatureProxyID As Integer?
    <DataMember()>
    Public Property IsSenttoBank As Boolean?
    <DataMember()>
    Public Property PaidDate As Date?
    <DataMember()>
    Public Property StatusatRedemption As Integer?
    <DataMember()>
    Public Property PrintName As String
    <DataMember()>
    Public Property IndividualID As Integer?
    Public Property EBANumber As String
    Public Property FarmersMarketEBANumberID As Integer
    Public Property VoidedDate As Date?
    <DataMember()>
    Public Overridable Property FarmersMarketFoodInstrumentParticipations As IList(Of FarmersMarketFoodInstrumentParticipation)
        Get
            ' The getter never returns Nothing: a missing or cleared list is replaced by a new
            ' empty List on read.
            If m_FarmersMarketFoodInstrumentParticipations Is Nothing Then m_FarmersMarketFoodInstrumentParticipations = New List(Of FarmersMarketFoodInstrumentParticipation)
            Return m_FarmersMarketFoodInstrumentParticipations
        End Get
        Set(ByVal Value As IList(Of FarmersMarketFoodInstrumentParticipation))
            m_FarmersMarketFoodInstrumentParticipations = Value
        End Set
    End Property

    ''' <summary>
    '''     Gets the associated family for this food instrument.
    ''' </summary>
    ''' <value>A Family object.</value>
    ''' <remarks></remarks>
    Public Property Family() As Family
        Get
            ' With a positive FamilyID, every read fetches again from CACHE, replacing any object
            ' given to the setter. With FamilyID Nothing or zero or less, the setter's object is
            ' returned.
            If (FamilyID.HasValue AndAlso FamilyID.Value > 0) Then
                m_Family = CACHE.Retrieve(Of Family)(FamilyID.Value)
            End If
            Return m_Family
        End Get
        Set(ByVal Value As Family)
            m_Family = Value
            ' Assigning Nothing clears the cached object but leaves FamilyID as it was.
            If (Value IsNot Nothing) Then
                FamilyID = Value.ID
            End If
        End Set
    End Property

    <DataMember()>
    Public Property FICreationStatus As Lookup.FICreationStatus
        Get
            ' Maps status ID n to list position n − 1, for example ID 3 reads element 2, so the
            ' configured list must be ordered by ID from 1. ID zero or less leaves the property
            ' Nothing.
            If m_FICreationStatus Is Nothing And FICreationStatusID > 0 Then
                m_FICreationStatus = Configuration.Current.FICreationStatuses(FICreationStatusID - 1)
            End If
            Return m_FICreationStatus
        End Get
        Set(ByVal Value As Lookup.FICreationStatus)
            m_FICreationStatus = Value
        End Set
    End Property

    Public Property Clinic() As Clinic
        Get
            ' Loaded at most once; the setter does not change ClinicID, and a later ClinicID
            ' change is not picked up once a clinic is held.
            If m_Clinic Is Nothing AndAlso ClinicID.HasValue AndAlso ClinicID.Value > 0 Then
                m_Clinic = Tormevo.Model.Clinic.GetClinic(ClinicID.Value)
            End If
            Return m_Clinic
        End Get
        Set(ByVal Value As Clinic)
            m_Clinic = Value
        End Set
    End Property

    Public ReadOnly Property CurrentFarmersMarketStateEligibility As FarmersMarketStateEligibility
        Get
            ' Evaluated on each read and does not depend on this instrument's own values.
            Return FoodIssuance.GetFarmersMarketStateEligibilityforCurrentYear()
        End Get
    End Property

    Public ReadOnly Property IsFMEBT As Boolean
        Get
            ' Reads the system-wide setting, so every instrument returns the same value.
            Return SystemConfiguration.Current.IsFMEBT
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the data service's success flag. On failure the participation rows are left
    ''' unchanged.
    ''' </summary>
    Public Function AddOrUpdate() As Boolean
        Dim fmpIDs As New List(Of Integer)
        Dim participantIDs As New List(Of Integer)
        ' The service fills fmpIDs and participantIDs, and they are consumed by position.
        If DataServicesFactory.GetFoodDataService().AddOrUpdateFarmersMarketFoodInstrument(Me, ID, SerialNumber, fmpIDs, participantIDs) Then
            If FarmersMarketFoodInstrumentParticipations IsNot Nothing AndAlso FarmersMarketFoodInstrumentParticipations.Count > 0 Then
                ' The loop runs over fmpIDs, so both returned lists must be in the same order as
                ' FarmersMarketFoodInstrumentParticipations and no longer than it. Each row also
                ' needs a non-Nothing FarmersMarketParticipation. Example: two rows with fmpIDs
                ' {41, 42} and participantIDs {7, 8} give row 0 ID 41 with participation ID 7, and
                ' row 1 ID 42 with participation ID 8.
                For i As Integer = 0 To fmpIDs.Count - 1
                    FarmersMarketFoodInstrumentParticipations(i).ID = fmpIDs(i)
                    FarmersMarketFoodInstrumentParticipations(i).FarmersMarketParticipation.ID = participantIDs(i)
                    ' Needed as well as the line above: the row's participation setter copies
                    ' Value.ID only at assignment, so changing the nested ID alone would leave
                    ' this foreign key stale.
                    FarmersMarketFoodInstrumentParticipations(i).FarmersMarketParticipationID = participantIDs(i)
                Next
            End If
            Return True
        Else
            Return False
        End If
    End Function

#Region "Shared Methods"

    Public Shared Function GetFarmersMarketFoodInstrumentsByFamily(familyID As Integer) As IList(Of FarmersMarketFoodInstrument)
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketFoodInstrumentsByFamily(familyID)
    End Function
    ''' <summary>
    ''' Used to return farmers market foodinstruments for an individualID
    ''' </summary>
    ''' <param name="individualID"></param>
    ''' <returns></returns>
    Public Shared Function GetFarmersMarketFoodInstrumentsByIndividualID(individualID As Integer) As IList(Of FarmersMarketFoodInstrument)
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketFoodInstrumentsByIndividualID(individualID)
    End Function

    Public Shared Function GetFarmersMarketRedemptionPeriodIssuanceAmountByFamily(familyID As Integer, redemptionPeriodID As Integer) As Decimal
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketRedemptionPeriodIssuanceAmountByFamily(familyID, redemptionPeriodID)
    End Function

    Public Shared Function DeleteFMFoodinstruments(ByVal FIs As List(Of FarmersMarketFoodInstrument)) As Boolean
        Return DataServicesFactory.GetFoodDataService().DeleteFMFoodinstruments(FIs)
    End Function

    ''' <summary>
    ''' Goes to the inventory data service rather than the food data service; the service's Boolean
    ''' result is passed through.
    ''' </summary>
    Public Shared Function IsFarmersMarketBookletsIssuanceSuccessful(ByVal FamilyID As Integer, ByVal WarehouseID As Integer, ByVal ProductID As Integer, ByVal ItemIDs As List(Of Integer)) As Boolean
        Return DataServicesFactory.GetInventoryDataservice().IsFarmersMarketBookletsIssuanceSuccessful(FamilyID, WarehouseID, ProductID, ItemIDs)
    End Function

    Public Shared Function GetFarmersMarketFoodInstrumentbySerialNumber(ByVal serialNumber As Integer) As FarmersMarketFoodInstrument
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketFoodInstrumentBySerialNumber(serialNumber)
    End Function

    Public Shared Function GetFarmersMarketFoodInstrument(ByVal FarmersMarketFoodInstrumentID As Integer) As FarmersMarketFoodInstrument
        Return DataServicesFactory.GetFoodDataService().GetFarmersMarketFoodInstrumentBySerialNumber(FarmersMarketFoodInstrumentID)
    End Function


#End Region

End Class
