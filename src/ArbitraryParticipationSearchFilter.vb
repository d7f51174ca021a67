' Serializable search filter holding two participant identifiers, which ToObjectParameters copies
' into a named parameter set for a query.
Imports System.Runtime.Serialization

<DataContract>
Public Class ArbitraryParticipationSearchFilter

    <DataMember> Public Property ParticipantID1 As String
    <DataMember> Public Property ParticipantID2 As String

    ''' <summary>
    ''' Each parameter is keyed by the same name as its property, and the values are added without
    ''' any check, so empty or missing IDs pass through unchanged.
    ''' </summary>
    Public Overloads Function ToObjectParameters() As ObjectParameters
        Dim params As New ObjectParameters
        With params
            .Add("ParticipantID1", Me.ParticipantID1)
            .Add("ParticipantID2", Me.ParticipantID2)
        End With
        Return params
    End Function

End Class
