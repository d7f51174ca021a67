' Serializable record of a number block tied to ServerID: the BlockStartingNumber and
' BlockEndingNumber bounds and the LastUsedNumber within them.
Imports System.Data.Entity
Imports System.Runtime.Serialization
Imports Tormevo.Utilities

Public Class FarmersMarketFoodInstrumentConsignment
    Inherits ModelBase

#Region "Properties"
    <DataMember()>
    Public Property ServerID As Integer

    <DataMember()>
    Public Property BlockStartingNumber As Decimal

    <DataMember()>
    Public Property BlockEndingNumber As Decimal

    <DataMember()>
    Public Property LastUsedNumber As Decimal

#End Region

End Class
