' Fits models to the WPF points in Points, which each calculation reads fresh on every call.
' LinearCorrelationCoefficient measures how closely the points follow a straight line.
' QuadraticLeastSquaresRegression fits y = a·x² + b·x + c and returns the three terms as a
' QuadraticCoefficients object. Nothing is cached, so changing Points between calls changes the
' next result.
Imports System.Windows

Public Class LinearModel
    Public Property Points As System.Collections.Generic.List(Of Point)
    Public Sub New()
        Points = New System.Collections.Generic.List(Of Point)
    End Sub
    ''' <summary>
    ''' A Nothing argument becomes an empty list; otherwise the caller's list itself is kept, so
    ''' later changes to it are seen here.
    ''' </summary>
    Public Sub New(points As List(Of Point))
        If points Is Nothing Then points = New List(Of Point)
        Me.Points = points
    End Sub
    ''' <summary>
    ''' Pearson coefficient: co-deviation of X and Y over the square root of the product of their
    ''' squared deviations. An empty or Nothing list gives 0; if every X or every Y is equal,
    ''' numerator and denominator are both 0 and the result is NaN.
    ''' </summary>
    Public Function LinearCorrelationCoefficient() As Double
        If Points Is Nothing OrElse Points.Count = 0 Then
            Return 0
        End If
        Dim x = Points.Average(Function(e) e.X)
        Dim y = Points.Average(Function(e) e.Y)
        Dim sumXY As Double = 0
        For i As Integer = 0 To Points.Count - 1
            sumXY += (Points(i).X - x) * (Points(i).Y - y)
        Next
        Dim sumXX = Points.Sum(Function(e) (e.X - x) * (e.X - x))
        Dim sumYY = Points.Sum(Function(e) (e.Y - y) * (e.Y - y))
        Return sumXY / Math.Sqrt(sumXX * sumYY)
    End Function
    Public Class LinearCoefficients
        Public Property XCoefficient As Single
        Public Property YIntercept As Single
    End Class
    Public Class QuadraticCoefficients
        Inherits LinearCoefficients
        Public Property XSquaredCoefficient As Single
    End Class
    ''' <summary>
    ''' Solves the 3×3 normal equations by Cramer's rule, each numerator over the shared determinant
    ''' of the sums matrix; sumOfXSquared holds Σx⁴ and sumOfXSquared2 holds Σx². For
    ''' (0,1),(1,2),(2,5) it yields 1, 0, 1. Fewer than three distinct X values make the determinant
    ''' 0, giving NaN or infinity.
    ''' </summary>
    Public Function QuadraticLeastSquaresRegression() As QuadraticCoefficients
        If Points.Count < 3 Then
            Throw New ApplicationException("Not enough data points for linear regression.")
        End If
        Dim sumOfXSquared = Points.Sum(Function(e) e.X * e.X * e.X * e.X)
        Dim sumOfXCubed = Points.Sum(Function(e) e.X * e.X * e.X)
        Dim sumOfXSquared2 = Points.Sum(Function(e) e.X * e.X)
        Dim sumOfX = Points.Sum(Function(e) e.X)
        Dim numberOfDataPoints = Points.Count
        Dim sumOfXSquaredY = Points.Sum(Function(e) e.X * e.X * e.Y)
        Dim sumOfXY = Points.Sum(Function(e) e.X * e.Y)
        Dim sumOfY = Points.Sum(Function(e) e.Y)
        Dim coeffs As New QuadraticCoefficients()
        ' Sums stay Double; only each final quotient is narrowed to Single.
        coeffs.XSquaredCoefficient = CSng(((sumOfXSquaredY * (sumOfXSquared2 * numberOfDataPoints - sumOfX * sumOfX)) - (sumOfXY * (sumOfXCubed * numberOfDataPoints - sumOfX * sumOfXSquared2)) + (sumOfY * (sumOfXCubed * sumOfX - sumOfXSquared2 * sumOfXSquared2))) / ((sumOfXSquared * (sumOfXSquared2 * numberOfDataPoints - sumOfX * sumOfX)) - (sumOfXCubed * (sumOfXCubed * numberOfDataPoints - sumOfX * sumOfXSquared2)) + (sumOfXSquared2 * (sumOfXCubed * sumOfX - sumOfXSquared2 * sumOfXSquared2))))
        coeffs.XCoefficient = CSng(((sumOfXSquared * (sumOfXY * numberOfDataPoints - sumOfY * sumOfX)) - (sumOfXCubed * (sumOfXSquaredY * numberOfDataPoints - sumOfY * sumOfXSquared2)) + (sumOfXSquared2 * (sumOfXSquaredY * sumOfX - sumOfXY * sumOfXSquared2))) / ((sumOfXSquared * (sumOfXSquared2 * numberOfDataPoints - sumOfX * sumOfX)) - (sumOfXCubed * (sumOfXCubed * numberOfDataPoints - sumOfX * sumOfXSquared2)) + (sumOfXSquared2 * (sumOfXCubed * sumOfX - sumOfXSquared2 * sumOfXSquared2))))
        coeffs.YIntercept = CSng(((sumOfXSquared * (sumOfXSquared2 * sumOfY - sumOfX * sumOfXY)) - (sumOfXCubed * (sumOfXCubed * sumOfY - sumOfX * sumOfXSquaredY)) + (sumOfXSquared2 * (sumOfXCubed * sumOfXY - sumOfXSquared2 * sumOfXSquaredY))) / ((sumOfXSquared * (sumOfXSquared2 * numberOfDataPoints - sumOfX * sumOfX)) - (sumOfXCubed * (sumOfXCubed * numberOfDataPoints - sumOfX * sumOfXSquared2)) + (sumOfXSquared2 * (sumOfXCubed * sumOfX - sumOfXSquared2 * sumOfXSquared2))))
        Return coeffs
    End Function
End Class
