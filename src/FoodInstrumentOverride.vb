' Records a manual payment override for a food instrument: the reason, the vendor paid, the
' amount, a comment, who made it and when, and whether the bank has been told. Navigation
' properties keep their matching ID fields in step when they are given a non-null object. Shared
' methods send the override to the redemption data service or fetch it from there. A derived class
' adds vendor and serial-number fields for display rows.
Imports System.Collections.Generic
Imports System.Runtime.Serialization

Partial Public Class FoodInstrumentOverride
    Inherits ModelBase

    Public Sub New()
    End Sub

    <DataMember()>
    Public Property FoodInstrumentID As Integer
    <DataMember()>
    Public Property FIOverridePaymentReasonID As Integer
    <DataMember()>
    Public Property ACHPaymentDate As Date?
    <DataMember()>
    Public Property OverridePaymentVendorID As Integer?
    <DataMember()>
    Public Property ClinicID As Integer?

    ''' <summary>
    ''' The getter only returns this field and loads nothing, so it is Nothing unless it has been
    ''' assigned or deserialized.
    ''' </summary>
    Private m_FoodInstrument As FoodInstrument
    <DataMember()>
    Public Property FoodInstrument As FoodInstrument
        Get
            Return m_FoodInstrument
        End Get
        Set(value As FoodInstrument)
            m_FoodInstrument = value
            ' A null assignment clears the object but leaves FoodInstrumentID at its old value.
            If value IsNot Nothing Then
                FoodInstrumentID = value.ID
            End If
        End Set
    End Property

    Private m_FIOverridePaymentReason As Lookup.FIOverridePaymentReason
    <DataMember()>
    Public Property FIOverridePaymentReason As Lookup.FIOverridePaymentReason
        Get
            Return m_FIOverridePaymentReason
        End Get
        Set(value As Lookup.FIOverridePaymentReason)
            m_FIOverridePaymentReason = value
            ' Same pattern: FIOverridePaymentReasonID changes only when the reason is non-null.
            If value IsNot Nothing Then
                FIOverridePaymentReasonID = value.ID
            End If
        End Set
    End Property

    Private m_OverridePaymentVendor As Vendor
    <DataMember()>
    Public Property OverridePaymentVendor As Vendor
        Get
            Return m_OverridePaymentVendor
        End Get
        Set(value As Vendor)
            m_OverridePaymentVendor = value
            ' OverridePaymentVendorID is nullable, yet assigning Nothing here does not reset it to
            ' null.
            If value IsNot Nothing Then
                OverridePaymentVendorID = value.ID
            End If
        End Set
    End Property

    Private m_OverridePaymentAmount As Decimal
    <DataMember()>
    Public Property OverridePaymentAmount As Decimal
        Get
            Return m_OverridePaymentAmount
        End Get
        Set(value As Decimal)
            m_OverridePaymentAmount = value
        End Set
    End Property

    Private m_OverrideComment As String
    <DataMember()>
    Public Property OverrideComment As String
        Get
            Return m_OverrideComment
        End Get
        Set(value As String)
            m_OverrideComment = value
        End Set
    End Property

    Private m_OverrideByAppUserID As Integer
    <DataMember()>
    Public Property OverrideByAppUserID As Integer
        Get
            Return m_OverrideByAppUserID
        End Get
        Set(value As Integer)
            m_OverrideByAppUserID = value
        End Set
    End Property

    Private m_OverrideDateTime As DateTime
    <DataMember()>
    Public Property OverrideDatetime As DateTime
        Get
            Return m_OverrideDateTime
        End Get
        Set(value As DateTime)
            m_OverrideDateTime = value
        End Set
    End Property

    Private m_IsCommunicatedToBank As Boolean
    <DataMember()>
    Public Property IsCommunicatedToBank As Boolean
        Get
            Return m_IsCommunicatedToBank
        End Get
        Set(value As Boolean)
            m_IsCommunicatedToBank = value
        End Set
    End Property


    ''' <summary>
    ''' Shared by every instance and every call; it holds the ID returned by the most recent
    ''' AddOrUpdateFoodInstrumentOverride.
    ''' </summary>
    Private Shared m_ID As Integer
    ''' <summary>
    ''' Adds a food instrument override
    ''' </summary>
    Public Shared Function AddOrUpdateFoodInstrumentOverride(foodInstrumentOverride As FoodInstrumentOverride) As Integer
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        ' The ID the data service returns for the stored override goes into the shared m_ID and is
        ' then returned.
        m_ID = df.AddOrUpdateFoodInstrumentOverride(foodInstrumentOverride)
        Return m_ID
    End Function

    ''' <summary>
    ''' Gets the food instrument override for the food instrument id
    ''' </summary>
    Public Shared Function GetFoodInstrumentOverride(foodInstrumentID As Integer) As FoodInstrumentOverride
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Dim foundOverride As New FoodInstrumentOverride

        ' The new instance created above is replaced by whatever the service returns for this food
        ' instrument ID.
        foundOverride = df.GetFoodInstrumentOverride(foodInstrumentID)
        Return foundOverride

    End Function

    Public Shared Function GetFoodInstrumentOverrideByID(ID As Integer) As FoodInstrumentOverride
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Dim foundOverride As New FoodInstrumentOverride

        foundOverride = df.GetFoodInstrumentOverrideByID(ID)
        Return foundOverride

    End Function

    ''' <summary>
    ''' The answer comes entirely from the data service; no local state is consulted.
    ''' </summary>
    Public Shared Function ISFIOverridden(foodInstrumentID As Integer) As Boolean
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService

        Return df.ISFIOverridden(foodInstrumentID)
    End Function

    ''' <summary>
    ''' Sends a whole batch of food instrument IDs in one call and returns the integer pairs the
    ''' redemption data service produces.
    ''' </summary>
    Public Shared Function GetFIOverrideCount(foodInstrumentIDs As List(Of Integer)) As List(Of Tuple(Of Integer, Integer))
        Return DataServicesFactory.GetRedemptionDataService.GetFIOverrideCount(foodInstrumentIDs)
    End Function

End Class

''' <summary>
''' Adds a vendor ID string, a vendor name and a decimal serial number to the override and defines
''' no methods of its own, so saving and loading go through the base class.
''' </summary>
Public Class FoodInstrumentOverrideWithVendor
    Inherits FoodInstrumentOverride

    Public Sub New()
    End Sub

    <DataMember()>
    Public Property VendorID As String
    <DataMember()>
    Public Property VendorName As String
    <DataMember()>
    Public Property FISerialNumber As Decimal

End Class
