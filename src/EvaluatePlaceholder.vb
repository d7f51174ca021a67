Partial Public Class Algorithm

    ''' <summary>
    ''' Gives the value of a placeholder of a formula (by its ctAlgorithmPlaceholderID) while
    ''' PerformCalculation runs; Nothing when the placeholder has no value.
    ''' </summary>
    Public Delegate Function EvaluatePlaceholder(ByVal placeholderID As Integer) As Decimal?

End Class
