''' <summary>
''' Holds one named criterion with its value and priority, hidden by default.
''' </summary>
Public Class PeerGroupControlItem
    Public Property CriteriaName As String
    Public Property CriteriaValue As String
    Public Property CriteriaPriority As Integer
    Public Property CriteriaVisible As Boolean = False
End Class
