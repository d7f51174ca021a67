' Link row that ties a returned formula to one food instrument issued with it, holding the
' instrument's id and optionally the full object. FoodInstrument and FoodInstrumentID are
' independent plain fields: setting one leaves the other as it was, and nothing loads the object
' on demand.
Imports System.Runtime.Serialization
<DataContract()> _
Partial Public Class ReturnedFormulaIssuedFoodInstrument
    Inherits ModelBase
    Private _ReturnedFormulaID As Integer
    <DataMember()> _
    Public Property ReturnedFormulaID() As Integer
        Get
            Return _ReturnedFormulaID
        End Get
        Set(ByVal value As Integer)
            _ReturnedFormulaID = value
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
    Private _FoodInstrument As FoodInstrument
    <DataMember()> _
    Public Property FoodInstrument() As FoodInstrument
        Get
            Return _FoodInstrument
        End Get
        Set(ByVal value As FoodInstrument)
            _FoodInstrument = value
        End Set
    End Property
End Class
