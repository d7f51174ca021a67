' Serializable per-detail overpayment amount linked to an overpayment communication record; the
' amount may be absent.
Imports System.Runtime.Serialization
<DataContract()>
Public Class FoodInstrumentOverpaymentCommDetail
    Inherits ModelBase


    'Properties.
    <DataMember()>
    Public Property FoodInstrumentOverpaymentCommID() As Integer
    <DataMember()>
    Public Property FoodInstrumentDetailID() As Integer
    <DataMember()>
    Public Property OverpaymentAmount() As Nullable(Of Decimal)

End Class
