' Holds the five certification signatures for one family, each as a nullable ID paired with a
' Signature object, and routes reads and writes to the certification data service obtained from
' DataServicesFactory. Save sends the whole instance and then copies back the ID of the object
' that service returns, so callers can use ID after saving.
Imports System.Runtime.Serialization

<DataContract()>
Public Class CertificationSignature
    Inherits ModelBase

    <DataMember()> Public Overridable Property FamilyID() As Integer
    <DataMember()> Public Overridable Property RightsandResponsibilitiesSignatureID() As Nullable(Of Integer)
    <DataMember()> Public Overridable Property AffidavitForIdentitySignatureID() As Nullable(Of Integer)
    <DataMember()> Public Overridable Property AffidavitForResidencySignatureID() As Nullable(Of Integer)
    <DataMember()> Public Overridable Property AffidavitForIncomeSignatureID() As Nullable(Of Integer)
    <DataMember()> Public Overridable Property ReleaseofInformationSignatureID() As Nullable(Of Integer)
    <DataMember()> Public Overridable Property RightsandResponsibilitiesSignature() As Signature
    <DataMember()> Public Overridable Property AffidavitForIdentitySignature() As Signature
    <DataMember()> Public Overridable Property AffidavitForResidencySignature() As Signature
    <DataMember()> Public Overridable Property AffidavitForIncomeSignature() As Signature
    <DataMember()> Public Overridable Property ReleaseofInformationSignature() As Signature

    ''' <summary>
    ''' Save returns nothing; the stored ID is written onto this instance instead, so a later Save
    ''' of the same object passes that ID back to the service.
    ''' </summary>
    Public Sub Save()
        Me.ID = DataServicesFactory.GetCertificationDataService().SaveorUpdateCertificationSignature(Me).ID
    End Sub

    Public Shared Function GetCertificationSignaturebyId(ByVal id As Integer) As CertificationSignature
        Return DataServicesFactory.GetCertificationDataService().GetCertificationSignaturebyId(id)
    End Function

    Public Shared Function GetCertificationSignaturebyfamilyId(ByVal familyId As Integer) As CertificationSignature
        Return DataServicesFactory.GetCertificationDataService().GetCertificationSignaturebyfamilyId(familyId)
    End Function

End Class
