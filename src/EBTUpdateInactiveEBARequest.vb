' Carries the IDs needed to update an inactive EBA account, tagged with a disconnected server ID.
' The constructor runs one setter each for the clinic, family and individual. Each setter copies
' an ID only when its argument is not Nothing, so missing arguments leave the matching IDs null.
' There is no name or address data, only keys.
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Public Class EBTUpdateInactiveEBARequest
    <DataMember()> Public Property FailureLogID As Integer?
    <DataMember()> Public Property ClinicID As Integer?
    <DataMember()> Public Property FamilyID As Integer?
    <DataMember()> Public Property FosterIndividualID As Integer?
    <DataMember()> Public Property IndividualID As Integer?
    <DataMember()> Public Property DisconnectedServerID As Integer?

    Public Sub New()

    End Sub

    Public Sub New(ByVal DisconnectedServerID As Integer, clinic As Clinic, family As Family, individual As Individual)
        Me.DisconnectedServerID = DisconnectedServerID
        SetClinic(clinic)
        SetFamily(family)
        SetIndividual(individual)
    End Sub

    Private Sub SetClinic(clinic As Clinic)
        If clinic IsNot Nothing Then
            Me.ClinicID = clinic.ID
        End If
    End Sub

    Private Sub SetFamily(family As Family)
        If family IsNot Nothing Then
            Me.FamilyID = family.ID
        End If
    End Sub

    Private Sub SetIndividual(individual As Individual)
        If individual IsNot Nothing Then
            ' A foster child's ID goes to FosterIndividualID and any other individual's ID goes to
            ' IndividualID, so at most one of the two is set.
            If individual.IsFosterChild Then
                Me.FosterIndividualID = individual.ID
            Else
                Me.IndividualID = individual.ID
            End If
        End If
    End Sub
End Class
