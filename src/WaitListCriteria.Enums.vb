Partial Public Class WaitListCriteria

    ''' <summary>
    ''' The criterion a wait list tree node splits on. Values start at 1, so the root node, which
    ''' sets none, matches no criterion.
    ''' </summary>
    Public Enum NodeType
        WICCategory = 1
        Priority = 2
        Age = 3
        RiskScore = 4
        HighRisk = 5
    End Enum

End Class
