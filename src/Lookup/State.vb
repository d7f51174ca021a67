' Declares a lookup entry with an abbreviation and an integer FIPS code that can be copied through
' ICloneable.
Namespace Lookup
<Serializable()> _
Public Class State
    Inherits LookupBase
    Implements ICloneable


    Public Sub New()
    End Sub

    Public Property Abbreviation As String

    Public Property FIPSCode As Integer

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, so any reference-type fields held by the base classes
    ''' are shared with the original rather than duplicated.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy = DirectCast(Me.MemberwiseClone(), State)
        If Not Abbreviation Is Nothing Then
            copy.Abbreviation = Abbreviation
        End If
        Return copy
    End Function
End Class
End Namespace
