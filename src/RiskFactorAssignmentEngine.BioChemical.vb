' Assigns the biochemical risk factors, low hematocrit or hemoglobin and elevated blood lead, to
' an individual on an application. It looks up the factor definitions for the individual's age and
' category, then tests the application's bloodwork and lead test results against them. The two
' lookups run concurrently and must both finish before any result is read. Children and women are
' then judged by slightly different rules. A separate helper reports whether any anthropometric
' contact shows weight gain below the reference low gain.
Imports Tormevo.Framework.Utilities

Partial Public Class RiskFactorAssignmentEngine
    Inherits Tormevo.Model.ModelBase

    ''' <summary>
    ''' Converts the individual to Woman without a check, so callers must pass a woman. Returns True
    ''' at the first qualifying contact and False for a missing or empty history.
    ''' </summary>
    Private Function ExpectedWeightGainBelowLowSlope(ByVal Individual As Individual) As Boolean
        Dim isBelowLowSlope As Boolean = False
        Dim Woman As Woman = Individual
        Dim listAnthropContactHistory As List(Of WomanAnthropometricContactHistoryItem) = Woman.GetAnthropometricContactHistoryForWoman()
        If listAnthropContactHistory IsNot Nothing AndAlso listAnthropContactHistory.Count > 0 Then
            For Each conhis In listAnthropContactHistory
                Dim contact As WomanAnthropometricContact = conhis.Contact
                ' Each contact is judged against the reference low gain for its own week of
                ' gestation, not one shared threshold.
                Dim LowWeightGain As Weight = contact.GetRefrenceLowWeightGain(contact.CurrentWeeksGestation)
                ' Contacts with a negative total gain are skipped, so a weight loss never counts
                ' as falling below the low slope here.
                If contact.IsTotalWeightGainNegative = False Then
                    If contact.TotalWeightGain.TotalWeightInGrams < LowWeightGain.TotalWeightInGrams Then
                        isBelowLowSlope = True
                        Exit For
                    End If
                End If
            Next
        End If
        Return isBelowLowSlope
    End Function

    ''' <summary>
    ''' Returns an empty list when nothing applies and throws when the individual is Nothing.
    ''' ComputeOnlySystemAssigned is only forwarded to the factor lookups.
    ''' </summary>
    Public Function AssignBioChemicalRiskFactors(_Individual As Individual, ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)
        Dim assignedRiskFactors As IList(Of RiskFactor) = New List(Of RiskFactor)
        If (_Individual IsNot Nothing) Then

            Dim Application As Application = _Individual.Application
            Dim Age As New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)
            Dim Pregnancy As Pregnancy = Application.Pregnancy
            Dim bloodworkContact As BloodworkContact = Application.BloodworkContact
            If bloodworkContact IsNot Nothing Then
                ' The contact is linked to the individual before its threshold properties are read
                ' below.
                bloodworkContact.Individual = _Individual
            End If

            Dim LeadTestContact As LeadTestContact = Application.LeadTestContact
            If LeadTestContact IsNot Nothing Then
                LeadTestContact.Individual = _Individual
            End If

            Dim wicCategory As WicCategory
            wicCategory = _Individual.GetWICCategory()
            ' The category value is one-based against the configured list, so category 1 reads
            ' index 0.
            Dim WicCat As Lookup.WICCategory = Configuration.Current.WICCategories(wicCategory - 1)

            Dim LowHematocrit As RiskFactor = Nothing
            Dim ElevatedBloodLead As RiskFactor = Nothing
            ' Each lambda writes its own variable, and the call waits for both. A lookup that
            ' returns Nothing means the category has no such factor, and that factor is then
            ' skipped.
            Tormevo.Framework.Utilities.StartAsynchronousTasksAndWait({
                                                         Sub() LowHematocrit = AssignHematocritABOVEasRiskFactor(Age, WicCat, ComputeOnlySystemAssigned),
                                                Sub() ElevatedBloodLead = AssignELEVATEDBloodleadLevelAsRiskFactor(WicCat, Age, ComputeOnlySystemAssigned)
                                                         })

            If (_Individual.IsChild) Then
                ' Bloodwork counts only if collected within m_BioChemicalCutOffDays of today. With
                ' a cutoff of 60, a sample 61 days old is ignored.
                If bloodworkContact IsNot Nothing AndAlso Application.BloodworkContact.CollectedDate.HasValue AndAlso DateDiffInDays(Application.BloodworkContact.CollectedDate.Value, TormevoDate.Today.Date) <= m_BioChemicalCutOffDays Then
                    If LowHematocrit IsNot Nothing Then
                        ' AndAlso binds tighter than OrElse, so either complete triple suffices. A
                        ' recorded zero is treated as unmeasured, and a value that is not above
                        ' its threshold assigns the factor.
                        If (bloodworkContact.Hematocrit IsNot Nothing) AndAlso (bloodworkContact.Hematocrit <> 0) AndAlso (bloodworkContact.IsHematocritAboveThreshold = False) _
                         OrElse (bloodworkContact.Hemoglobin IsNot Nothing) AndAlso (bloodworkContact.Hemoglobin <> 0) AndAlso (bloodworkContact.IsHemoglobinAboveThreshold = False) Then
                            assignedRiskFactors.Add(LowHematocrit)
                        End If
                    End If
                End If

                '=========================  Blood Lead  ==================================================
                If Not LeadTestContact Is Nothing AndAlso LeadTestContact.LeadLevel IsNot Nothing AndAlso LeadTestContact.LeadLevel > 0.1D AndAlso LeadTestContact.CollectedDate.HasValue Then
                    If ElevatedBloodLead IsNot Nothing Then
                        ' The comparison comes from the factor's configured threshold operator and
                        ' is applied as (lead level, threshold value). With a greater-or-equal
                        ' operator and a threshold of 5, a level of exactly 5 assigns.
                        Dim weightOperator As Func(Of Decimal, Decimal, Boolean) = GetOperator(ElevatedBloodLead.AssignmentThreshold.Operator.OperatorNameEnum)
                        If weightOperator(LeadTestContact.LeadLevel.Value, ElevatedBloodLead.AssignmentThreshold.Value) Then
                            ' The comparison is strict, so a test taken exactly
                            ' c_ElevatedBloodLeadLevelCutOffMonths ago on today's date no longer
                            ' counts.
                            If LeadTestContact.CollectedDate.Value.AddMonths(c_ElevatedBloodLeadLevelCutOffMonths) > TormevoDate.Today.Date Then
                                assignedRiskFactors.Add(ElevatedBloodLead)
                            End If
                        End If
                    End If
                End If
                '=================================  Blood Lead  ==============================================

            ElseIf (_Individual.IsWoman) Then
                ' The hematocrit check for women runs only when CheckDummyPregnancy passes. The
                ' lead check below does not depend on it.
                If (CheckDummyPregnancy(_Individual)) Then
                    If bloodworkContact IsNot Nothing AndAlso Application.BloodworkContact.CollectedDate.HasValue AndAlso DateDiffInDays(Application.BloodworkContact.CollectedDate.Value, TormevoDate.Today.Date) <= m_BioChemicalCutOffDays Then
                        If LowHematocrit IsNot Nothing Then
                            ' Unlike the child branch, zero values are not excluded here, so a
                            ' recorded zero that is not above its threshold assigns the factor.
                            If (bloodworkContact.Hematocrit IsNot Nothing AndAlso bloodworkContact.IsHematocritAboveThreshold = False) OrElse (bloodworkContact.Hemoglobin IsNot Nothing AndAlso bloodworkContact.IsHemoglobinAboveThreshold = False) Then
                                assignedRiskFactors.Add(LowHematocrit)
                            End If
                        End If
                    End If
                End If
                '=========================  Blood Lead  ==================================================
                If Not LeadTestContact Is Nothing AndAlso LeadTestContact.LeadLevel IsNot Nothing AndAlso LeadTestContact.LeadLevel > 0.1D AndAlso LeadTestContact.CollectedDate.HasValue Then
                    ' The lead rules match the child branch: the level must exceed 0.1, have a
                    ' collection date, pass the configured comparison and be within the month
                    ' cutoff.
                    If ElevatedBloodLead IsNot Nothing Then
                        Dim weightOperator As Func(Of Decimal, Decimal, Boolean) = GetOperator(ElevatedBloodLead.AssignmentThreshold.Operator.OperatorNameEnum)
                        If weightOperator(LeadTestContact.LeadLevel.Value, ElevatedBloodLead.AssignmentThreshold.Value) Then
                            If LeadTestContact.CollectedDate.Value.AddMonths(c_ElevatedBloodLeadLevelCutOffMonths) > TormevoDate.Today.Date Then
                                assignedRiskFactors.Add(ElevatedBloodLead)
                            End If
                        End If
                    End If
                End If
                '=================================  Blood Lead  ==============================================

            End If
        ElseIf (_Individual Is Nothing) Then
            Throw New ArgumentException("Individual Is Nothing")
        End If

        Return assignedRiskFactors
    End Function


    ''' <summary>
    ''' The low hematocrit or hemoglobin factor (risk code 201) for the age and category, or Nothing
    ''' when the category has none.
    ''' </summary>
    Private Function AssignHematocritABOVEasRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        ' The age is passed in months, and the factor is selected by risk code, assignment key
        ' "1", age and category ID.
        Return GetRiskFactor("201", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The elevated blood lead level factor (risk code 211) for the age and category, or Nothing
    ''' when the category has none.
    ''' </summary>
    Private Function AssignELEVATEDBloodleadLevelAsRiskFactor(ByVal WicCatObj As Lookup.WICCategory, ByVal _Age As Age, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        ' The category comes before the age here, the reverse of the hematocrit helper, so
        ' positional calls must follow each signature.
        Return GetRiskFactor("211", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

End Class
