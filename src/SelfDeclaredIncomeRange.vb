' Data-contract record carrying the lower and upper bounds of an income range.
Imports System.Runtime.Serialization

<DataContract()> Public Class SelfDeclaredIncomeRange
    Inherits ModelBase

    <DataMember()> Public Property MinIncome() As Decimal
    <DataMember()> Public Property MaxIncome() As Decimal

End Class
