''' <summary>
''' Holds one row's result text in a single settable string property.
''' </summary>
Public Class PC20XXRow

    Public Property PC20XXResults As String

End Class
