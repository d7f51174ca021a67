' Carries one certification's history values (income, proofs, eligibility flags, lab results,
' birth and body measurements, risk and dietary lists, extensions) as a serializable data
' contract; a nullable property left at Nothing means no value was supplied.
' GetCertificationHistoryItemSummaryDetails fills the instance in place. It loads a second item
' from the certification data service using the ID of CertificationDetail and copies that item's
' values across, so CertificationDetail must be set before the call.
Imports System.Runtime.Serialization
<DataContract()>
Public Class CertificationHistoryItem

    ''' <summary>
    ''' Identifies the certification. It is the only property the summary loader reads instead of
    ''' overwriting, and its ID is the lookup key.
    ''' </summary>
    <DataMember>
    Public Property CertificationDetail As CertificationDetail

    <DataMember>
    Public Property DoesAnyOneSmokeInFamily As Boolean?
    <DataMember>
    Public Property IsFamilyEligible As Boolean?
    <DataMember>
    Public Property IsIndividualAdjunctiveEligibile As Boolean?
    <DataMember>
    Public Property TotalIncome As Decimal?
    <DataMember>
    Public Property TotalIncomeFrequencyID As Integer?
    <DataMember>
    Public Property FamilyCount As Integer?
    <DataMember>
    Public Property ResidencyProofID As Integer?
    <DataMember>
    Public Property IdentitficationProofID As Integer?
    <DataMember>
    Public Property HasIncomeProof As Boolean?
    <DataMember>
    Public Property PregnancyProofID As Integer?
    <DataMember>
    Public Property ExemptReasonID As Integer?
    <DataMember>
    Public Property DeferredReasonID As Integer?
    <DataMember>
    Public Property DeferredHeightWeightReasonID As Integer?

    <DataMember>
    Public Property Hemoglobin As Decimal?
    <DataMember>
    Public Property Hematocrit As Decimal?
    <DataMember>
    Public Property LeadLevel As Decimal?

    <DataMember>
    Public Property BirthLength As Decimal?
    <DataMember>
    Public Property BirthWeight As Decimal?
    <DataMember>
    Public Property LatestEDD As Date?
    <DataMember>
    Public Property DeliveryDate As Date?
    <DataMember>
    Public Property Height As Decimal?
    <DataMember>
    Public Property Weight As Decimal?

    <DataMember()>
    Public Property IsParticipantAbused As Boolean?
    <DataMember()>
    Public Property RiskDetails As System.Collections.Generic.List(Of RiskContactDetail)
    <DataMember()>
    Public Property DietaryDetails As List(Of DietaryContactInappropriateNutritionPractice)

    ''' <summary>
    ''' Unlike the other flags it is non-nullable and defaults to False, so it reads False until the
    ''' summary loader overwrites it.
    ''' </summary>
    <DataMember>
    Public Property IsVOC As Boolean = False

    <DataMember>
    Public Property CertificationExtensions As List(Of CertificationExtension)

    Public Sub GetCertificationHistoryItemSummaryDetails()
        ' Throws if CertificationDetail is Nothing. If the service returns Nothing, the first copy
        ' below throws instead.
        Dim lCert As CertificationHistoryItem = DataServicesFactory.GetCertificationDataService.GetCertificationHistoryItemSummaryDetails(Me.CertificationDetail.ID)

        ' Copies every property except CertificationDetail. The list properties are assigned by
        ' reference, so this item shares the loaded lists and does not hold copies of them.
        Me.BirthLength = lCert.BirthLength
        Me.BirthWeight = lCert.BirthWeight
        Me.DeferredReasonID = lCert.DeferredReasonID
        Me.DeliveryDate = lCert.DeliveryDate
        Me.DietaryDetails = lCert.DietaryDetails
        Me.DoesAnyOneSmokeInFamily = lCert.DoesAnyOneSmokeInFamily
        Me.ExemptReasonID = lCert.ExemptReasonID
        Me.IsFamilyEligible = lCert.IsFamilyEligible
        Me.IsIndividualAdjunctiveEligibile = lCert.IsIndividualAdjunctiveEligibile
        Me.IsParticipantAbused = lCert.IsParticipantAbused
        Me.LatestEDD = lCert.LatestEDD
        Me.LeadLevel = lCert.LeadLevel
        Me.PregnancyProofID = lCert.PregnancyProofID
        Me.RiskDetails = lCert.RiskDetails
        Me.ResidencyProofID = lCert.ResidencyProofID
        Me.TotalIncomeFrequencyID = lCert.TotalIncomeFrequencyID
        Me.Height = lCert.Height
        Me.Weight = lCert.Weight
        Me.FamilyCount = lCert.FamilyCount
        Me.TotalIncome = lCert.TotalIncome
        Me.IdentitficationProofID = lCert.IdentitficationProofID
        Me.HasIncomeProof = lCert.HasIncomeProof
        Me.Hemoglobin = lCert.Hemoglobin
        Me.Hematocrit = lCert.Hematocrit
        Me.IsVOC = lCert.IsVOC
        Me.CertificationExtensions = lCert.CertificationExtensions
        Me.DeferredHeightWeightReasonID = lCert.DeferredHeightWeightReasonID
    End Sub
End Class
