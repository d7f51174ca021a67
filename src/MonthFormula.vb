''' <summary>
''' Holds one month of age with the quantity and can count assigned to it; months that are not
''' issued carry zeros.
''' </summary>
Public Class MonthFormula
    Public Sub New(Month As Integer, Quantity As Decimal, Cans As Integer)
        Me.Month = Month
        Me.PrescribedQuantity = Quantity
        Me.CalculatedCans = Cans
    End Sub

    Public Property Month As Integer
    Public Property PrescribedQuantity As Decimal
    Public Property CalculatedCans As Integer

End Class
