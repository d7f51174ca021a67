Imports System.Runtime.Serialization


<DataContract()> _
Partial Public Class EBTFoodInstrumentVoid
    Inherits ModelBase

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the Food Instrument Void ID
    ''' </summary>
    <DataMember()>
    Public Property FoodInstrumentVoidId() As Integer
        Get
            Return _FoodInstrumentVoidId
        End Get
        Set(value As Integer)
            _FoodInstrumentVoidId = value
        End Set
    End Property
    Private _FoodInstrumentVoidId As Integer

    ''' <summary>
    ''' Gets or sets the Serial Number.
    ''' </summary>
    <DataMember()>
    Public Property SerialNumber() As Decimal
        Get
            Return _SerialNumber
        End Get
        Set(value As Decimal)
            _SerialNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Decimal, the same type as EBTVoidTransaction.SerialNumber, so values move between the
    ''' two classes without conversion.
    ''' </summary>
    Private _SerialNumber As Decimal
#End Region

End Class
