' Carries the IDs needed to update a certification's EBA record, marked with a disconnected server
' ID. One constructor takes a certification and always marks the request as a reinstatement. The
' other takes a termination and marks it as a reinstatement only when its reason ID is 0. Nothing
' arguments leave the matching IDs null and IsReinstatement false.
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Public Class EBTUpdateCertificationEBARequest
    <DataMember()> Public Property DisconnectedServerID As Integer?
    <DataMember()> Public Property ClinicID As Integer?
    <DataMember()> Public Property CertificationID As Integer?
    <DataMember()> Public Property IsReinstatement As Boolean

    Public Sub New()

    End Sub

    Public Sub New(ByVal DisconnectedServerID As Integer, ByVal clinic As Clinic, certification As Certification)
        Me.DisconnectedServerID = DisconnectedServerID
        SetClinic(clinic)
        SetCertification(certification)
    End Sub

    Public Sub New(ByVal DisconnectedServerID As Integer, ByVal clinic As Clinic, certificationTermination As CertificationTermination)
        Me.DisconnectedServerID = DisconnectedServerID
        SetClinic(clinic)
        SetCertificationTermination(certificationTermination)
    End Sub

    Private Sub SetClinic(clinic As Clinic)
        If clinic IsNot Nothing Then
            Me.ClinicID = clinic.ID
        End If
    End Sub

    Private Sub SetCertification(certification As Certification)
        If certification IsNot Nothing Then
            Me.CertificationID = certification.ID
            ' When a certification is given, the request is always treated as a reinstatement.
            Me.IsReinstatement = True
        End If
    End Sub

    Private Sub SetCertificationTermination(certificationTermination As CertificationTermination)
        If certificationTermination IsNot Nothing Then
            Me.CertificationID = certificationTermination.CertificationID
            ' A termination with reason ID 0 counts as a reinstatement. Any other reason ID, for
            ' example 3, sets this to false.
            Me.IsReinstatement = (certificationTermination.TerminationReasonID = 0)
        End If
    End Sub
End Class
