Namespace Global.Tormevo.Framework.Exceptions
    ''' <summary>
    ''' Thrown when a measurement (a Weight, Length or anthropometric value) is given a negative
    ''' dimension.
    ''' </summary>
    Public Class InvalidDimensionException
        Inherits Exception

        Public Sub New()
            MyBase.New("A measurement dimension cannot be negative.")
        End Sub
    End Class
End Namespace
