''' <summary>
''' Carries a single integer Count and nothing else.
''' </summary>
Public Class CustomerServiceIssueCount

    Public Property Count As Integer
End Class
