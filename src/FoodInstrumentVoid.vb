' Describes a voided food instrument: the instrument, the void reason code and the void date.
' FoodInstrument and FoodInstrumentID are kept in step. Setting the object copies its ID, and
' reading the property when only an id is held fetches the object from the food data service and
' keeps it. FIVoidReason looks up ctFIVoidReasonID in the configured reason list each time it is
' read. GetFoodInstrumentVoid loads a stored void record for an instrument id.
Imports System.Runtime.Serialization
Imports System.Configuration

<DataContract()> _
Partial Public Class FoodInstrumentVoid
    Inherits ModelBase

#Region " Properties "


    Private m_FoodInstrument As FoodInstrument
    <DataMember()> _
    Public Property FoodInstrument() As FoodInstrument
        Get
            'Lazy load the food instrument since it's represented by an id in the dataabase
            If m_FoodInstrument Is Nothing AndAlso FoodInstrumentID <> 0 Then
                ' The result is kept in the field, so later reads skip the service call while it
                ' is non-Nothing. If the service returns Nothing, the next read asks again.
                m_FoodInstrument = DataServicesFactory.GetFoodDataService.GetFoodInstrument(FoodInstrumentID)
            End If
            Return m_FoodInstrument
        End Get
        Set(ByVal value As FoodInstrument)
            m_FoodInstrument = value
            ' Assigning Nothing clears the object but leaves FoodInstrumentID unchanged, so the
            ' next read loads the instrument again by that id.
            If value IsNot Nothing Then
                FoodInstrumentID = value.ID
            End If
        End Set
    End Property
    Private _FoodInstrumentID As Integer
    <DataMember()> _
    Public Property FoodInstrumentID() As Integer
        Get
            Return _FoodInstrumentID
        End Get
        Set(ByVal value As Integer)
            _FoodInstrumentID = value
        End Set
    End Property
    Private m_VoidReason As Lookup.FIVoidReason
    Public ReadOnly Property FIVoidReason() As Lookup.FIVoidReason
        Get
            If ctFIVoidReasonID <> 0 Then
                ' The code maps reason id n to list index n - 1, so id 3 reads VoidReasons(2).
                ' When the id is 0, the getter returns whatever m_VoidReason already held, which
                ' is Nothing if it was never filled.
                m_VoidReason = Configuration.Current.VoidReasons(ctFIVoidReasonID - 1)
            End If
            Return m_VoidReason
        End Get
    End Property
    Private _ctFIVoidReasonID As Integer
    <DataMember()> _
    Public Property ctFIVoidReasonID() As Integer
        Get
            Return _ctFIVoidReasonID
        End Get
        Set(ByVal value As Integer)
            _ctFIVoidReasonID = value
        End Set
    End Property
    Private _VoidDate As DateTime
    <DataMember()> _
    Public Property VoidDate() As DateTime
        Get
            Return _VoidDate
        End Get
        Set(ByVal value As DateTime)
            _VoidDate = value
        End Set
    End Property
#End Region
#Region " Methods "

    Public Shared Function GetFoodInstrumentVoid(ByVal foodInstrumentId As Integer) As FoodInstrumentVoid
        GetFoodInstrumentVoid = DataServicesFactory.GetFoodDataService.GetFoodInstrumentVoid(foodInstrumentId)
    End Function

#End Region

End Class
