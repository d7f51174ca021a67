''' <summary>
''' Holds one script of a database version: its name, raw file bytes, a RunOrder, and the owning
''' DatabaseVersion linked through DatabaseVersionID.
''' </summary>
Public Class DatabaseVersionScript
    Public Property DatabaseVersionScriptsID As Integer
    Public Property DatabaseVersionID As Integer
    Public Property ScriptName As String
    Public Property ScriptFile As Byte()
    Public Property RunOrder As Integer

    Public Overridable Property DatabaseVersion As DatabaseVersion

End Class
