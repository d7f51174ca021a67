''' <summary>
''' Property bag holding a required integer ID, an optional type ID and a string code.
''' </summary>
Public Class FoodInstrumentTypeSearchObj

    Public Property FoodInstrumentID As Integer
    Public Property FITypeID As Integer?
    Public Property StringCode As String

End Class
