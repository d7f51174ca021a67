Imports System.Runtime.CompilerServices

Namespace Global.Tormevo.Common
    Public Module CustomFunctions

        ''' <summary>
        ''' value / divisor, unless divisor is 0: then value is returned undivided. Nothing on
        ''' either side gives Nothing.
        ''' </summary>
        <Extension()>
        Public Function DivideUnless0(ByVal value As Double?, ByVal divisor As Double?) As Double?
            If divisor.HasValue AndAlso divisor.Value = 0 Then Return value
            Return value / divisor
        End Function

    End Module
End Namespace
