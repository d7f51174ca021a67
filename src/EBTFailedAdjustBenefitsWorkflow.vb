Imports Tormevo.Framework

Partial Public Class EBTFailedAdjustBenefitsWorkflow
    Inherits EBTAdjustBenefitsWorkflow
    Public Sub New(svc As IDataService, AdjustBenefitsCallback As Func(Of EBTAdjustBenefitsRequest, EBTResponseMessage))
        MyBase.New(svc, AdjustBenefitsCallback)
    End Sub
    ''' <summary>
    ''' Every exception, including one raised while loading the request, becomes a "9999" response.
    ''' This keeps one bad log entry from aborting the parallel batch in ReprocessEBTAdjustBenefits.
    ''' </summary>
    Public Function ReprocessEBTAdjustBenefitsFailure(failureLogID As Integer) As EBTResponseMessage
        Try
            Dim request As EBTAdjustBenefitsRequest = GetFailedEBTAdjustBenefitsRequest(failureLogID)
            Return AdjustBenefits(request)
        Catch ex As Exception
            Return New EBTResponseMessage("AdjustBenefits", "9999", ex)
        End Try
    End Function
    Public Function ReprocessFMEBTAdjustBenefitsFailure(failureLogID As Integer) As EBTResponseMessage
        Try
            Dim request As EBTAdjustBenefitsRequest = GetFailedFMEBTAdjustBenefitsRequest(failureLogID)
            Return FMAdjustBenefits(request)
        Catch ex As Exception
            Return New EBTResponseMessage("AdjustBenefits", "9999", ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns the number of failure logs retried, not the number that failed again, plus the new
    ''' exceptions keyed by failure log ID.
    ''' </summary>
    Public Function ReprocessEBTAdjustBenefits(IsIssuance As Boolean) As Tuple(Of Integer, SortedList(Of Integer, Guid))
        Dim failureLogIDs As List(Of Integer) = GetFailedAdjustBenefitsLogIDs(IsIssuance)
        Dim responseMessages As List(Of EBTResponseMessage) = failureLogIDs.ParallelExecute(AddressOf ReprocessEBTAdjustBenefitsFailure)
        Dim newExceptions As New SortedList(Of Integer, Guid)
        ' Results are paired with IDs by index. ParallelExecute must return exactly one message
        ' per ID, in the same order as failureLogIDs.
        For i As Integer = 0 To failureLogIDs.Count - 1
            EBTResponseMessage.LogException(newExceptions, failureLogIDs(i), responseMessages(i))
        Next
        Return New Tuple(Of Integer, SortedList(Of Integer, Guid))(failureLogIDs.Count, newExceptions)
    End Function

    ''' <summary>
    ''' Same as ReprocessEBTAdjustBenefits, but uses the FM failure logs and the FM adjust benefits
    ''' call.
    ''' </summary>
    Public Function ReprocessFMEBTAdjustBenefits(IsIssuance As Boolean) As Tuple(Of Integer, SortedList(Of Integer, Guid))
        Dim failureLogIDs As List(Of Integer) = GetFailedFMAdjustBenefitsLogIDs(IsIssuance)
        Dim responseMessages As List(Of EBTResponseMessage) = failureLogIDs.ParallelExecute(AddressOf ReprocessFMEBTAdjustBenefitsFailure)
        Dim newExceptions As New SortedList(Of Integer, Guid)
        For i As Integer = 0 To failureLogIDs.Count - 1
            EBTResponseMessage.LogException(newExceptions, failureLogIDs(i), responseMessages(i))
        Next
        Return New Tuple(Of Integer, SortedList(Of Integer, Guid))(failureLogIDs.Count, newExceptions)
    End Function

    ''' <summary>
    ''' Adds one failure log row for each void transaction that has none yet. The LEFT JOIN with
    ''' L.ID IS NULL means a repeated run adds nothing for voids already logged. Only one of
    ''' ErrorDateTime and SuccessfulDateTime is filled, chosen by IsSuccessfullyCommunicated.
    ''' ErrorDateTime falls back to LastModifiedDate, and a NULL flag leaves both dates empty.
    ''' </summary>
    Public Sub AddMissingEBTVoidTransactionsToAdjustBenefitsFailureLog()
        Using db As New FoodContext(DataService)
            Dim SQLQuery As String = <![CDATA[
                INSERT	EBTAdjustBenefitsFailureLog (EBTVoidTransactionID, ctEBTErrorCodeID, IsSuccessfullyCommunicated, ErrorDateTime, SuccessfulDateTime, CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID)  
                SELECT	EBTVoidTransactionID = EVT.ID, 
		                EVT.ctEBTErrorCodeID, 
		                EVT.IsSuccessfullyCommunicated, 
		                ErrorDateTime = CASE WHEN EVT.IsSuccessfullyCommunicated = 0 THEN COALESCE(EVT.ErrorDateTime, EVT.LastModifiedDate) END,
		                SuccessfulDateTime = CASE WHEN EVT.IsSuccessfullyCommunicated = 1 THEN EVT.LastModifiedDate END,
		                EVT.CreatedDate,
		                EVT.CreatedByAppUserID,
		                EVT.LastModifiedDate,
		                EVT.LastModifiedByAppUserID
                FROM	EBTVoidTransaction EVT
		                LEFT JOIN EBTAdjustBenefitsFailureLog L ON L.EBTVoidTransactionID = EVT.ID
                WHERE	L.ID IS NULL
                ORDER BY EVT.ID
                ]]>.Value
            db.ExecuteNonQuery(SQLQuery, Nothing, False)
            db.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Gets a single failed EBT Adjust Benefits Request
    ''' </summary>
    ''' <param name="failureLogID">EBTAdjustBenefitsFailureLog ID representing the failed EBT transaction we're going to re-process.</param>
    Public Function GetFailedEBTAdjustBenefitsRequest(failureLogID As Integer) As EBTAdjustBenefitsRequest
        Using db As New FoodContext(DataService)
            'Get the original transaction by the failure log ID. First load the EBTAdjustBenefitsRequest with original food instrument value for each benefit.
            Dim request As EBTAdjustBenefitsRequest = db.ExecuteScalar(Of EBTAdjustBenefitsRequest)(GetBaseEBTAdjustBenefitsQuery(failureLogID, Nothing, False), Nothing, False)
            ' With no base row the method returns Nothing and no benefits are loaded. FailureLogID
            ' is set only on a found request.
            If request IsNot Nothing Then
                request.FailureLogID = failureLogID
                'Now get all of the benefits in the last adjust benefits request with their original food instrument values.
                request.Benefits = db.ExecuteSQLQuery(Of EBTFoodBenefit)(GetBaseEBTAdjustBenefitsDetailQuery(failureLogID, Nothing, False), Nothing)
            End If
            Return request
        End Using
    End Function
    ''' <summary>
    ''' Same as GetFailedEBTAdjustBenefitsRequest, but built from the FM base and detail queries.
    ''' </summary>
    Public Function GetFailedFMEBTAdjustBenefitsRequest(failureLogID As Integer) As EBTAdjustBenefitsRequest
        Using db As New FoodContext(DataService)
            'Get the original transaction by the failure log ID. First load the EBTAdjustBenefitsRequest with original food instrument value for each benefit.
            Dim request As EBTAdjustBenefitsRequest = db.ExecuteScalar(Of EBTAdjustBenefitsRequest)(GetBaseFMEBTAdjustBenefitsQuery(failureLogID, Nothing, False), Nothing, False)
            If request IsNot Nothing Then
                request.FailureLogID = failureLogID
                'Now get all of the benefits in the last adjust benefits request with their original food instrument values.
                request.Benefits = db.ExecuteSQLQuery(Of EBTFoodBenefit)(GetBaseFMEBTAdjustBenefitsDetailQuery(failureLogID, Nothing, False), Nothing)
            End If
            Return request
        End Using
    End Function

    ''' <summary>
    ''' IDs of the failure logs not yet communicated successfully, oldest first: the issuance logs
    ''' (tied to a food instrument) when IsIssuance is set, else the void logs (tied to a void
    ''' transaction).
    ''' </summary>
    Private Function GetFailedAdjustBenefitsLogIDs(IsIssuance As Boolean) As List(Of Integer)
        Using db As New FoodContext(DataService)
            Return db.EBTAdjustBenefitsFailureLogs.Where(Function(l) Not l.IsSuccessfullyCommunicated AndAlso l.EBTVoidTransactionID.HasValue <> IsIssuance).OrderBy(Function(l) l.ID).Select(Function(l) l.ID).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Same as GetFailedAdjustBenefitsLogIDs for the FM failure logs, where a void log is tied to a
    ''' farmers market food instrument void.
    ''' </summary>
    Private Function GetFailedFMAdjustBenefitsLogIDs(IsIssuance As Boolean) As List(Of Integer)
        Using db As New FoodContext(DataService)
            Return db.FarmersMarketEBTAdjustBenefitsFailureLogs.Where(Function(l) Not l.IsSuccessfullyCommunicated AndAlso l.FarmersMarketFoodInstrumentVoidID.HasValue <> IsIssuance).OrderBy(Function(l) l.ID).Select(Function(l) l.ID).ToList()
        End Using
    End Function
End Class
