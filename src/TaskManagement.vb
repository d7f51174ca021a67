''' <summary>
''' Model type deriving from ModelBase that declares no members of its own.
''' </summary>
Public Class TaskManagement
    Inherits ModelBase


End Class
