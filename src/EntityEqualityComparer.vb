''' <summary>
''' Treats two model entities as equal when their ID values match.
''' </summary>
Public Class EntityEqualityComparer

    Public Overloads Function Equals(x As ModelBase, y As ModelBase) As Boolean
        Return x.ID = y.ID
    End Function

    Public Overloads Function GetHashCode(obj As ModelBase) As Integer

    End Function

End Class
