' Lookup entry with a shared helper that returns the configured potential eligible types, minus a
' fixed set of IDs.
Namespace Lookup
    <Serializable()> _
    Public Class PotentialEligibleType
        Inherits LookupBase

        Public Shared Function ExcludeDataLevels() As List(Of PotentialEligibleType)
            Dim ineligibleNCAP() = {8,
                                    7,
                                    6}

            Dim potentialEligibleType = Configuration.Current.PotentialEligibleType

            ' Returns Nothing, not an empty list, when the configured list is missing or empty, so
            ' callers must check for Nothing.
            If potentialEligibleType Is Nothing OrElse potentialEligibleType.Count = 0 Then Return Nothing

            ' Drops IDs 6, 7 and 8 and keeps the rest in order. Example: IDs {1, 6, 9} give {1,
            ' 9}.
            Return potentialEligibleType.Where(Function(x) Not ineligibleNCAP.Contains(x.ID)).Select(Function(_Item) _Item).ToList

        End Function

    End Class
End Namespace
