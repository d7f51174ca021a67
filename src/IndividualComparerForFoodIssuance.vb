''' <summary>
''' Orders individuals by date of birth, latest first: an earlier birth date compares as greater, so
''' an ascending sort puts the youngest first and equal dates tie.
''' </summary>
Public Class IndividualComparerForFoodIssuance
    Implements IComparer(Of Individual)

    Public Function Compare(x As Individual, y As Individual) As Integer Implements IComparer(Of Individual).Compare
        If x.DateOfBirth = y.DateOfBirth Then
            Return 0
        ElseIf x.DateOfBirth < y.DateOfBirth Then
            Return 1
        Else
            Return -1
        End If
    End Function

End Class
