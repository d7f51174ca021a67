' Computes the Pearson correlation coefficient between two lists of decimals paired by index. The
' constructor stores both lists, and Calculate combines the sums from the private helpers into the
' single-pass formula.
Imports System.Math

Public Class CorrelationCalculation

#Region "Fields"

    Private m_List1 As IList(Of Decimal)

    Private m_List2 As IList(Of Decimal)

#End Region

#Region "Constructors"

    Public Sub New(ByVal List1 As IList(Of Decimal), ByVal List2 As IList(Of Decimal))
        m_List1 = List1
        m_List2 = List2
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns (NΣxy − ΣxΣy) / sqrt((NΣx² − (Σx)²)(NΣy² − (Σy)²)). For {1,2,3} and {2,4,6}, the
    ''' numerator is 3·28 − 6·12 = 12 and the denominator is sqrt(6·24) = 12, which gives 1.
    ''' </summary>
    Public Function Calculate() As Decimal

        ' N comes from the first list only, and the products pair items by index, so the second
        ' list must have at least as many items.
        Dim N As Int32 = m_List1.Count

        ' Calculate components of equation:
        Dim SumOfProductsOfPairedValues As Decimal = Me.SumOfProductsOfPairedValues(m_List1, m_List2)
        Dim SumOfValuesFromList1 As Decimal = m_List1.Sum()
        Dim SumOfValuesFromList2 As Decimal = m_List2.Sum()
        Dim SumOfSquaresOfValuesFromList1 As Decimal = Me.SumOfSquaredValues(m_List1)
        Dim SumOfSquaresOfValuesFromList2 As Decimal = Me.SumOfSquaredValues(m_List2)

        ' Numerator of equation:
        Dim Numerator As Decimal = ((N * SumOfProductsOfPairedValues) - (SumOfValuesFromList1 * SumOfValuesFromList2))

        ' Denominator of equation:
        Dim Denominator As Double = Sqrt(((N * SumOfSquaresOfValuesFromList1) - Convert.ToDouble(SumOfValuesFromList1) ^ 2) * ((N * SumOfSquaresOfValuesFromList2) - Convert.ToDouble(SumOfValuesFromList2) ^ 2))

        ' Calculate correlation:
        If (Denominator = 0) Then
            ' The denominator is zero when either list is empty or holds the same value
            ' throughout; 0 is returned instead of dividing by zero.
            Return 0D

        Else
            Return Numerator / CDec(Denominator)

        End If

    End Function

    Private Function SumOfValues(ByVal List As IList(Of Decimal)) As Decimal

        Return List.Sum()

    End Function

    Private Function SumOfProductsOfPairedValues(ByVal List1 As IList(Of Decimal), ByVal List2 As IList(Of Decimal)) As Decimal

        Dim Sum As Decimal

        For i As Int32 = 0 To List1.Count - 1
            Sum += List1(i) * List2(i)
        Next

        Return Sum

    End Function

    Private Function SumOfSquaredValues(ByVal List As IList(Of Decimal)) As Decimal

        Return List.Sum(Function(x) x ^ 2)

    End Function

#End Region

End Class
