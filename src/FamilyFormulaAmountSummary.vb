Imports System.Runtime.Serialization

''' <summary>
''' Summary used to get Virtual Formula Food Instrument details
''' </summary>
<Serializable>
<DataContract>
Public Class FamilyFormulaAmountSummary

#Region "Properties"

    ''' <summary>
    ''' Infant ID
    ''' </summary>
    <DataMember>
    Public Property IndividualID As Integer

    ''' <summary>
    ''' Flag indicating is there is a Formula Prescription for this Individual
    ''' </summary>
    <DataMember>
    Public Property IsPrescribed As Boolean

    ''' <summary>
    ''' Individual's Date of Birth
    ''' </summary>
    <DataMember>
    Public Property DateofBirth As Date

    ''' <summary>
    ''' Reference to ctFoodAgeCategory based on Individual's Date of Birth
    ''' </summary>
    <DataMember>
    Public Property ctFoodAgeCategoryID As Integer

    ''' <summary>
    ''' Formula Amount in Ounces
    ''' </summary>
    <DataMember>
    Public Property FormulaAmountInOunces As Integer

#End Region

    ''' <summary>
    ''' Get a list of summaries using today as the effective date for prescriptions
    ''' </summary>
    ''' <param name="FamilyID">Family ID</param>
    ''' <returns>List of Summaries</returns>
    Public Shared Function GetSummaries(FamilyID As Integer) As List(Of FamilyFormulaAmountSummary)
        ' If the food data service returns Nothing, an empty list is returned so callers can
        ' loop without a null check. The current Tormevo time is the prescription effective
        ' date.
        Return If(DataServicesFactory.GetFoodDataService.GetFamilyFormulaAmountSummaries(FamilyID, TormevoDateTime.Now), New List(Of FamilyFormulaAmountSummary)())
    End Function

    ''' <summary>
    ''' Get a list of summaries using Effective Date for prescriptions
    ''' </summary>
    ''' <param name="FamilyID">Family ID</param>
    ''' <param name="EffectiveDate">Effective Date of Prescriptions</param>
    ''' <returns>List of summaries</returns>
    Public Shared Function GetSummaries(FamilyID As Integer, EffectiveDate As Date) As List(Of FamilyFormulaAmountSummary)
        ' Like the overload above, a Nothing result from the service becomes an empty list.
        Return If(DataServicesFactory.GetFoodDataService.GetFamilyFormulaAmountSummaries(FamilyID, EffectiveDate), New List(Of FamilyFormulaAmountSummary)())
    End Function

    ''' <summary>
    ''' Filter list of Family Formula Amount Summaries to only include infants that are linked to the mother
    ''' and who are less than 1 year of age. Returns list of Child entities
    ''' </summary>
    ''' <param name="WomanID">Mother's Individual ID</param>
    ''' <param name="Summaries">List of Family Formula Amount Summaries</param>
    ''' <param name="AsOfThisDate">As of this date</param>
    ''' <returns>List of infants as Child objects</returns>
    Public Shared Function GetLinkedInfants(WomanID As Integer, Summaries As List(Of FamilyFormulaAmountSummary), AsOfThisDate As Date) As List(Of Child)
        Dim LinkedInfants As New List(Of Child)

        ' A Nothing Summaries list gives an empty result rather than an error.
        If Summaries IsNot Nothing Then
            For Each summary In Summaries
                ' Skips the mother's own row. An IndividualID that appears more than once in
                ' Summaries is looked up and added only once.
                If summary.IndividualID <> WomanID AndAlso LinkedInfants.Any(Function(c) c.ID = summary.IndividualID) = False Then
                    Dim Infant As Child = Family.GetIndividual(summary.IndividualID)
                    If Infant IsNot Nothing Then
                        ' Foster children are excluded. The age test is inclusive, so an
                        ' infant born exactly one year before AsOfThisDate still counts.
                        ' AddYears moves a Feb 29 birth date to Feb 28 of the next year.
                        If Infant.IsFosterChild = False AndAlso Infant.DateOfBirth.AddYears(1) >= AsOfThisDate Then
                            LinkedInfants.Add(Infant)
                        End If
                    End If
                End If
            Next
        End If

        Return LinkedInfants
    End Function

    ''' <summary>
    ''' Get a list of Food Prescriptions for Linked Infants
    ''' </summary>
    ''' <param name="WomanID">Mother's Individual ID</param>
    ''' <param name="EffectiveDate">Effective date to get Food Prescriptions</param>
    ''' <param name="LinkedChildren">List of Children to check for Prescriptions</param>
    ''' <returns>List of Food Prescriptions</returns>
    Public Shared Function GetLinkedFoodPrescriptions(WomanID As Integer, EffectiveDate As Date, LinkedChildren As List(Of Child)) As List(Of FoodPrescription)
        Dim LinkedFoodPrescriptions As New List(Of FoodPrescription)

        If LinkedChildren IsNot Nothing Then
            For Each child As Child In LinkedChildren
                ' Skips the mother, and skips any child who already has a prescription in the
                ' list, so each child gets at most one prescription.
                If child.ID <> WomanID AndAlso LinkedFoodPrescriptions.Any(Function(p) p.IndividualID = child.ID) = False Then
                    ' Children with no prescription on EffectiveDate are left out, so the
                    ' result can be shorter than LinkedChildren.
                    Dim FoodPrescription As FoodPrescription = model.FoodPrescription.GetFoodPrescription(child.ID, EffectiveDate)
                    If FoodPrescription IsNot Nothing Then
                        LinkedFoodPrescriptions.Add(FoodPrescription)
                    End If
                End If
            Next

        End If

        Return LinkedFoodPrescriptions
    End Function

End Class
