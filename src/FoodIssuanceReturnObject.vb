''' <summary>
''' Collects the outcome of food issuance work for transport: flags, food instrument IDs, serial
''' numbers, inventory and void transaction IDs, and the EBT adjust-benefits request/response pairs.
''' Combine folds several such results into one by OR-ing flags and appending lists. The instance
''' query methods read the collected pairs to pick an error code, count failed issuance requests or
''' decide whether communication succeeded. The shared methods apply the same logic across a list of
''' results.
''' </summary>
Public Class FoodIssuanceReturnObject
    <Runtime.Serialization.DataMember>
    Public Property ConcurrentOperationDetected As Boolean

    <Runtime.Serialization.DataMember>
    Public Property FoodInstrumentIDList As List(Of Integer)

    <Runtime.Serialization.DataMember>
    Public Property SerialNumberList As List(Of Decimal)

    <Runtime.Serialization.DataMember>
    Public Property FinalParticipations As List(Of FinalParticipationTransportObject)

    <Runtime.Serialization.DataMember>
    Public Property FormulaInsufficient As Boolean

    <Runtime.Serialization.DataMember>
    Public Property LocalInventoryIssuanceTransactionIDs As List(Of Integer)

    <Runtime.Serialization.DataMember>
    Public Property ReplacementIssuanceDelayedSignaturePartToFIIDList As List(Of Integer)

    <Runtime.Serialization.DataMember>
    Public Property EBTErrorCode As String

    <Runtime.Serialization.DataMember>
    Public Property LocalInventoryReturnTransactionIDs As List(Of Integer)

    <Runtime.Serialization.DataMember>
    Public Property EBTVoidTransactionIDs As List(Of Integer)

    <Runtime.Serialization.DataMember>
    Public Property EBTVoidTransactionSerialNumbers As List(Of Decimal)

    <Runtime.Serialization.DataMember>
    Public Property EBTResponses As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))


    ''' <summary>
    ''' Specialized Constructor
    ''' </summary>
    Public Sub New()
        ' FinalParticipations, LocalInventoryIssuanceTransactionIDs, EBTErrorCode and
        ' FormulaInsufficient are left at their defaults here, so Combine creates those two lists
        ' on first use while the others must already exist.
        EBTResponses = New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        FoodInstrumentIDList = New List(Of Integer)
        SerialNumberList = New List(Of Decimal)
        Me.ConcurrentOperationDetected = False
        Me.ReplacementIssuanceDelayedSignaturePartToFIIDList = New List(Of Integer)
        LocalInventoryReturnTransactionIDs = New List(Of Integer)
        EBTVoidTransactionIDs = New List(Of Integer)
        EBTVoidTransactionSerialNumbers = New List(Of Decimal)
        EBTResponses = New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
    End Sub

    ''' <summary>
    ''' Combine
    ''' </summary>
    ''' <param name="Source"></param>
    Public Sub Combine(ByVal Source As FoodIssuanceReturnObject)
        ' A Nothing source leaves this object unchanged. Once a flag is True it stays True, and
        ' lists are appended in order with duplicates kept.
        If Source IsNot Nothing Then
            Me.ConcurrentOperationDetected = Me.ConcurrentOperationDetected OrElse Source.ConcurrentOperationDetected
            Me.FormulaInsufficient = Me.FormulaInsufficient OrElse Source.FormulaInsufficient

            If Source.FinalParticipations IsNot Nothing Then
                ' This list may still be Nothing because the constructor does not create it.
                If Me.FinalParticipations Is Nothing Then
                    Me.FinalParticipations = New List(Of FinalParticipationTransportObject)
                End If
                Me.FinalParticipations.AddRange(Source.FinalParticipations)
            End If

            If Source.FoodInstrumentIDList IsNot Nothing Then
                ' This appends without a null check, so it depends on the constructor having
                ' created the target list.
                Me.FoodInstrumentIDList.AddRange(Source.FoodInstrumentIDList)
            End If

            If Source.SerialNumberList IsNot Nothing Then
                Me.SerialNumberList.AddRange(Source.SerialNumberList)
            End If

            If Source.LocalInventoryIssuanceTransactionIDs IsNot Nothing Then
                If Me.LocalInventoryIssuanceTransactionIDs Is Nothing Then
                    Me.LocalInventoryIssuanceTransactionIDs = New List(Of Integer)
                End If
                Me.LocalInventoryIssuanceTransactionIDs.AddRange(Source.LocalInventoryIssuanceTransactionIDs)
            End If

            If Source.ReplacementIssuanceDelayedSignaturePartToFIIDList IsNot Nothing Then
                Me.ReplacementIssuanceDelayedSignaturePartToFIIDList.AddRange(Source.ReplacementIssuanceDelayedSignaturePartToFIIDList)
            End If

            ' We retain the more recent error code as recorded from the most recent transaction.
            If Source.EBTErrorCode IsNot Nothing Then
                Me.EBTErrorCode = Source.EBTErrorCode
            End If

            If Source.EBTVoidTransactionIDs IsNot Nothing Then
                Me.EBTVoidTransactionIDs.AddRange(Source.EBTVoidTransactionIDs)
            End If

            If Source.EBTVoidTransactionSerialNumbers IsNot Nothing Then
                Me.EBTVoidTransactionSerialNumbers.AddRange(Source.EBTVoidTransactionSerialNumbers)
            End If

            If Source.EBTResponses IsNot Nothing Then
                Me.EBTResponses.AddRange(Source.EBTResponses)
            End If
        End If
    End Sub

    Public Function IsUnrecoverableFailure() As Boolean
        ' Any Nothing or empty response list gives False.
        Return Me.EBTResponses IsNot Nothing AndAlso Me.EBTResponses.Any(Function(r) r.IsUnrecoverableFailure())
    End Function

    Public Function IsSuccessfullyCommunicated() As Boolean
        ' Needs at least one success and no unrecoverable failure, so an empty list, or one
        ' holding only recoverable failures, gives False.
        Return Me.EBTResponses IsNot Nothing AndAlso
            Me.EBTResponses.Any(Function(r) r.IsSuccess()) AndAlso
            Not Me.EBTResponses.Any(Function(r) r.IsUnrecoverableFailure())
    End Function

    Public Function GetEBTErrorCode() As String
        ' Returned unchanged when there are no pairs.
        Dim EBTErrorCode As String = "0000"

        If EBTResponses IsNot Nothing AndAlso EBTResponses.Count > 0 Then
            'Get the first failure in the list. If there's no failure return the first error code.
            Dim OrderedEBTResponse = From Response In EBTResponses Order By Response.IsUnrecoverableFailure() Descending, Response.IsFailure() Descending, EBTResponses.IndexOf(Response)
            ' Descending puts True before False. With pairs [success A, failure B, unrecoverable
            ' C], the order is C, B, A, so C's code wins. With all successes, the first pair's
            ' code is used. The code may be Nothing if that response carries none.
            EBTErrorCode = OrderedEBTResponse.Select(Function(r) r.Response.ErrorCode).FirstOrDefault()
        End If

        Return EBTErrorCode
    End Function

    Public Function GetAutomaticallyVoidedFoodInstrumentCount() As Integer
        Dim VoidCount As Integer = 0

        If EBTResponses IsNot Nothing AndAlso EBTResponses.Count > 0 Then
            ' Counts pairs whose request is an issuance and that failed unrecoverably. Pairs with
            ' no request are skipped.
            VoidCount = EBTResponses.Where(Function(r) r.Request IsNot Nothing AndAlso r.Request.IsIssuance() AndAlso r.IsUnrecoverableFailure()).Count()
        End If

        Return VoidCount
    End Function

    Public Shared Function GetEBTErrorCode(ByVal ReturnObjects As List(Of FoodIssuanceReturnObject)) As String
        Dim EBTErrorCode As String = "0000"

        ' Scans in order and stops at the first object whose code differs from "0000". For
        ' example, codes "0000", "0051", "0005" give "0051". An empty list gives "0000", and a
        ' Nothing list throws in the loop.
        For Each ReturnObject In ReturnObjects
            EBTErrorCode = ReturnObject.GetEBTErrorCode()

            'At the first failure (decline or error)return this error code
            If EBTErrorCode <> "0000" Then
                Exit For
            End If
        Next

        Return EBTErrorCode
    End Function

    Public Shared Function GetEBTAdjustBenefitResponses(ByVal ReturnObjects As List(Of FoodIssuanceReturnObject)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        Dim EBTResponses As New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

        ' Nothing or empty input gives an empty list. Pairs are concatenated in input order, and
        ' objects without EBTResponses are skipped.
        If ReturnObjects IsNot Nothing AndAlso ReturnObjects.Count > 0 Then
            For Each ReturnObject In ReturnObjects
                If ReturnObject.EBTResponses IsNot Nothing Then
                    EBTResponses.AddRange(ReturnObject.EBTResponses)
                End If
            Next
        End If

        Return EBTResponses
    End Function
End Class
