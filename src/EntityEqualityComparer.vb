''' <summary>
''' Compares ModelBase objects by ID alone, for both equality and hashing, so separate instances
''' that share an ID count as one in hash sets or Distinct.
''' </summary>
Public Class EntityEqualityComparer
    Implements IEqualityComparer(Of ModelBase)

    Public Overloads Function Equals(x As ModelBase, y As ModelBase) As Boolean Implements IEqualityComparer(Of ModelBase).Equals
        Return x.ID = y.ID
    End Function

    Public Overloads Function GetHashCode(obj As ModelBase) As Integer Implements IEqualityComparer(Of ModelBase).GetHashCode
        Return obj.ID.GetHashCode()
    End Function

End Class
