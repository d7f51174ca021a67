' Defines serializable request types for EBT updates (reactivation by clinic, family and
' individual; vendor status; and benefit adjustments carrying food benefit lines) plus extension
' functions over the adjustment request. IsIssuance and IsVoid classify an adjustment by its
' BenefitReasonID, and GetRequestString uses them to pick its verb before handing each benefit
' line to the EBTFoodBenefit version of GetRequestString. IsParticipationNeeded checks the two
' inputs that ToEBTUpdateParticipationRequest reads: a positive failure log ID and a
' delayed-participation flag. ToEBTUpdateParticipationRequest then resolves the instrument and
' individuals from the database.
Imports System.Runtime.Serialization

<DataContract()>
<Serializable()>
Public Class EBTUpdateReactivateEBARequest
    <DataMember()>
    Public Property FailureLogID As Integer?

    <DataMember()>
    Public Property ClinicID As Integer?

    <DataMember()>
    Public Property FamilyID As Integer?

    <DataMember()>
    Public Property FosterIndividualID As Integer?

    <DataMember()>
    Public Property IndividualID As Integer?

    ''' <summary>
    ''' Leaves every ID Nothing, so the properties must be set individually.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Any argument may be Nothing, and its ID then stays Nothing.
    ''' </summary>
    Public Sub New(clinic As Clinic, family As Family, individual As Individual)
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
            ' Foster children fill FosterIndividualID and everyone else fills IndividualID, so
            ' this path never sets both.
            If individual.IsFosterChild Then
                Me.FosterIndividualID = individual.ID
            Else
                Me.IndividualID = individual.ID
            End If
        End If

    End Sub
End Class


<DataContract()>
<Serializable()>
Public Class EBTUpdateVendorRequest

    <DataMember()>
    Public Property FailureLogID As Integer?

    <DataMember()>
    Public Property VendorID As Integer?

    <DataMember()>
    Public Property IsDisconnected As Boolean

    <DataMember()>
    Public Property AllowInactive As Boolean
End Class

<DataContract()>
<Serializable()>
Public Class EBTAdjustBenefitsRequest
    <DataMember()>
    Public Property FailureLogID As Integer?

    <DataMember()>
    Public Property UniqueBenefitID As Decimal?

    <DataMember()>
    Public Property EBTCardNumber As String

    <DataMember()>
    Public Property HouseholdID As String

    <DataMember()>
    Public Property ClinicID As Integer?

    <DataMember()>
    Public Property BenefitStartDate As Date?

    <DataMember()>
    Public Property BenefitEndDate As Date?

    <DataMember()>
    Public Property BenefitReasonID As Integer?

    ''' <summary>
    ''' Nullable on purpose: IsParticipationNeeded tests only whether this has a value, so an
    ''' explicit False still counts.
    ''' </summary>
    <DataMember()>
    Public Property IsMockParticipant As Boolean?

    <DataMember()>
    Public Property IsDelayedParticipation As Boolean?


    <DataMember()>
    Public Property Benefits As List(Of EBTFoodBenefit)

End Class

Public Module EBTAdjustBenefitsRequestExtensions

    ''' <summary>
    ''' Indicates if the request is for an Issuance.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsIssuance(request As EBTAdjustBenefitsRequest) As Boolean
        ' A Nothing reason becomes 0, which matches neither issuance nor void. A Nothing request
        ' returns False.
        Return request IsNot Nothing AndAlso request.BenefitReasonID.GetValueOrDefault = 1
    End Function

    ''' <summary>
    ''' Indicates if the request is for void benefits.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsVoid(request As EBTAdjustBenefitsRequest) As Boolean
        Return request IsNot Nothing AndAlso request.BenefitReasonID.GetValueOrDefault = 2
    End Function

    ''' <summary>
    ''' Indicates if the request contains the information needed for participation.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsParticipationNeeded(request As EBTAdjustBenefitsRequest) As Boolean
        ' For example, FailureLogID 5 with IsDelayedParticipation False gives True, while a
        ' Nothing FailureLogID (read as 0) gives False.
        Return request IsNot Nothing AndAlso request.FailureLogID.GetValueOrDefault > 0 AndAlso request.IsDelayedParticipation.HasValue
    End Function

    ''' <summary>
    ''' Builds the participation update for the food instrument behind the request's failure log:
    ''' the log's instrument, or the instrument of its void transaction. The individuals are those
    ''' linked to that void transaction, or, for an issuance, to the replacement voids the
    ''' instrument was issued for. An unknown log gives an empty request.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToEBTUpdateParticipationRequest(request As EBTAdjustBenefitsRequest, svc As IDataService) As EBTUpdateParticipationRequest
        ' A missing failure log ID is looked up as 0.
        Dim logID As Integer = request.FailureLogID.GetValueOrDefault()
        ' Every query is materialized with FirstOrDefault or ToList before the context is disposed
        ' at End Using.
        Using db As New FoodContext(svc)
            Dim log As EBTAdjustBenefitsFailureLog = db.EBTAdjustBenefitsFailureLogs.FirstOrDefault(Function(l) l.ID = logID)
            If log Is Nothing Then Return New EBTUpdateParticipationRequest()
            Dim foodInstrumentID As Integer? = log.FoodInstrumentID
            Dim voidTransactionIDs As New List(Of Integer)
            If log.EBTVoidTransactionID.HasValue Then
                Dim voidTransactionID As Integer = log.EBTVoidTransactionID.Value
                voidTransactionIDs.Add(voidTransactionID)
                ' The void transaction's instrument takes precedence over the log's own
                ' FoodInstrumentID.
                foodInstrumentID = db.EBTVoidTransactions.Where(Function(t) t.ID = voidTransactionID).Select(Function(t) t.FoodInstrumentId).FirstOrDefault()
            ElseIf foodInstrumentID.HasValue Then
                ' Reached only for a log without a void transaction; it collects the voids this
                ' instrument was issued to replace.
                voidTransactionIDs = db.EBTReplacementDetails.Where(Function(d) d.ReplacementFoodInstrumentID = foodInstrumentID).Select(Function(d) d.EBTVoidTransactionID).ToList()
            End If
            ' When neither branch ran, the ID list is empty and so are the individuals. Distinct
            ' drops individuals linked to several voids.
            Dim individualIDs As List(Of Integer) = db.EBTVoidTransactionToIndividuals.Where(Function(t) voidTransactionIDs.Contains(t.EBTVoidTransactionID)).Select(Function(t) t.IndividualID).Distinct().ToList()
            ' When there is no instrument ID, Nothing is passed instead of an array.
            Return New EBTUpdateParticipationRequest(If(foodInstrumentID.HasValue, {foodInstrumentID.Value}, Nothing), individualIDs, request.IsDelayedParticipation)
        End Using
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetRequestString(request As EBTAdjustBenefitsRequest) As String
        Dim result As New Text.StringBuilder()

        If request IsNot Nothing Then

            ' Any reason other than issuance or void prints "Unknown".
            Dim benType = If(request.IsIssuance, "Issue", If(request.IsVoid, "Void", "Unknown"))
            ' The "0" format rounds to a whole number with no separators, so 1234.6 prints as
            ' "1235".
            Dim benNumb = If(request.UniqueBenefitID Is Nothing, "an unknown benefit number", request.UniqueBenefitID.Value.ToString("0"))
            ' In a custom format, "/" is the current culture's date separator.
            Dim startDate = If(request.BenefitStartDate Is Nothing, "an unknown date", request.BenefitStartDate.Value.ToString("MM/dd/yyyy"))
            Dim endDate = If(request.BenefitEndDate Is Nothing, "an unknown date", request.BenefitEndDate.Value.ToString("MM/dd/yyyy"))

            result.AppendLine(String.Format("{0} the following benefits for account number {1} identified by the serial number {2} for the benefit period {3} thru {4}.",
                                             benType, request.HouseholdID, benNumb, startDate, endDate))

            ' Both a Nothing list and an empty list produce this marker line.
            If request.Benefits Is Nothing OrElse Not request.Benefits.Any Then
                result.AppendLine("*** No benefits were found ***")
            Else
                For Each b In request.Benefits
                    ' Each line's text already ends with a newline, so Append is used here rather
                    ' than AppendLine.
                    result.Append(b.GetRequestString)
                Next
            End If
        End If

        ' A Nothing request yields an empty string.
        Return result.ToString
    End Function

End Module
