''' <summary>
''' Holds a database version, identified by DatabaseVersionID and VersionName, with a script
''' collection that the constructor starts as an empty HashSet.
''' </summary>
Public Class DatabaseVersion
    Public Sub New()
        Me.DatabaseVersionScripts = New HashSet(Of DatabaseVersionScript)()
    End Sub

    Public Property DatabaseVersionID As Integer
    Public Property VersionName As String

    Public Overridable Property DatabaseVersionScripts As ICollection(Of DatabaseVersionScript)

End Class
