' Serializable record of income limits for one family size from an effective date, with the amount
' given for annual, monthly, weekly, bi-weekly and twice-monthly periods.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class IncomeEligibilityAmount
    Inherits ModelBase

    <DataMember()>
    Public Property EffectiveDate As Date
    <DataMember()>
    Public Property FamilySize As Integer
    <DataMember()>
    Public Property AnnualAmount As Decimal
    <DataMember()>
    Public Property MonthlyAmount As Decimal
    <DataMember()>
    Public Property WeeklyAmount As Decimal
    <DataMember()>
    Public Property BiWeeklyAmount As Decimal
    <DataMember()>
    Public Property TwiceMonthlyAmount As Decimal

End Class
