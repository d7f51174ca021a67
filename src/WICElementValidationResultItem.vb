''' <summary>
''' The outcome of WICElementRangeValidation.Validate: the result and the threshold values that
''' were broken (MinValue, MaxValue or both; a bound that was not broken stays 0).
''' </summary>
Public Class WICElementValidationResultItem
    Public Property Result As WICElementValidationResult
    Public Property MinValue As Decimal
    Public Property MaxValue As Decimal
End Class
