' Holds a vendor survey's aggregated counts and denial dates, turns them into a list of rule
' codes, and maps those codes to a survey status. Callers set the counts and dates, call Validate
' to rebuild ValidationRules, then use the Is* checks or GetPriceSurveyStatusID. Validate runs
' five checks in a fixed order. The missing-inventory and NTE checks can first recompute their
' counts from UPC lists, and the other checks only read counts already set. Before Validate runs,
' ValidationRules is Nothing, so IsValid returns False.
Imports System.Runtime.Serialization
Imports Tormevo.Utilities

<DataContract()>
Public Class PriceSurveyValidationSearchResult
    Inherits ModelBase

#Region " DataMembers "

    <DataMember()>
    Public Property VendorID As Integer

    <DataMember()>
    Public Property SurveyDate As Date?

    <DataMember()>
    Public Property IsSubCategoryLevel As Boolean

    <DataMember()>
    Public Property FirstDenialDate As Date?

    <DataMember()>
    Public Property LastDenialDate As Date?

    <DataMember()>
    Public Property DenialCount As Decimal?

    <DataMember()>
    Public Property EffectiveDateCount As Decimal?

    <DataMember()>
    Public Property FutureDateCount As Decimal?

    <DataMember()>
    Public Property NTEOverageCount As Decimal?

    <DataMember()>
    Public Property MissingMinimumInventoryCount As Decimal?

    <DataMember()>
    Public Property MissingMinimumInventoryUPCs As Dictionary(Of String, String)

    <DataMember()>
    Public Property ValidationRules As List(Of Integer)

#End Region

#Region " Methods "

    Public Function IsValid() As Boolean
        ' Passing means the list exists and is empty, so a result that was never validated is not
        ' valid.
        Return ValidationRules IsNot Nothing AndAlso Not ValidationRules.Any()
    End Function

    Public Function IsDuplicateEffectiveDateFound() As Boolean
        Return ValidationRules IsNot Nothing AndAlso ValidationRules.Contains(PriceSurvey.PriceSurveyValidationRules.DuplicateEffectiveDateFound)
    End Function

    Public Function IsMissingMinimumInventoryItems() As Boolean
        Return ValidationRules IsNot Nothing AndAlso ValidationRules.Contains(PriceSurvey.PriceSurveyValidationRules.MissingMinimumInventory)
    End Function

    Public Function IsFutureSubmissionLimitExceeded() As Boolean
        Return ValidationRules IsNot Nothing AndAlso ValidationRules.Contains(PriceSurvey.PriceSurveyValidationRules.FutureSubmissionLimitExceeded)
    End Function

    Public Function IsEarlySubmission() As Boolean
        Return ValidationRules IsNot Nothing AndAlso ValidationRules.Contains(PriceSurvey.PriceSurveyValidationRules.EarlySubmission)
    End Function

    Public Function IsNTEPriceExceeded() As Boolean
        Return ValidationRules IsNot Nothing AndAlso ValidationRules.Contains(PriceSurvey.PriceSurveyValidationRules.ExceedNTE)
    End Function

    ''' <summary>
    ''' The existing list is cleared and reused rather than replaced, so a list returned by an
    ''' earlier call shows the new codes. If either UPC list is omitted, the matching check tests
    ''' only the counts already stored.
    ''' </summary>
    Public Function Validate(Optional MinimumInventoryPriceSurveyUPCs As List(Of PriceSurveyUpc) = Nothing, Optional PriceSurveyUPCs As List(Of PriceSurveyUpc) = Nothing) As List(Of Integer)
        If ValidationRules Is Nothing Then
            ValidationRules = New List(Of Integer)()
        Else
            ValidationRules.Clear()
        End If
        ValidateDuplicateEffectiveDates(ValidationRules)
        ValidateFutureDates(ValidationRules)
        ValidateMissingMinimumInventory(ValidationRules, MinimumInventoryPriceSurveyUPCs, PriceSurveyUPCs)
        ValidateNTEOverages(ValidationRules, PriceSurveyUPCs)
        ValidateResubmissionDate(ValidationRules)
        Return ValidationRules
    End Function

    Public Function GetPriceSurveyStatusID() As PriceSurvey.PriceSurveyStatuses
        ' Precedence is fixed. Example: rules {ExceedNTE, EarlySubmission} give
        ' DeniedPriceOverage, and adding MissingMinimumInventory makes it Unsubmitted.
        If IsValid() Then
            Return PriceSurvey.PriceSurveyStatuses.Active
        ElseIf IsDuplicateEffectiveDateFound() OrElse IsMissingMinimumInventoryItems() OrElse IsFutureSubmissionLimitExceeded() Then
            Return PriceSurvey.PriceSurveyStatuses.Unsubmitted
        ElseIf IsNTEPriceExceeded() Then
            Return PriceSurvey.PriceSurveyStatuses.DeniedPriceOverage
        ElseIf IsEarlySubmission() Then
            Return PriceSurvey.PriceSurveyStatuses.DeniedEarlySubmission
        Else
            ' Reached only when ValidationRules holds none of the five codes tested above.
            Return PriceSurvey.PriceSurveyStatuses.DeniedResubmissionDenial
        End If
    End Function

    Private Sub ValidateDuplicateEffectiveDates(Validations As List(Of Integer))
        ' A Nothing count is treated as zero, so only a positive count raises the rule.
        If Validations IsNot Nothing AndAlso EffectiveDateCount.GetValueOrDefault() > 0 Then
            Validations.MergeRange({PriceSurvey.PriceSurveyValidationRules.DuplicateEffectiveDateFound})
        End If
    End Sub

    Private Function IsResubmissionLimitExceeded(Value As Decimal?) As Boolean
        Dim PriceSurveyResubmissionLimit As Integer = SystemConfiguration.Current.PriceSurveyResubmissionsAllowed()
        ' A configured limit of zero or less turns this check off. Example: with a limit of 3, a
        ' value of 3 is exceeded and 2 is not.
        Return (PriceSurveyResubmissionLimit > 0) AndAlso (Value.GetValueOrDefault() >= PriceSurveyResubmissionLimit)
    End Function

    Private Sub ValidateFutureDates(Validations As List(Of Integer))
        If Validations IsNot Nothing AndAlso IsResubmissionLimitExceeded(FutureDateCount) Then
            Validations.MergeRange({PriceSurvey.PriceSurveyValidationRules.FutureSubmissionLimitExceeded})
        End If
    End Sub

    Private Sub ValidateMissingMinimumInventory(Validations As List(Of Integer), ExpectedPriceSurveyUPCs As List(Of PriceSurveyUpc), PriceSurveyUPCs As List(Of PriceSurveyUpc))
        ' At subcategory level, or when either list is missing, no recount is done, but a
        ' MissingMinimumInventoryCount that is already set is still tested below.
        If Not Me.IsSubCategoryLevel AndAlso ExpectedPriceSurveyUPCs IsNot Nothing AndAlso PriceSurveyUPCs IsNot Nothing Then
            Dim UPCs As Dictionary(Of String, String) = New Dictionary(Of String, String)()

            ' Only required UPCs are considered. Ordering by code, then description, decides which
            ' description is kept when two lines share a code.
            Dim OrderedExpectedPriceSurveyUPCs As List(Of PriceSurveyUpc) = (From upc As PriceSurveyUpc In ExpectedPriceSurveyUPCs
                                                                             Where upc.IsRequiredOnPriceSurvey
                                                                             Order By upc.UPC.Code, upc.UPC.Description).ToList()

            ' A submitted line priced at zero or less counts as missing.
            Dim NonZeroPriceSurveyUPCs = (From upc As PriceSurveyUpc In PriceSurveyUPCs Where upc.SurveyPrice > 0).ToList()
            For Each ExpectedPriceSurveyUPC As PriceSurveyUpc In OrderedExpectedPriceSurveyUPCs
                Dim UpcID = ExpectedPriceSurveyUPC.UpcID
                If Not NonZeroPriceSurveyUPCs.Any(Function(m) m.UpcID = UpcID) AndAlso Not UPCs.ContainsKey(ExpectedPriceSurveyUPC.UPC.Code) Then
                    UPCs.Add(ExpectedPriceSurveyUPC.UPC.Code, ExpectedPriceSurveyUPC.UPC.Description)
                End If
            Next ExpectedPriceSurveyUPC

            ' When nothing is missing, the earlier count and UPC dictionary stay as they were
            ' rather than being reset.
            If UPCs.Any() Then
                Me.MissingMinimumInventoryCount = UPCs.Count
                Me.MissingMinimumInventoryUPCs = UPCs
            End If
        End If
        ValidateMissingMinimumInventory(Validations)
    End Sub

    Private Sub ValidateMissingMinimumInventory(Validations As List(Of Integer))
        If Validations IsNot Nothing AndAlso MissingMinimumInventoryCount.GetValueOrDefault() > 0 Then
            Validations.MergeRange({PriceSurvey.PriceSurveyValidationRules.MissingMinimumInventory})
        End If
    End Sub

    Private Sub ValidateNTEOverages(Validations As List(Of Integer), PriceSurveyUPCs As List(Of PriceSurveyUpc))
        If PriceSurveyUPCs IsNot Nothing AndAlso PriceSurveyUPCs.Any() Then
            ' Only lines with a positive price above a positive NTE are counted. A line with no
            ' NTE never counts, because the final m.NTE > 0 test is not True for it. Example:
            ' price 12.50 with NTE 10 counts, and with NTE 0 it does not. A Nothing or empty list
            ' keeps the earlier count.
            Me.NTEOverageCount = (From m In PriceSurveyUPCs Where m.SurveyPrice > 0 AndAlso Convert.ToDouble(m.SurveyPrice) > If(m.NTE, 999.99) AndAlso m.NTE > 0).Count()
        End If
        ValidateNTEOverages(Validations)
    End Sub

    Private Sub ValidateNTEOverages(Validations As List(Of Integer))
        If Validations IsNot Nothing AndAlso NTEOverageCount.GetValueOrDefault() > 0 Then
            Validations.MergeRange({PriceSurvey.PriceSurveyValidationRules.ExceedNTE})
        End If
    End Sub

    Private Sub ValidateResubmissionDate(Validations As List(Of Integer))
        If Validations IsNot Nothing Then
            Dim MaxResubmissionDate As Date = FirstDenialDate.GetValueOrDefault().Date().AddDays(SystemConfiguration.Current.MaximumDaysGracePriceSurveyResubmissionAllowed())
            ' A Nothing LastDenialDate falls back to the default Date, so the wait is measured
            ' from that minimum value.
            Dim MinResubmissionDate As Date = LastDenialDate.GetValueOrDefault().Date().AddDays(SystemConfiguration.Current.MinimumWaitDaysToResubmitPriceSurvey())

            Dim DenialCountValue As Decimal = DenialCount.GetValueOrDefault()

            ' A survey with no SurveyDate is judged as if dated today.
            Dim EffectiveDateValue As Date = SurveyDate.GetValueOrDefault(TormevoDate.Today()).Date()
            Dim IsValidMaxResubmissionDate As Boolean = (DenialCountValue <= 0) OrElse (EffectiveDateValue <= MaxResubmissionDate)
            ' With no denials the wait never applies. Example: with a last denial on day D and a
            ' 7-day wait, survey dates before D+7 fail.
            Dim IsValidMinResubmissionDate As Boolean = (DenialCountValue <= 0) OrElse (EffectiveDateValue >= MinResubmissionDate)

            ' Only dates before the wait ends are flagged. Once denials reach the limit, the rule
            ' becomes FutureSubmissionLimitExceeded. Otherwise it is EarlySubmission.
            If Not IsValidMinResubmissionDate Then
                ' This uses DenialCount against the resubmission limit. Example: with a limit of
                ' 3, three denials give FutureSubmissionLimitExceeded and two give
                ' EarlySubmission.
                If IsResubmissionLimitExceeded(DenialCount) Then
                    Validations.MergeRange({PriceSurvey.PriceSurveyValidationRules.FutureSubmissionLimitExceeded})
                Else
                    Validations.MergeRange({PriceSurvey.PriceSurveyValidationRules.EarlySubmission})
                End If
            End If
        End If
    End Sub

#End Region

End Class
