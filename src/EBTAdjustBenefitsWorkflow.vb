' Sends WIC and farmers market benefit adjustments to EBT through a callback and records each
' outcome with inline T-SQL. A serial number becomes a request in Create*Request via the GetBase*
' queries. AdjustBenefits or FMAdjustBenefits passes it to AdjustBenefitsCallback, and a Log*
' method then writes the failure log, the instrument status and, on success, participation. Void
' methods record void transactions, optionally mark instruments void and withdraw participation,
' then send debits down the same path. FoodInstrumentType and IsFMIssuance are instance state: the
' Issue* and VoidFM* methods set them, and every later request on that instance reads them.
#Region " Imports "

Imports System.Data.Entity
Imports System.Linq.Expressions
Imports Tormevo.Framework.ExtensionMethods

#End Region

''' <summary>
''' This class makes up the workflow for the ebt.
''' </summary>
Partial Public Class EBTAdjustBenefitsWorkflow

#Region " Public Properties "

    ''' <summary>
    ''' Every FoodContext and VendorContext opened here is built from this service. Each method
    ''' opens its own short-lived context, so no database context outlives a single call. Its
    ''' LoggedInUserID stamps rows in the participation, duplicate issuance and void transaction
    ''' SQL. The logging and voiding SQL uses AppUser.LoggedInUserID instead.
    ''' </summary>
    Public Property DataService As IDataService

    ''' <summary>
    ''' The callback to be called to issue benefits to the EBT System. 
    ''' </summary>
    Public Property AdjustBenefitsCallback As Func(Of EBTAdjustBenefitsRequest, EBTResponseMessage)

    ''' <summary>
    ''' When set, this is the first argument to GetNextSerialNumberCallback; when unset,
    ''' GetNextSerialNumber passes 1 in its place. The longer constructor always gives it a value
    ''' because its parameter there is a plain Integer.
    ''' </summary>
    Public Property DisconnectedServerID As Integer?
    ''' <summary>
    ''' Takes a server id and a desired count and returns a serial number as a Decimal. Only the
    ''' longer constructor assigns it. An instance built with the short constructor needs it set
    ''' before reaching GetNextSerialNumber, CreateDuplicateIssuance, or a void of an issued WIC
    ''' instrument through CreateEBTVoidTransactions.
    ''' </summary>
    Public Property GetNextSerialNumberCallback As Func(Of Integer, Integer, Decimal)
    ''' <summary>
    ''' A value of 2 sends AdjustBenefits and FMAdjustBenefits results to
    ''' LogEBTEducationalBuyAdjustBenefits instead of the failure-log writers.
    ''' IssueEBTFoodInstrument and IssueFMEBTFoodInstrument overwrite it. It then keeps that value
    ''' for every later request on the same instance, including batch calls made afterward.
    ''' </summary>
    Public Property FoodInstrumentType As Integer? 'this property can be used to control certain behaviors for the FM EBT Workflow

    ''' <summary>
    ''' CreateFMEBTAdjustBenefitsRequest reads this to choose BenefitReasonID 1 (credit) or 2
    ''' (debit). It starts True. VoidFMEBTFoodInstruments sets it False before sending its debits,
    ''' and from then on every FM request built on this instance is a debit until something sets it
    ''' back to True.
    ''' </summary>
    Public Property IsFMIssuance As Boolean = True
#End Region

#Region " Constructors "

    ''' <summary>
    ''' The constructor accepts an IDataService and a function to call to issue benefits in EBT.
    ''' </summary>
    ''' <param name="svc">The data service used for EBT</param>
    ''' <param name="AdjustBenefitsCallback">The function to call to make a call to the webservice.</param>
    Public Sub New(svc As IDataService, AdjustBenefitsCallback As Func(Of EBTAdjustBenefitsRequest, EBTResponseMessage))
        ' The short form leaves DisconnectedServerID and GetNextSerialNumberCallback unset. Paths
        ' that draw a new serial number therefore cannot run on an instance built this way unless
        ' the callback is assigned afterward.
        DataService = svc
        Me.AdjustBenefitsCallback = AdjustBenefitsCallback
    End Sub

    ''' <summary>
    ''' The constructor accepts an IDataService and a function to call to issue benefits in EBT.
    ''' </summary>
    ''' <param name="svc">The data service used for EBT</param>
    ''' <param name="AdjustBenefitsCallback">The function to call to make a call to the webservice.</param>
    Public Sub New(svc As IDataService, AdjustBenefitsCallback As Func(Of EBTAdjustBenefitsRequest, EBTResponseMessage), DisconnectedServerID As Integer, GetNextSerialNumberCallback As Func(Of Integer, Integer, Decimal))
        ' Sets everything the short form does plus the serial-number source. That lets this
        ' instance void issued WIC instruments and create duplicate issuances.
        DataService = svc
        Me.AdjustBenefitsCallback = AdjustBenefitsCallback
        Me.DisconnectedServerID = DisconnectedServerID
        Me.GetNextSerialNumberCallback = GetNextSerialNumberCallback
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Use this method to call the ebt web service to adjust benefits in EBT.
    ''' </summary>
    ''' <param name="request">The EBTAdjustBenefitsRequest to send</param>
    ''' <returns>EBTResponseMessage</returns>
    Public Function AdjustBenefits(request As EBTAdjustBenefitsRequest) As EBTResponseMessage
        ' Everything inside is caught, including failures from the logging methods after the
        ' callback has already returned. Each failure is turned into an EBTResponseMessage, so
        ' callers receive a response object rather than an exception. In that case the response
        ' the callback produced is not returned; the error message takes its place.
        Try

            'Call AdjustBenefits through a function to help in unit testing.  
            Dim response = AdjustBenefitsCallback(request)
            ' Chooses where the outcome is recorded. With FoodInstrumentType holding 2, the result
            ' goes to the EducationalBuyDetail row matching the serial number. With any other
            ' value, or none, LogEBTAdjustBenefits finds or creates an EBTAdjustBenefitsFailureLog
            ' row and updates the instrument status. Logging happens before the return, so
            ' FailureLogID is already filled in on the request object the caller holds.
            If Me.FoodInstrumentType.HasValue AndAlso Me.FoodInstrumentType.Value = 2 Then
                LogEBTEducationalBuyAdjustBenefits(request, response)
            Else
                LogEBTAdjustBenefits(request, response)
            End If

            'Pass the result into the method, it will record results to the database.

            Return response

        Catch ex As Exception
            ' Reached when the callback or a log step throws; the fixed operation name and code
            ' are wrapped together with the exception. When the callback itself threw, neither log
            ' method ran, so no failure log row reflects this attempt.
            Return New EBTResponseMessage("AdjustBenefits", "9999", ex)
        End Try
    End Function

    ''' <summary>
    ''' Farmers market twin of AdjustBenefits: same callback and same error wrapping.
    ''' Non-educational results are written by LogFMEBTAdjustBenefits to the FarmersMarket tables
    ''' instead of the WIC ones.
    ''' </summary>
    Public Function FMAdjustBenefits(request As EBTAdjustBenefitsRequest) As EBTResponseMessage
        Try

            'Call AdjustBenefits through a function to help in unit testing.  
            Dim response = AdjustBenefitsCallback(request)
            ' Same routing rule as AdjustBenefits: type 2 goes to the educational buy detail, and
            ' anything else goes to the farmers market failure log.
            If Me.FoodInstrumentType.HasValue AndAlso Me.FoodInstrumentType.Value = 2 Then
                LogEBTEducationalBuyAdjustBenefits(request, response)
            Else
                LogFMEBTAdjustBenefits(request, response)
            End If

            'Pass the result into the method, it will record results to the database.

            Return response

        Catch ex As Exception
            ' The error message uses the operation name AdjustBenefits for FM calls too, so the
            ' name alone does not tell a WIC failure from a farmers market one.
            Return New EBTResponseMessage("AdjustBenefits", "9999", ex)
        End Try
    End Function



    ''' <summary>
    ''' Picks the server id for the serial-number callback. Example: DisconnectedServerID = 7 and
    ''' DesiredCount = 1 calls the callback with (7, 1); with DisconnectedServerID unset the call is
    ''' (1, 1). The callback's result is returned unchanged.
    ''' </summary>
    Public Function GetNextSerialNumber(DesiredCount As Integer) As Decimal
        If DisconnectedServerID.HasValue Then
            Return GetNextSerialNumberCallback(DisconnectedServerID.Value, DesiredCount)
        Else
            Return GetNextSerialNumberCallback(1, DesiredCount)
        End If
    End Function

    ''' <summary>
    ''' Updates the participation for a list of food instrument ids
    ''' </summary>
    Public Function UpdateFoodInstrumentParticipation(request As EBTUpdateParticipationRequest) As Tuple(Of Boolean, System.Exception)
        ' LogEBTAdjustBenefits, LogFMEBTAdjustBenefits, CreateDuplicateIssuance and
        ' FinalizeParticipation all reach participation through this method, so any change here
        ' affects each of them.
        Return UpdateFoodInstrumentParticipationBase(request)
    End Function

    ''' <summary>
    ''' Public method for creating a new EBTAdjustBenefitsRequest that can be sent to the adjust benefits service method.
    ''' </summary>
    ''' <param name="SerialNumber">The unique benefit id (serial number) to get the information for since food instrument is issued.</param>
    ''' <returns>EBTAdjustBenefitsRequest or Nothing if no records found for food instrument.</returns>
    Public Function CreateEBTAdjustBenefitsRequest(SerialNumber As Decimal) As EBTAdjustBenefitsRequest
        ' Header and detail are read on one context. Both queries get a NULL log id and
        ' IsSuccessfullyCommunicated = 0, which selects their serial-number branch rather than the
        ' failure-log branch.
        Using db = New FoodContext(Me.DataService)

            ' Get the header information first
            Dim requestData = db.ExecuteScalar(Of EBTAdjustBenefitsRequest)(GetBaseEBTAdjustBenefitsQuery(Nothing, SerialNumber, False))
            ' The header query returns no row when the serial number matches no void transaction,
            ' food instrument or educational buy detail. The detail query is then skipped and
            ' Nothing is returned.
            If requestData IsNot Nothing Then

                ' The header was found now get the detail benefits information
                requestData.Benefits = db.ExecuteSQLQuery(Of EBTFoodBenefit)(GetBaseEBTAdjustBenefitsDetailQuery(Nothing, SerialNumber, False))
            End If

            ' ProcessEBTAdjustBenefitsRequest passes a Nothing result straight on to
            ' AdjustBenefits, so the callback can receive Nothing for an unknown serial number.
            Return requestData
        End Using
    End Function

    ''' <summary>
    ''' Farmers market counterpart of CreateEBTAdjustBenefitsRequest. The FM header query carries no
    ''' benefit reason, so it is set here: a credit (1) while IsFMIssuance is set, a debit (2) once
    ''' VoidFMEBTFoodInstruments has cleared it.
    ''' </summary>
    Public Function CreateFMEBTAdjustBenefitsRequest(SerialNumber As Decimal) As EBTAdjustBenefitsRequest
        Using db = New FoodContext(Me.DataService)
            ' The FM header query selects no BenefitReasonID column, which is why the next
            ' statement must set it before the request is sent or logged.
            Dim requestData = db.ExecuteScalar(Of EBTAdjustBenefitsRequest)(GetBaseFMEBTAdjustBenefitsQuery(Nothing, SerialNumber, False))
            If requestData IsNot Nothing Then
                ' Example: once VoidFMEBTFoodInstruments has run on this instance, any serial
                ' builds a request with BenefitReasonID 2. LogFMEBTAdjustBenefits then files that
                ' request under the void-log block instead of the instrument block.
                requestData.BenefitReasonID = If(IsFMIssuance, 1, 2)
                ' Farmers market benefits come back as a single line per instrument: category
                ' '97', subcategory '000', and a quantity equal to the instrument's
                ' ObligationAmount. No line comes back for an unknown serial number.
                requestData.Benefits = db.ExecuteSQLQuery(Of EBTFoodBenefit)(GetBaseFMEBTAdjustBenefitsDetailQuery(Nothing, SerialNumber, False))
            End If

            Return requestData
        End Using
    End Function

    ''' <summary>  
    ''' Public method for creating a new EBTAdjustBenefitsRequest that can be sent to the adjust benefits service method and gets a response from the service.
    ''' </summary>
    ''' <param name="SerialNumber">The unique benefit id (serial number) to get the information for a food instrument to create request for.</param>
    ''' <returns>Tuple of the EBTAdjustBenefitsRequest and EBTResponseMessage.</returns>
    Public Function ProcessEBTAdjustBenefitsRequest(SerialNumber As Decimal) As EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)
        ' Declared outside the Try so the catch can still pair the error with whatever request was
        ' built. If building the request threw, the pair carries Nothing as its request.
        Dim request As EBTAdjustBenefitsRequest = Nothing
        Try
            ' Create the request
            request = CreateEBTAdjustBenefitsRequest(SerialNumber)

            ' Issue the request
            Return New EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)(request, AdjustBenefits(request))
        Catch ex As Exception
            ' Normally only failures from CreateEBTAdjustBenefitsRequest land here, because
            ' AdjustBenefits catches its own exceptions and returns them as responses.
            Return New EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)(request, New EBTResponseMessage("AdjustBenefits", "9999", ex))
        End Try
    End Function

    ''' <summary>  
    ''' Public method for creating a new FM EBTAdjustBenefitsRequest that can be sent to the adjust benefits service method and gets a response from the service.
    ''' </summary>
    ''' <param name="SerialNumber">The unique benefit id (serial number) to get the information for a food instrument to create request for.</param>
    ''' <returns>Tuple of the EBTAdjustBenefitsRequest and EBTResponseMessage.</returns>
    Public Function ProcessFMEBTAdjustBenefitsRequest(SerialNumber As Decimal) As EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)
        ' Same shape as ProcessEBTAdjustBenefitsRequest; the request variable sits outside the Try
        ' for the same reason.
        Dim request As EBTAdjustBenefitsRequest = Nothing
        Try
            ' Create the request
            request = CreateFMEBTAdjustBenefitsRequest(SerialNumber)

            ' Issue the request
            Return New EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)(request, FMAdjustBenefits(request))
        Catch ex As Exception
            ' As in the WIC version, this mostly catches request-building failures, since
            ' FMAdjustBenefits wraps its own.
            Return New EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)(request, New EBTResponseMessage("AdjustBenefits", "9999", ex))
        End Try
    End Function

    ''' <summary>
    ''' Public method use to issue EBT benefits for a list of food instruments and log the responses.
    ''' </summary>
    ''' <param name="SerialNumbers">The list of serialnumbers to call EBT with.</param>
    ''' <returns>The list of EBTRequestResponsePair pairs that contain the EBTAdjustBenefitsRequest and EBTResponseMessage.</returns>
    Public Function ProcessEBTAdjustBenefitsRequests(SerialNumbers As List(Of Decimal)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        ' Each serial number is handed to ProcessEBTAdjustBenefitsRequest, which opens its own
        ' contexts, so the calls share nothing but this instance's properties. Set
        ' FoodInstrumentType before calling, since every request in the batch reads it. A failing
        ' serial number comes back as an error pair rather than an exception from
        ' ProcessEBTAdjustBenefitsRequest.
        Return SerialNumbers.ParallelExecute(AddressOf ProcessEBTAdjustBenefitsRequest)
    End Function


    ''' <summary>
    ''' Public method use to issue EBT benefits for a list of food instruments and log the responses.
    ''' </summary>
    ''' <param name="SerialNumbers">The list of serialnumbers to call EBT with.</param>
    ''' <returns>The list of EBTRequestResponsePair pairs that contain the EBTAdjustBenefitsRequest and EBTResponseMessage.</returns>
    Public Function ProcessFMEBTAdjustBenefitsRequests(SerialNumbers As List(Of Decimal)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        ' FM batch. Every request reads IsFMIssuance and FoodInstrumentType from this instance, so
        ' both must be set before the batch starts, as VoidFMEBTFoodInstruments does with
        ' IsFMIssuance.
        Return SerialNumbers.ParallelExecute(AddressOf ProcessFMEBTAdjustBenefitsRequest)
    End Function

    ''' <summary>
    ''' Public method to perform voiding of the EBT food instruments and the responses associated with it.
    ''' </summary>
    ''' <param name="foodInstrumentIds">The list of food instrument ids to void</param>
    ''' <returns></returns>
    Public Function VoidEBTFoodInstruments(selectedClinicId As Integer, foodInstrumentIds As List(Of Integer), voidReasonId As Integer, voidDate As Date, voidinWIC As Boolean) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        ' Ids are turned into serial numbers from the FoodInstrument table; ids with no instrument
        ' drop out. A Nothing list becomes an empty list, which the serial-number overload answers
        ' with an empty result.
        Return VoidEBTFoodInstruments(selectedClinicId, GetFoodInstrumentSerialNumbersFromFoodInstrumentIds(foodInstrumentIds, False), voidReasonId, voidDate, voidinWIC)
    End Function

    ''' <summary>
    ''' Public method to perform voiding of the FM EBT food instruments and the responses associated with it.
    ''' </summary>
    ''' <param name="foodInstrumentIds">The list of food instrument ids to void</param>
    ''' <returns></returns>
    Public Function VoidFMEBTFoodInstruments(selectedClinicId As Integer, foodInstrumentIds As List(Of Integer), voidReasonId As Integer, voidDate As Date, voidinWIC As Boolean) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        ' Same as the WIC id overload, but ids are looked up in FarmersMarketFoodInstrument.
        Return VoidFMEBTFoodInstruments(selectedClinicId, GetFoodInstrumentSerialNumbersFromFoodInstrumentIds(foodInstrumentIds, True), voidReasonId, voidDate, voidinWIC)
    End Function

    ''' <summary>
    ''' Public method to perform voiding of the EBT food instruments and the responses associated with it.
    ''' </summary>
    ''' <param name="SerialNumbers">The list of food instrument serial numbers to void</param>
    ''' <returns></returns>
    Public Function VoidEBTFoodInstruments(selectedClinicId As Integer, SerialNumbers As List(Of Decimal), voidReasonId As Integer, voidDate As Date, voidinWIC As Boolean) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        ' Starts empty so null or empty input returns an empty list, never Nothing.
        Dim processedSerialNumbers As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)) = New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        If Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0 Then
            ' Create the void codes to send (this function should return the values that were void codes aka non zero values)
            Dim createdVoidCodesList As List(Of Decimal?) = CreateEBTVoidTransactions(SerialNumbers)
            Dim voidableSerialNumbers As List(Of Decimal)

            ' If EBT voiding in WIC then mark void in WIC; otherwise, don't...
            If voidinWIC Then
                ' Getting all the SerialNumbers where CreateEBTVoidTransactions returns 0 or more (PartialVoid = 0)
                Dim instrumentsToVoid As List(Of Decimal) = New List(Of Decimal)
                ' createdVoidCodesList has one entry per serial number in the same order, so index
                ' i refers back to SerialNumbers(i). Any entry with a value, including 0, is
                ' voided in WIC. Example: serials [A, B, C] with codes [900, 0, Nothing] gives
                ' instrumentsToVoid = [A, B]. C is left alone because no void was recorded for it.
                For i As Integer = 0 To SerialNumbers.Count - 1
                    If createdVoidCodesList(i).HasValue Then
                        instrumentsToVoid.Add(SerialNumbers(i))
                    End If
                Next

                ' Voiding based on the list instrumentsToVoid from earlier
                VoidFoodInstrumentsBase(voidReasonId, voidDate, Nothing, instrumentsToVoid)

                ' This must run after the instruments are voided. The participation SQL keeps any
                ' participation still linked to an instrument without a FoodInstrumentVoid row.
                ' Calling it first would see these instruments as live and keep their
                ' participation.
                VoidFoodInstrumentParticipationBase(Nothing, instrumentsToVoid)
            End If
            ' Only non-zero codes are new void serial numbers that EBT must debit. A 0 marks an
            ' instrument whose benefits were never sent, and Nothing marks no void. With codes
            ' [900, 0, Nothing] only 900 is sent, whether or not voidinWIC is set. The header
            ' query resolves 900 through EBTVoidTransaction.SerialNumber, giving BenefitReasonID 2
            ' and UniqueBenefitID 900.
            voidableSerialNumbers = createdVoidCodesList.Where(Function(s) s.GetValueOrDefault() <> 0).Select(Function(s) s.Value).ToList()
            ' Iterate over the response and create the unique benefit id used to adjust benefits
            processedSerialNumbers = ProcessEBTAdjustBenefitsRequests(voidableSerialNumbers)

        End If

        Return processedSerialNumbers
    End Function

    ''' <summary>
    ''' Public method to perform voiding of the fm EBT food instruments and the responses associated with it.
    ''' </summary>
    ''' <param name="SerialNumbers">The list of food instrument serial numbers to void</param>
    ''' <returns></returns>
    Public Function VoidFMEBTFoodInstruments(selectedClinicId As Integer, SerialNumbers As List(Of Decimal), voidReasonId As Integer, voidDate As Date, voidinWIC As Boolean) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        ' Same empty-input rule as the WIC overload: null or empty input returns an empty list.
        Dim processedSerialNumbers As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)) = New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        If Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0 Then
            ' Create the void codes to send (this function should return the values that were void codes aka non zero values)
            Dim createdVoidCodesList As List(Of Decimal?) = CreateFMEBTVoidTransactions(SerialNumbers)

            ' If EBT voiding in WIC then mark void in WIC; otherwise, don't...
            If voidinWIC Then
                ' Getting all the SerialNumbers where CreateEBTVoidTransactions returns 0 or more (PartialVoid = 0)
                Dim instrumentsToVoid As List(Of Decimal) = New List(Of Decimal)
                ' Collects, by index, the serial numbers for which CreateFMEBTVoidTransactions
                ' recorded a new void.
                For i As Integer = 0 To SerialNumbers.Count - 1
                    If createdVoidCodesList(i).HasValue Then
                        instrumentsToVoid.Add(SerialNumbers(i))
                    End If
                Next

                ' Voiding based on the serial numbers passed in
                VoidFMFoodInstrumentsBase(voidReasonId, voidDate, Nothing, SerialNumbers)

                ' Runs after VoidFMFoodInstrumentsBase because the FM participation SQL keeps
                ' participation still linked to an instrument without a
                ' FarmersMarketFoodInstrumentVoid row.
                VoidFMFoodInstrumentParticipationBase(Nothing, SerialNumbers)
            End If

            ' Switches this instance to debits so each request built by the batch below gets
            ' BenefitReasonID 2. All given serial numbers are sent, including ones for which no
            ' new void was recorded. FM debits go under the instruments' own serial numbers,
            ' whereas WIC voids send a newly drawn void serial number.
            IsFMIssuance = False
            ' Iterate over the response and create the unique benefit id used to adjust benefits
            processedSerialNumbers = ProcessFMEBTAdjustBenefitsRequests(SerialNumbers)

        End If

        Return processedSerialNumbers
    End Function

    ''' <summary>
    ''' Public method to issue/void a EBT food instrument and log the response.
    ''' </summary>
    ''' <param name="FoodInstrument">The food instrument to void and reissue to EBT</param>
    ''' <returns>A list of the FoodIssuanceReturnObjects containing the requests and responses.</returns>
    Public Function IssueFMEBTFoodInstrument(SelectedClinicId As Integer, AccountNumber As String, FoodInstrument As FarmersMarketFoodInstrument, FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject
        ' Returned as an empty result, without EBTResponses, when no instrument is given or its
        ' serial number is 0.
        Dim result As FoodIssuanceReturnObject = New FoodIssuanceReturnObject()
        ' See if the food instrument was passed.  The function CreateGroupIssuanceRequestAndIssueToEBT creates the food instrument.
        If (Not FoodInstrument Is Nothing) AndAlso (Not FoodInstrument.SerialNumber = 0) Then
            ' Stored on the instance, so it steers logging for this call and stays in force for
            ' later calls on the same instance.
            Me.FoodInstrumentType = FoodInstrumentType
            ' Create a list for the serial numbers of the food instruments to send to the service
            Dim serialNumbers = New List(Of Decimal)()
            serialNumbers.Add(FoodInstrument.SerialNumber)
            ' A one-element batch, so single issuance takes the same request, logging and
            ' participation path as bulk issuance.
            Dim xresponses = ProcessFMEBTAdjustBenefitsRequests(serialNumbers)
            result.EBTResponses = xresponses
            'if the EBT transaction failed and was successfully voided and this is not a compliance buy OR we are just voiding then void the paper file
            If result.IsUnrecoverableFailure() AndAlso (FoodInstrumentType = 0 OrElse FoodInstrumentType = FoodInstrumentTypeEnum.ComplianceBuyFoodInstrument) Then
                VoidFoodInstrumentsBase(Nothing, TormevoDate.Today, Nothing, serialNumbers)
                VoidFoodInstrumentParticipationBase(Nothing, serialNumbers)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Public method to issue/void a EBT food instrument and log the response.
    ''' </summary>
    ''' <param name="FoodInstrument">The food instrument to void and reissue to EBT</param>
    ''' <returns>A list of the FoodIssuanceReturnObjects containing the requests and responses.</returns>
    Public Function IssueEBTFoodInstrument(SelectedClinicId As Integer, AccountNumber As String, FoodInstrument As FoodInstrument, FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject
        ' Starts empty; an absent instrument or serial number 0 returns it without any EBT call.
        Dim result As FoodIssuanceReturnObject = New FoodIssuanceReturnObject()
        ' See if the food instrument was passed.  The function CreateGroupIssuanceRequestAndIssueToEBT creates the food instrument.
        If (Not FoodInstrument Is Nothing) AndAlso (Not FoodInstrument.SerialNumber = 0) Then
            ' Overwrites the instance-wide type. Type 2 would route this result, and any later
            ' ones on this instance, to the educational buy log.
            Me.FoodInstrumentType = FoodInstrumentType
            ' Create a list for the serial numbers of the food instruments to send to the service
            Dim serialNumbers = New List(Of Decimal)()
            serialNumbers.Add(FoodInstrument.SerialNumber)
            ' One-element WIC batch. The header query checks void transactions first, so the
            ' instrument's own serial goes out as a credit (BenefitReasonID 1) unless an
            ' EBTVoidTransaction already carries that serial.
            Dim xresponses = ProcessEBTAdjustBenefitsRequests(serialNumbers)
            result.EBTResponses = xresponses
            'if the EBT transaction failed and was successfully voided and this is not a compliance buy OR we are just voiding then void the paper file
            If result.IsUnrecoverableFailure() AndAlso (FoodInstrumentType = 0 OrElse FoodInstrumentType = FoodInstrumentTypeEnum.ComplianceBuyFoodInstrument) Then
                ' Nothing as the void reason selects DetermineDefaultVoidReasonID, and the void
                ' status then follows from that reason.
                VoidFoodInstrumentsBase(Nothing, TormevoDate.Today, Nothing, serialNumbers)
                VoidFoodInstrumentParticipationBase(Nothing, serialNumbers)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Public function to create a Query used in test so it is a more complete EBT Adjust benefits query.
    ''' </summary>
    ''' <param name="failureLogID">Optional FailureLog ID to fill in the EBTAdjustBenefitsRequest.FailureLogID.</param>
    ''' <param name="SerialNumber">Optional serialnumber of the food instrument to get.</param>
    ''' <param name="IsSuccessfullyCommunicated">True means the last time this was send it was successful.</param>
    ''' <returns>Query string.</returns>
    Public Function GetBaseFMEBTFosterAdjustBenefitsQuery(failureLogID As Integer?, SerialNumber As Decimal?, IsSuccessfullyCommunicated As Boolean) As String
        ' Builds an FM header query that only answers the serial-number case. With a serial number
        ' and IsSuccessfullyCommunicated false it returns the instrument's dates, clinic and
        ' household; otherwise it returns zero rows. Household comes from FarmersMarketEBANumber
        ' by individual for a foster child, else by family with no individual. BenefitReasonID is
        ' 2 when any FarmersMarketFoodInstrumentVoid exists for the serial, and 1 otherwise. For
        ' example, one void row gives @ExistingCount 1 and reason 2.
        Dim sql As String =
        New XCData("
            Declare @LogID INT = {0}
			Declare @SerialNumber DECIMAL = {1}
            Declare @IsSuccessfullyCommunicated BIT = {2}
            Declare @CreditBenefitReasonID INT = {3}
            Declare @DebitBenefitReasonID INT = {4}

            -- Get the header information
            Declare @FoodInstrumentID INT, @EBTVoidID INT, @EducationalBuyDetailID INT, @DebitSerialNumber DECIMAL, @BenefitReasonID INT

			Declare @ExistingCount Int = (SELECT COUNT(*) FROM dbo.FarmersMarketFoodInstrumentVoid void
											INNER JOIN dbo.FarmersMarketFoodInstrument inst ON void.FarmersMarketFoodInstrumentID = inst.ID
											WHERE inst.SerialNumber = @SerialNumber)

			

			if @SerialNumber Is Not Null and @IsSuccessfullyCommunicated = 0
			BEGIN			
	          	Select 
            UniqueBenefitID = COALESCE(@SerialNumber, FI.SerialNumber), 
            EBTCardNumber = CAST(NULL AS VARCHAR(MAX)),
            HouseholdID =
	            Case
		            WHEN I.IsFosterChild = 1 THEN (Select FMNPAccountNumber From FarmersMarketEBANumber Where IndividualID  = FI.IndividualID)
		            Else (Select FMNPAccountNumber From FarmersMarketEBANumber Where FamilyID  = FI.FamilyID and IndividualID is NULL)
	            End, 
            ClinicID =F.ClinicID,
            BenefitStartDate = FI.FirstUseDate, 
            BenefitEndDate = FI.LastUseDate,
            BenefitReasonID = 
			Case 
				When @ExistingCount > 0 THEN 2
				Else 1
			End
    FROM	FarmersMarketFoodInstrument FI
          
            LEFT JOIN Individual I On I.ID = FI.IndividualID
            LEFT JOIN Family F On F.ID = FI.FamilyID
    WHERE	FI.SerialNumber = @SerialNumber

            End
			-- Transaction Associated with an educational buy
			
            -- no data to return 
            Else
            BEGIN
	            Select  UniqueBenefitID = '' 
				WHERE	1 = 0
            End
			").Value
        ' Missing values become the literal text NULL so the DECLARE lines stay valid SQL. For
        ' example, a Nothing log id yields DECLARE @LogID INT = NULL.
        Dim formattedFailureLogID As String = "NULL"
        If failureLogID.HasValue Then
            formattedFailureLogID = failureLogID.Value.ToString()
        End If
        Dim formattedSerialNumber As String = "NULL"
        If SerialNumber.HasValue Then
            ' The "0" format writes the Decimal with no decimal or group separators, so the SQL
            ' literal is a plain whole number. For example, a serial stored as 123456.00 becomes
            ' 123456.
            formattedSerialNumber = SerialNumber.Value.ToString("0")
        End If
        ' Placeholders {3} and {4} receive 1 and 2, the credit and debit reason ids named by the
        ' query's DECLAREs. The SQL text must contain no literal braces beyond these placeholders,
        ' since String.Format would read them as format items.
        sql = String.Format(sql, formattedFailureLogID, formattedSerialNumber, If(IsSuccessfullyCommunicated, "1", "0"), 1, 2)
        Return sql
    End Function

    ''' <summary>
    ''' Public function to create a Query used in test so it is a more complete EBT Adjust benefits query.
    ''' </summary>
    ''' <param name="failureLogID">Optional FailureLog ID to fill in the EBTAdjustBenefitsRequest.FailureLogID.</param>
    ''' <param name="SerialNumber">Optional serialnumber of the food instrument to get.</param>
    ''' <param name="IsSuccessfullyCommunicated">True means the last time this was send it was successful.</param>
    ''' <returns>Query string.</returns>
    Public Function GetBaseFMEBTAdjustBenefitsQuery(failureLogID As Integer?, SerialNumber As Decimal?, IsSuccessfullyCommunicated As Boolean) As String
        ' Header query for farmers market requests, with three branches. A log id reads the
        ' instrument from FarmersMarketEBTAdjustBenefitsFailureLog. A serial number alone, with
        ' IsSuccessfullyCommunicated false, returns dates, household and clinic. Otherwise it
        ' returns zero rows, and it never selects BenefitReasonID. Rows are ordered direct
        ' participation (rank 1) before delayed-signature links (ranks 2 and 3), foster rows first
        ' within a rank. MockParticipantID is always NULL here, so the MockParticipant join never
        ' matches and ClinicID falls back from Family to the participation's clinic.
        Dim sql As String =
        New XCData("
            Declare @LogID INT = {0}
			Declare @SerialNumber DECIMAL = {1}
            Declare @IsSuccessfullyCommunicated BIT = {2}
            Declare @CreditBenefitReasonID INT = {3}
            Declare @DebitBenefitReasonID INT = {4}
			 -- Get the header information
            DECLARE @FoodInstrumentID INT, @EBTVoidID INT, @EducationalBuyDetailID INT, @DebitSerialNumber DECIMAL, @BenefitReasonID INT
			Declare @ExistingCount Int = (SELECT COUNT(*) FROM dbo.FarmersMarketFoodInstrumentVoid void
											INNER JOIN dbo.FarmersMarketFoodInstrument inst ON void.FarmersMarketFoodInstrumentID = inst.ID
											WHERE inst.SerialNumber = @SerialNumber)

			
			IF @LogID IS NOT NULL
			BEGIN
				SELECT	COALESCE(EVT.FarmersMarketFoodInstrumentID, L.FarmersMarketFoodInstrumentID)
				FROM	FarmersMarketEBTAdjustBenefitsFailureLog L
						Inner JOIN FarmersMarketFoodInstrument fmfi on fmfi.ID = L.FarmersMarketFoodInstrumentID
						LEFT JOIN FarmersMarketFoodInstrumentVoid EVT ON EVT.ID = L.FarmersMarketFoodInstrumentID
						
				WHERE	L.ID = @LogID
				AND		L.IsSuccessfullyCommunicated = @IsSuccessfullyCommunicated
			END
			ELSE if @SerialNumber Is Not Null and @IsSuccessfullyCommunicated = 0
			BEGIN			
	            Select 
			            UniqueBenefitID = COALESCE(@SerialNumber, FI.SerialNumber), 
			            EBTCardNumber = CAST(NULL AS VARCHAR(MAX)),
			            HouseholdID =
				            Case
					            WHEN P.IsFoster = 1 THEN (Select FMNPAccountNumber From FarmersMarketEBANumber Where IndividualID  = FI.IndividualID)
					            Else (Select FMNPAccountNumber From FarmersMarketEBANumber Where FamilyID  = FI.FamilyID and IndividualID IS NULL)
				            End, 
			            ClinicID = COALESCE(MP.ClinicID, F.ClinicID, P.ClinicID),
			            BenefitStartDate = FI.FirstUseDate,
						BenefitEndDate = FI.LastUseDate
			           
	            FROM	FarmersMarketFoodInstrument FI
			            OUTER APPLY(
				            SELECT	[Rank] = 1, P.IsFoster, P.IndividualID, MockParticipantID = CAST(NULL As INT), P.ClinicID
				            FROM	FarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI
						            JOIN FarmersMarketParticipation P On P.ID = PtoFI.FarmersMarketParticipationID 
				            WHERE	PtoFI.FarmersMarketFoodInstrumentID = FI.ID
				            UNION ALL
		Select  [Rank] = 2, P.IsFoster, P.IndividualID, MockParticipantID = CAST(NULL As INT), P.ClinicID
				            FROM	DelayedSignatureFarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI
						            JOIN DelayedSignatureFarmersMarketParticipation P On P.ID = PtoFI.DelayedSignatureFarmersMarketParticipationID 
				            WHERE	PtoFI.FarmersMarketParticipationID = FI.ID
				            UNION ALL
		Select  [Rank] = 3, P.IsFoster, P.IndividualID, MockParticipantID = CAST(NULL As INT), P.ClinicID
				            FROM	DelayedSignatureFarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI
						            JOIN FarmersMarketParticipation P On P.ID = PtoFI.DelayedSignatureFarmersMarketParticipationID 
				            WHERE	PtoFI.FarmersMarketFoodInstrumentID = FI.ID
			            ) P
			            LEFT JOIN Individual I On I.ID = P.IndividualID
			            LEFT JOIN Family F On F.ID = FI.FamilyID
			            LEFT JOIN MockParticipant MP On MP.ID = P.MockParticipantID
	            WHERE	FI.SerialNumber = @SerialNumber
	            ORDER BY P.[Rank] ASC, P.IsFoster DESC, P.IndividualID ASC, P.MockParticipantID ASC
            End
			-- Transaction Associated with an educational buy
			
            -- no data to return 
            Else
            BEGIN
	            Select  UniqueBenefitID = '' 
				WHERE	1 = 0
            End
			").Value
        Dim formattedFailureLogID As String = "NULL"
        If failureLogID.HasValue Then
            formattedFailureLogID = failureLogID.Value.ToString()
        End If
        Dim formattedSerialNumber As String = "NULL"
        If SerialNumber.HasValue Then
            formattedSerialNumber = SerialNumber.Value.ToString("0")
        End If
        ' Filled exactly like the WIC header query, including the credit and debit ids 1 and 2.
        sql = String.Format(sql, formattedFailureLogID, formattedSerialNumber, If(IsSuccessfullyCommunicated, "1", "0"), 1, 2)
        Return sql
    End Function

    ''' <summary>
    ''' Public function to create a Query used in test so it is a more complete EBT Adjust benefits Detail query.
    ''' </summary>
    ''' <param name="failureLogID">Optional FailureLog ID to fill in the EBTAdjustBenefitsRequest.FailureLogID.</param>
    ''' <param name="SerialNumber">Optional serialnumber of the food instrument to get.</param>
    ''' <param name="IsSuccessfullyCommunicated">True means the last time this was send it was successful.</param>
    ''' <returns>Query string.</returns>
    Public Function GetBaseFMEBTAdjustBenefitsDetailQuery(failureLogID As Integer?, SerialNumber As Decimal?, IsSuccessfullyCommunicated As Boolean) As String
        ' Benefit lines for a farmers market instrument: one row with category '97', subcategory
        ' '000' and the instrument's ObligationAmount as a float. For example, an ObligationAmount
        ' of 20.00 gives BenefitQuantity 20. The branch tests only @SerialNumber, so an unknown or
        ' missing serial gives zero rows whatever log id is passed.
        Dim sql As String =
        New XCData("
            DECLARE @LogID INT = {0}
			DECLARE @SerialNumber DECIMAL = {1}
            DECLARE @IsSuccessfullyCommunicated BIT = {2}

            -- Get the ids for the benefits
            DECLARE @FoodInstrumentID INT, @EBTVoidID INT, @EducationalBuyDetailID INT

			 IF @SerialNumber IS NOT NULL
            BEGIN
	            SELECT	CategoryCode = '97', 
			            SubcategoryCode = '000', 
			            BenefitQuantity = CAST(FI.ObligationAmount as float)
	            FROM	FarmersMarketFoodInstrument FI
			           
	            WHERE	FI.SerialNumber = @SerialNumber
            END
			
            ELSE
            BEGIN
	            SELECT	CategoryCode = ''
	            WHERE	1 = 0
            END
			").Value
        Dim formattedFailureLogID As String = "NULL"
        If failureLogID.HasValue Then
            formattedFailureLogID = failureLogID.Value.ToString()
        End If
        Dim formattedSerialNumber As String = "NULL"
        If SerialNumber.HasValue Then
            formattedSerialNumber = SerialNumber.Value.ToString("0")
        End If
        ' This text has only three placeholders, so no reason ids are passed.
        sql = String.Format(sql, formattedFailureLogID, formattedSerialNumber, If(IsSuccessfullyCommunicated, "1", "0"))
        Return sql
    End Function

    ''' <summary>
    ''' Public function to create a Query used in test so it is a more complete EBT Adjust benefits query.
    ''' </summary>
    ''' <param name="failureLogID">Optional FailureLog ID to fill in the EBTAdjustBenefitsRequest.FailureLogID.</param>
    ''' <param name="SerialNumber">Optional serialnumber of the food instrument to get.</param>
    ''' <param name="IsSuccessfullyCommunicated">True means the last time this was send it was successful.</param>
    ''' <returns>Query string.</returns>
    Public Function GetBaseEBTAdjustBenefitsQuery(failureLogID As Integer?, SerialNumber As Decimal?, IsSuccessfullyCommunicated As Boolean) As String
        ' Header query for WIC requests, in two stages. First it resolves ids. A log id reads them
        ' from EBTAdjustBenefitsFailureLog, choosing debit when the log names a void transaction.
        ' Otherwise a serial number is tried as an EBTVoidTransaction serial (debit), then a
        ' FoodInstrument serial (credit), then an EducationalBuyDetail serial (credit). Second, it
        ' selects one header from EBTVoid, FoodInstrument or educational buy, checked in that
        ' order, or zero rows. Example: an issued instrument's own serial with no void transaction
        ' yields reason 1 and that serial as UniqueBenefitID.
        Dim sql As String =
        New XCData("
            DECLARE @LogID INT = {0}
			DECLARE @SerialNumber DECIMAL = {1}
            DECLARE @IsSuccessfullyCommunicated BIT = {2}
            DECLARE @CreditBenefitReasonID INT = {3}
            DECLARE @DebitBenefitReasonID INT = {4}

            -- Get the header information
            DECLARE @FoodInstrumentID INT, @EBTVoidID INT, @EducationalBuyDetailID INT, @DebitSerialNumber DECIMAL, @BenefitReasonID INT

			IF @LogID IS NOT NULL
			BEGIN
				SELECT	@FoodInstrumentID = COALESCE(EVT.FoodInstrumentID, L.FoodInstrumentID),
						@EBTVoidID = EVT.EBTVoidID,
						@DebitSerialNumber = EVT.SerialNumber,
						@BenefitReasonID = CASE WHEN L.EBTVoidTransactionID IS NOT NULL THEN @DebitBenefitReasonID ELSE  @CreditBenefitReasonID END
				FROM	EBTAdjustBenefitsFailureLog L
						LEFT JOIN EBTVoidTransaction EVT ON EVT.ID = L.EBTVoidTransactionID
				WHERE	L.ID = @LogID
				AND		L.IsSuccessfullyCommunicated = @IsSuccessfullyCommunicated
			END
			ELSE IF @SerialNumber IS NOT NULL AND @IsSuccessfullyCommunicated = 0
			BEGIN
				SELECT	@FoodInstrumentID = EVT.FoodInstrumentID,
						@EBTVoidID = EVT.EBTVoidID,
						@DebitSerialNumber = EVT.SerialNumber,
						@BenefitReasonID = @DebitBenefitReasonID 
				FROM	EBTVoidTransaction EVT
						LEFT JOIN EBTVoid EV ON EV.ID = EVT.EBTVoidID
				WHERE	EVT.SerialNumber = @SerialNumber

				IF @@ROWCOUNT <= 0
				BEGIN
					SELECT	@FoodInstrumentID = FI.ID,
							@BenefitReasonID = @CreditBenefitReasonID 
					FROM	FoodInstrument FI
					WHERE	FI.SerialNumber = @SerialNumber
				END

				IF @EBTVoidID IS NULL AND @FoodInstrumentID IS NULL
				BEGIN
					SELECT	@EducationalBuyDetailID = EBD.ID,
							@BenefitReasonID = @CreditBenefitReasonID 
					FROM	EducationalBuyDetail EBD
					WHERE	EBD.FISerialNumber = @SerialNumber
				END
			END

            -- Partial void does not have an associated food instrument
            IF @EBTVoidID IS NOT NULL
            BEGIN
	            SELECT	UniqueBenefitID = @DebitSerialNumber, 
			            EBTCardNumber = CAST(NULL AS VARCHAR(MAX)),
			            HouseholdID = COALESCE(I.ParticipantId, F.WicId), 
			            ClinicID = COALESCE(F.ClinicID, P.ClinicID),
			            BenefitStartDate = P.FirstUseDate, 
			            BenefitEndDate = P.LastUseDate,
			            BenefitReasonID = @BenefitReasonID
	            FROM	EBTVoid P
			            LEFT JOIN Individual I ON I.ID = P.FosterIndividualID
			            LEFT JOIN Family F ON F.ID = P.FamilyID
	            WHERE	P.ID = @EBTVoidID
            END

            -- Transaction with an associated food instrument
            ELSE IF @FoodInstrumentID IS NOT NULL
            BEGIN
	            SELECT	TOP 1
			            UniqueBenefitID = COALESCE(@DebitSerialNumber, FI.SerialNumber), 
			            EBTCardNumber = CAST(NULL AS VARCHAR(MAX)),
			            HouseholdID =
				            CASE
					            WHEN P.MockParticipantID IS NOT NULL THEN MP.FamilyIdentifier 
					            WHEN P.IsFoster = 1 THEN I.ParticipantId
					            ELSE F.WicID
				            END, 
			            ClinicID = COALESCE(MP.ClinicID, F.ClinicID, P.ClinicID),
			            BenefitStartDate = FI.FirstUseDate, 
			            BenefitEndDate = FI.LastUseDate,
			            BenefitReasonID = @BenefitReasonID
	            FROM	FoodInstrument FI
			            OUTER APPLY (
				            SELECT	[Rank] = 1, P.IsFoster, P.IndividualID, MockParticipantID = CAST(NULL AS INT), P.ClinicID
				            FROM	ParticipationToFoodInstrument PtoFI
						            JOIN Participation P ON P.ID = PtoFI.ParticipationID 
				            WHERE	PtoFI.FoodInstrumentID = FI.ID
				            UNION ALL
				            SELECT	[Rank] = 2, P.IsFoster, P.IndividualID, MockParticipantID = CAST(NULL AS INT), P.ClinicID
				            FROM	DelayedSignatureParticipationToFoodInstrument PtoFI
						            JOIN DelayedSignatureParticipation P ON P.ID = PtoFI.DelayedSignatureParticipationID 
				            WHERE	PtoFI.FoodInstrumentID = FI.ID
				            UNION ALL
				            SELECT	[Rank] = 3, P.IsFoster, P.IndividualID, MockParticipantID = CAST(NULL AS INT), P.ClinicID
				            FROM	DelayedSignatureParticipationToFoodInstrument PtoFI
						            JOIN Participation P ON P.ID = PtoFI.ParticipationID 
				            WHERE	PtoFI.FoodInstrumentID = FI.ID
				            UNION ALL
				            SELECT	[Rank] = 4, IsFoster = CAST(0 AS BIT), IndividualID = CAST(NULL AS INT), MockParticipantID = MP.ID, MP.ClinicID
				            FROM	MockParticipant MP
				            WHERE	MP.ID = FI.MockParticipantID
			            ) P
			            LEFT JOIN Individual I ON I.ID = P.IndividualID
			            LEFT JOIN Family F ON F.ID = FI.FamilyID
			            LEFT JOIN MockParticipant MP ON MP.ID = P.MockParticipantID
	            WHERE	FI.ID = @FoodInstrumentID
	            ORDER BY P.[Rank] ASC, P.IsFoster DESC, P.IndividualID ASC, P.MockParticipantID ASC
            END
			-- Transaction Associated with an educational buy
			ELSE IF @EducationalBuyDetailID IS NOT NULL
			BEGIN
				 SELECT	UniqueBenefitID = COALESCE(@DebitSerialNumber, EBD.FISerialNumber), 
			            EBTCardNumber = CAST(NULL AS VARCHAR(MAX)),
			            HouseholdID = MP.FamilyIdentifier,
			            ClinicID = MP.ClinicID,
			            BenefitStartDate = EBD.FirstUseDate, 
			            BenefitEndDate = EBD.LastUseDate,
			            BenefitReasonID = @BenefitReasonID
				FROM	EducationalBuyDetail EBD
						JOIN EducationalBuy EB ON EB.ID = EBD.EducationalBuyID
						JOIN MockParticipant MP ON MP.ID = EB.MockParticipantID
				WHERE	EBD.ID = @EducationalBuyDetailID
			END
            -- no data to return 
            ELSE
            BEGIN
	            SELECT	UniqueBenefitID = '' 
	            WHERE	1 = 0
            END
			").Value
        ' The serial-number stage relies on @@ROWCOUNT from the EBTVoidTransaction lookup. The
        ' FoodInstrument fallback runs only when no void transaction carries the serial. The
        ' educational buy lookup runs only when neither lookup found an id. A log id, when given,
        ' takes priority and skips the serial-number stage entirely.
        Dim formattedFailureLogID As String = "NULL"
        If failureLogID.HasValue Then
            formattedFailureLogID = failureLogID.Value.ToString()
        End If
        Dim formattedSerialNumber As String = "NULL"
        If SerialNumber.HasValue Then
            formattedSerialNumber = SerialNumber.Value.ToString("0")
        End If
        ' A void serial from CreateEBTVoidTransactions resolves to its original instrument with
        ' @DebitSerialNumber set. Its row records no EBTVoidID, so the FoodInstrument branch
        ' answers with UniqueBenefitID = the void serial and reason 2. TOP 1 with the rank
        ' ordering prefers direct participation, then delayed-signature links, then the mock
        ' participant. HouseholdID is the mock family identifier, else the foster individual's
        ' ParticipantId, else the family WicID.
        sql = String.Format(sql, formattedFailureLogID, formattedSerialNumber, If(IsSuccessfullyCommunicated, "1", "0"), 1, 2)
        Return sql
    End Function

    ''' <summary>
    ''' Public function to create a Query used in test so it is a more complete EBT Adjust benefits Detail query.
    ''' </summary>
    ''' <param name="failureLogID">Optional FailureLog ID to fill in the EBTAdjustBenefitsRequest.FailureLogID.</param>
    ''' <param name="SerialNumber">Optional serialnumber of the food instrument to get.</param>
    ''' <param name="IsSuccessfullyCommunicated">True means the last time this was send it was successful.</param>
    ''' <returns>Query string.</returns>
    Public Function GetBaseEBTAdjustBenefitsDetailQuery(failureLogID As Integer?, SerialNumber As Decimal?, IsSuccessfullyCommunicated As Boolean) As String
        ' Benefit lines for a WIC request; ids are resolved in the same order as the header query,
        ' so header and lines describe the same source. Lines are grouped by category and
        ' subcategory, each summing dbo.GetPurchaseQuantity over the detail quantities. The
        ' ReconstitutedFluidOunces comes from the latest FoodSubCategoryAuthorization that started
        ' by the first use date and was created before the source record. Example: two lines of
        ' one subcategory with quantities 2 and 3 give one line holding GetPurchaseQuantity of 2
        ' plus that of 3.
        Dim sql As String =
        New XCData("
            DECLARE @LogID INT = {0}
			DECLARE @SerialNumber DECIMAL = {1}
            DECLARE @IsSuccessfullyCommunicated BIT = {2}

            -- Get the ids for the benefits
            DECLARE @FoodInstrumentID INT, @EBTVoidID INT, @EducationalBuyDetailID INT

			If @LogID IS NOT NULL
			BEGIN
				SELECT	@FoodInstrumentID = COALESCE(EVT.FoodInstrumentID, L.FoodInstrumentID),
						@EBTVoidID = EVT.EBTVoidID
				FROM	EBTAdjustBenefitsFailureLog L
						LEFT JOIN EBTVoidTransaction EVT ON EVT.ID = L.EBTVoidTransactionID
				WHERE	L.ID = @LogID
				AND		L.IsSuccessfullyCommunicated = @IsSuccessfullyCommunicated
			END
			ELSE IF @SerialNumber IS NOT NULL AND @IsSuccessfullyCommunicated = 0
			BEGIN
				SELECT	@FoodInstrumentID = EVT.FoodInstrumentID,
						@EBTVoidID = EVT.EBTVoidID
				FROM	EBTVoidTransaction EVT
				WHERE	EVT.SerialNumber = @SerialNumber

				IF @@ROWCOUNT <= 0
				BEGIN
					SELECT	@FoodInstrumentID = FI.ID
					FROM	FoodInstrument FI
					WHERE	FI.SerialNumber = @SerialNumber
				END

				IF @EBTVoidID IS NULL AND @FoodInstrumentID IS NULL
				BEGIN
					SELECT	@EducationalBuyDetailID = EBD.ID 
					FROM	EducationalBuyDetail EBD
					WHERE	EBD.FISerialNumber = @SerialNumber
				END
			END

            -- Get the details for the EBTVoid record
            IF @EBTVoidID IS NOT NULL
            BEGIN
	            SELECT	CategoryCode = FC.CategoryCode, 
			            SubcategoryCode = FSC.SubcategoryCode,
			            BenefitQuantity = SUM(dbo.GetPurchaseQuantity(FC.CategoryCode, EVD.Quantity, FSCA.ReconstitutedFluidOunces))
	            FROM	EBTVoid EV
			            JOIN EBTVoidDetail EVD ON EVD.EBTVoidID = EV.ID
			            JOIN FoodSubCategory FSC ON FSC.ID = EVD.FoodSubCategoryID
			            JOIN FoodCategory FC ON FC.ID = FSC.FoodCategoryID
			            OUTER APPLY
			            (
				            SELECT	TOP 1 
						            FSCA.*
				            FROM	FoodSubCategoryAuthorization FSCA
				            WHERE	FSCA.FoodSubCategoryID = EVD.FoodSubCategoryID
				            AND		FSCA.StartDate <= EV.FirstUseDate
				            AND		FSCA.CreatedDate < EV.CreatedDate
				            ORDER BY FSCA.StartDate DESC
			            ) FSCA
	            WHERE	EV.ID = @EBTVoidID
	            GROUP BY FC.CategoryCode, FSC.SubcategoryCode
            END
            -- Get the details for the FoodInstrument record
            ELSE IF @FoodInstrumentID IS NOT NULL
            BEGIN
	            SELECT	CategoryCode = FC.CategoryCode, 
			            SubcategoryCode = FSC.SubcategoryCode, 
			            BenefitQuantity = SUM(dbo.GetPurchaseQuantity(FC.CategoryCode, FID.Quantity, FSCA.ReconstitutedFluidOunces))
	            FROM	FoodInstrument FI
			            JOIN FoodInstrumentDetail FID ON FID.FoodInstrumentID = FI.ID
			            JOIN FoodSubCategory FSC ON FSC.ID = FID.FoodSubCategoryID
			            JOIN FoodCategory FC ON FC.ID = FSC.FoodCategoryID
			            OUTER APPLY
			            (
				            SELECT	TOP 1 
						            FSCA.*
				            FROM	FoodSubCategoryAuthorization FSCA
				            WHERE	FSCA.FoodSubCategoryID = FID.FoodSubCategoryID
				            AND		FSCA.StartDate <= FI.FirstUseDate
				            AND		FSCA.CreatedDate < COALESCE(FI.IssuedDate, FI.FirstUseDate)
				            ORDER BY FSCA.StartDate DESC
			            ) FSCA
	            WHERE	FI.ID = @FoodInstrumentID
	            GROUP BY FC.CategoryCode, FSC.SubcategoryCode
            END
			-- Get the details of the educational buy detail record
			ELSE IF @EducationalBuyDetailID IS NOT NULL
			BEGIN
				SELECT	CategoryCode = FC.CategoryCode, 
			            SubcategoryCode = FSC.SubcategoryCode,
			            BenefitQuantity = SUM(dbo.GetPurchaseQuantity(FC.CategoryCode, EBDFID.Quantity, FSCA.ReconstitutedFluidOunces))
				FROM	EducationalBuyDetail EBD
						JOIN EducationalBuy EB ON EB.ID = EBD.EducationalBuyID
						JOIN EducationalBuyFoodInstrumentDetail EBDFID ON EBDFID.EducationalBuyID = EB.ID
						JOIN FoodSubCategory FSC ON FSC.ID = EBDFID.FoodSubCategoryID
			            JOIN FoodCategory FC ON FC.ID = FSC.FoodCategoryID
						OUTER APPLY
			            (
				            SELECT	TOP 1 
						            FSCA.*
				            FROM	FoodSubCategoryAuthorization FSCA
				            WHERE	FSCA.FoodSubCategoryID = EBDFID.FoodSubCategoryID
				            AND		FSCA.StartDate <= EBD.FirstUseDate
				            AND		FSCA.CreatedDate < EBD.CreatedDate
				            ORDER BY FSCA.StartDate DESC
			            ) FSCA
				WHERE	EBD.ID = @EducationalBuyDetailID
				GROUP BY FC.CategoryCode, FSC.SubcategoryCode
			END
            -- no data to return 
            ELSE
            BEGIN
	            SELECT	CategoryCode = ''
	            WHERE	1 = 0
            END
			").Value

        ' An EBTVoid source uses EBTVoidDetail and compares authorization creation to the void's
        ' CreatedDate. A food instrument uses FoodInstrumentDetail and compares to IssuedDate, or
        ' FirstUseDate when not issued. An educational buy uses its
        ' EducationalBuyFoodInstrumentDetail rows. Because a void serial resolves to the original
        ' instrument, a WIC void debits that instrument's full contents.
        Dim formattedFailureLogID As String = "NULL"
        If failureLogID.HasValue Then
            formattedFailureLogID = failureLogID.Value.ToString()
        End If
        Dim formattedSerialNumber As String = "NULL"
        If SerialNumber.HasValue Then
            formattedSerialNumber = SerialNumber.Value.ToString("0")
        End If
        ' Only three placeholders are present in this text.
        sql = String.Format(sql, formattedFailureLogID, formattedSerialNumber, If(IsSuccessfullyCommunicated, "1", "0"))
        Return sql
    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Records one WIC adjustment in two phases. Phase one runs only for a request without a
    ''' FailureLogID: it reuses the newest failure log for the instrument (reason 1) or void
    ''' transaction (reason 2), or inserts one, and stores the id on the request. Phase two runs
    ''' whenever a positive FailureLogID is present, so a request built from an existing log skips
    ''' straight to it. A retry therefore updates the same log row rather than adding another.
    ''' </summary>
    Private Sub LogEBTAdjustBenefits(request As EBTAdjustBenefitsRequest, response As EBTResponseMessage)

        ' Phase one needs a UniqueBenefitID to match against FoodInstrument.SerialNumber or
        ' EBTVoidTransaction.SerialNumber. Inside the SQL, a BenefitReasonID other than 1 or 2
        ' runs neither block, and the final SELECT returns NULL.
        If request IsNot Nothing AndAlso Not request.FailureLogID.HasValue AndAlso request.UniqueBenefitID.HasValue AndAlso response IsNot Nothing Then

            'Mark the food instrument (look for any existing failure log ids when creating failure record)
            Dim sql = New XCData("
                DECLARE @UniqueBenefitID DECIMAL = {0}
                DECLARE @BenefitReasonID INT = {1}
                DECLARE @UserID INT = {2}
                DECLARE @ctEBTErrorCodeID INT = {3}
                DECLARE @IsSuccessfullyCommunicated BIT = {4}
                

                DECLARE @Now DATETIME = GETDATE()
                DECLARE @FailureLogIDs TABLE (ID INT)

                /* Food Instrument */
                IF @UniqueBenefitID IS NOT NULL AND COALESCE(@BenefitReasonID, 0) = 1
                BEGIN
	                INSERT	@FailureLogIDs (ID)
	                SELECT	MAX(L.ID)
	                FROM	FoodInstrument FI
			                JOIN EBTAdjustBenefitsFailureLog L ON L.FoodInstrumentID = FI.ID
	                WHERE	FI.SerialNumber = @UniqueBenefitID
	                HAVING MAX(L.ID) IS NOT NULL

	                IF @@ROWCOUNT <= 0
	                BEGIN
		                INSERT	EBTAdjustBenefitsFailureLog (
					                FoodInstrumentID, ctEBTErrorCodeID, IsSuccessfullyCommunicated, ErrorDateTime, SuccessfulDateTime, 
					                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
				                )
		                OUTPUT	inserted.ID INTO @FailureLogIDs (ID)
		                SELECT	FI.ID, @ctEBTErrorCodeID, @IsSuccessfullyCommunicated, 
				                ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now END, 
				                SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
				                @Now, @UserID, @Now, @UserID
		                FROM	FoodInstrument FI
				                LEFT JOIN EBTAdjustBenefitsFailureLog L ON L.FoodInstrumentID = FI.ID
		                WHERE	FI.SerialNumber = @UniqueBenefitID
		                AND		L.ID IS NULL
	                END
                END
                /* EBT Void Transaction */
                IF @UniqueBenefitID IS NOT NULL AND COALESCE(@BenefitReasonID, 0) = 2
                BEGIN
	                INSERT	@FailureLogIDs (ID)
	                SELECT	MAX(L.ID)
	                FROM	EBTVoidTransaction EVT
			                JOIN EBTAdjustBenefitsFailureLog L ON L.EBTVoidTransactionID = EVT.ID
	                WHERE	EVT.SerialNumber = @UniqueBenefitID
	                HAVING MAX(L.ID) IS NOT NULL

	                IF @@ROWCOUNT <= 0
	                BEGIN
		                INSERT	EBTAdjustBenefitsFailureLog (
					                EBTVoidTransactionID, ctEBTErrorCodeID, IsSuccessfullyCommunicated, ErrorDateTime, SuccessfulDateTime, 
					                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
				                )
		                OUTPUT	inserted.ID INTO @FailureLogIDs (ID) 
		                SELECT	EVT.ID, @ctEBTErrorCodeID, @IsSuccessfullyCommunicated, 
				                ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now END, 
				                SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
				                @Now, @UserID, @Now, @UserID
		                FROM	EBTVoidTransaction EVT
				                LEFT JOIN EBTAdjustBenefitsFailureLog L ON L.EBTVoidTransactionID = EVT.ID
		                WHERE	EVT.SerialNumber = @UniqueBenefitID
		                AND		L.ID IS NULL
	                END
                END

                SELECT	LogID = MAX(ID)
                FROM	@FailureLogIDs
                ").Value

            ' Phase one uses its own context, closed before phase two opens another, so the
            ' inserted log row is committed by the time phase two reads it.
            Using db = New FoodContext(Me.DataService)

                ' An unset reason becomes 0, which matches neither block. The error code is mapped
                ' through GetErrorCodeID, and success becomes the bit 1 or 0. The user id comes
                ' from AppUser rather than DataService.
                sql = String.Format(sql,
                                    request.UniqueBenefitID.Value.ToString("0"),
                                    request.BenefitReasonID.GetValueOrDefault(),
                                    AppUser.LoggedInUserID,
                                    EBTResponseMessage.GetErrorCodeID(response.ErrorCode),
                                    If(response.IsSuccess(), "1", "0"))

                ' Written back onto the request object that the caller's request/response pair
                ' also holds, so the log id is visible after the batch returns. Phase two below
                ' reads it from there.
                request.FailureLogID = db.ExecuteScalar(Of Integer)(sql)
                db.SaveChanges()

            End Using

        End If

        ' Now update the failure log
        If request IsNot Nothing AndAlso Not request.FailureLogID.GetValueOrDefault() <= 0 AndAlso response IsNot Nothing Then
            ' Phase two first updates the EBTVoidTransaction reached through the log. If that
            ' touched a row, the log is a void: the log is updated, EBTReplacementDetail gets
            ' TryVoid, and success gives the original instrument @VoidedStatusID. Otherwise it is
            ' an issuance: every log row for the instrument is updated, EBTReplacementDetail gets
            ' TryIssue, and success sets @IssuedStatusID. Failure stamps ErrorDateTime and clears
            ' SuccessfulDateTime; success keeps the earlier ErrorDateTime.
            Dim sql = New XCData("
                DECLARE @LogID INT = {0}
                DECLARE @UserID INT = {1}
                DECLARE @ctEBTErrorCodeID INT = {2}
                DECLARE @IsSuccessfullyCommunicated BIT = {3}
                DECLARE @IssuedStatusID INT = {4}
                DECLARE @VoidedStatusID INT = {5}

                DECLARE @Now DATETIME = GETDATE()
                DECLARE @EBTVoidTransactions TABLE (ID INT, FoodInstrumentId INT PRIMARY KEY (ID))

                UPDATE	EBTVoidTransaction
                SET		ctEBTErrorCodeID = @ctEBTErrorCodeID,
		                IsSuccessfullyCommunicated = COALESCE(@IsSuccessfullyCommunicated, 0),
		                ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now ELSE EVT.ErrorDateTime END,
		                SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
		                LastModifiedDate = @Now,
		                LastModifiedByAppUserID = @UserID
                OUTPUT	inserted.ID, inserted.FoodInstrumentId INTO @EBTVoidTransactions (ID, FoodInstrumentId)
                FROM	EBTVoidTransaction EVT
		                JOIN EBTAdjustBenefitsFailureLog L ON L.EBTVoidTransactionID = EVT.ID
                WHERE	L.ID = @LogID

                -- Void
                IF @@ROWCOUNT > 0 
                BEGIN
	                UPDATE	EBTAdjustBenefitsFailureLog
	                SET		ctEBTErrorCodeID = @ctEBTErrorCodeID,
			                IsSuccessfullyCommunicated = COALESCE(@IsSuccessfullyCommunicated, 0),
			                ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now ELSE L.ErrorDateTime END,
			                SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
			                LastModifiedDate = @Now,
			                LastModifiedByAppUserID = @UserID
	                FROM	EBTAdjustBenefitsFailureLog L
			                JOIN @EBTVoidTransactions EVT ON EVT.ID = L.EBTVoidTransactionID

                    UPDATE	EBTReplacementDetail
                    SET		TryVoid = 1,
		                    IsSuccessfullyVoided = COALESCE(@IsSuccessfullyCommunicated, 0),
		                    LastModifiedDate = @Now,
		                    LastModifiedByAppUserID = @UserID
                    FROM	EBTReplacementDetail D
		                    JOIN EBTAdjustBenefitsFailureLog L ON L.EBTVoidTransactionID = D.EBTVoidTransactionID
                    WHERE	L.ID = @LogID

	                IF COALESCE(@IsSuccessfullyCommunicated, 0) = 1
	                BEGIN
		                UPDATE	FoodInstrument
		                SET		ctFICreationStatusID = @VoidedStatusID,
				                LastModifiedDate = @Now,
				                LastModifiedByAppUserID = @UserID
		                FROM	FoodInstrument FI
				                JOIN @EBTVoidTransactions EVT ON EVT.FoodInstrumentId = FI.ID
	                END
                END
                -- Issuance
                ELSE
                BEGIN
	                DECLARE @FoodInstrumentID INT = (SELECT TOP 1 FoodInstrumentID FROM EBTAdjustBenefitsFailureLog L WHERE L.ID = @LogID)

	                IF @FoodInstrumentID IS NOT NULL
	                BEGIN
		                UPDATE	EBTAdjustBenefitsFailureLog
		                SET		ctEBTErrorCodeID = @ctEBTErrorCodeID,
				                IsSuccessfullyCommunicated = COALESCE(@IsSuccessfullyCommunicated, 0),
				                ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now ELSE L.ErrorDateTime END,
				                SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
				                LastModifiedDate = @Now,
				                LastModifiedByAppUserID = @UserID
		                FROM	EBTAdjustBenefitsFailureLog L
		                WHERE	L.FoodInstrumentID = @FoodInstrumentID

                        UPDATE	EBTReplacementDetail
                        SET		TryIssue = 1,
		                        IsSuccessfullyIssued = COALESCE(@IsSuccessfullyCommunicated, 0),
		                        LastModifiedDate = @Now,
		                        LastModifiedByAppUserID = @UserID
                        FROM	EBTReplacementDetail D
		                        JOIN EBTAdjustBenefitsFailureLog L ON L.FoodInstrumentID = D.ReplacementFoodInstrumentID
                        WHERE	L.ID = @LogID

		                IF COALESCE(@IsSuccessfullyCommunicated, 0) = 1
		                BEGIN
			                UPDATE	FoodInstrument
			                SET		ctFICreationStatusID = @IssuedStatusID,
					                LastModifiedDate = @Now,
					                LastModifiedByAppUserID = @UserID
			                WHERE	ID = @FoodInstrumentID
		                END
	                END
                END

                -- Replacement

			    ").Value

            Using db = New FoodContext(Me.DataService)

                ' Placeholders {4} and {5} fill @IssuedStatusID and @VoidedStatusID with 3 and 4.
                ' A failure log linked to neither a void transaction nor an instrument changes
                ' nothing.
                sql = String.Format(sql,
                                    request.FailureLogID.Value,
                                    AppUser.LoggedInUserID,
                                    EBTResponseMessage.GetErrorCodeID(response.ErrorCode),
                                    If(response.IsSuccess(), "1", "0"),
                                    3,
                                    4)

                db.ExecuteNonQuery(sql)

                db.SaveChanges()

            End Using
            ' Finish participant update separately from the rest of the logging.
            If request.IsParticipationNeeded() AndAlso response.IsSuccess() Then
                ' Get the necessary data and update the participation of the food instrument
                Dim participationRequest As EBTUpdateParticipationRequest = request.ToEBTUpdateParticipationRequest(Me.DataService)
                ' Participation is updated only after a successful response, and only when the
                ' request reports that it is needed. That method returns its outcome as a Tuple
                ' instead of throwing. The Tuple is not examined here, so a participation SQL
                ' error does not change the logged EBT result.
                UpdateFoodInstrumentParticipation(participationRequest)
            End If
        End If
    End Sub

    Private Sub LogFMEBTAdjustBenefits(request As EBTAdjustBenefitsRequest, response As EBTResponseMessage)

        ' Same entry rule as the WIC logger: no FailureLogID yet, a UniqueBenefitID to match, and
        ' a response.
        If request IsNot Nothing AndAlso Not request.FailureLogID.HasValue AndAlso request.UniqueBenefitID.HasValue AndAlso response IsNot Nothing Then

            'Mark the food instrument (look for any existing failure log ids when creating failure record)
            Dim sql = New XCData("
                DECLARE @UniqueBenefitID DECIMAL = {0}
                DECLARE @BenefitReasonID INT = {1}
                DECLARE @UserID INT = {2}
                DECLARE @ctEBTErrorCodeID INT = {3}
                DECLARE @IsSuccessfullyCommunicated BIT = {4}
                

                DECLARE @Now DATETIME = GETDATE()
                DECLARE @FailureLogIDs TABLE (ID INT)

                /* Food Instrument */
                IF @UniqueBenefitID IS NOT NULL AND COALESCE(@BenefitReasonID, 0) = 1
                BEGIN
	                INSERT	@FailureLogIDs (ID)
	                SELECT	MAX(L.ID)
	                FROM	FarmersMarketFoodInstrument FI
			                JOIN FarmersMarketEBTAdjustBenefitsFailureLog  L ON L.FarmersMarketFoodInstrumentID = FI.ID
	                WHERE	FI.SerialNumber = @UniqueBenefitID
	                HAVING MAX(L.ID) IS NOT NULL

	                IF @@ROWCOUNT <= 0
	                BEGIN
		                INSERT	FarmersMarketEBTAdjustBenefitsFailureLog (
					                FarmersMarketFoodInstrumentID, ctEBTErrorCodeID, IsSuccessfullyCommunicated, ErrorDateTime, SuccessfulDateTime, 
					                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
				                )
		                OUTPUT	inserted.ID INTO @FailureLogIDs (ID)
		                SELECT	FI.ID, @ctEBTErrorCodeID, @IsSuccessfullyCommunicated, 
				                ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now END, 
				                SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
				                @Now, @UserID, @Now, @UserID
		                FROM	FarmersMarketFoodInstrument FI
				                LEFT JOIN FarmersMarketEBTAdjustBenefitsFailureLog L ON L.FarmersMarketFoodInstrumentID = FI.ID
		                WHERE	FI.SerialNumber = @UniqueBenefitID
		                AND		L.ID IS NULL
	                END
                END
                /* EBT Void Transaction */
                IF @UniqueBenefitID IS NOT NULL AND COALESCE(@BenefitReasonID, 0) = 2
                BEGIN
	                INSERT	@FailureLogIDs (ID)
	                SELECT	MAX(L.ID)
	                 FROM	FarmersMarketFoodInstrumentVoid EVT
			                JOIN FarmersMarketEBTAdjustBenefitsFailureLog L ON L.FarmersMarketFoodInstrumentVoidID = EVT.ID
							JOIN FarmersMarketFoodInstrument FI ON L.farmersmarketfoodinstrumentID = FI.ID
	                --WHERE	EVT.SerialNumber = @UniqueBenefitID
					WHERE	FI.SerialNumber = @UniqueBenefitID
	                HAVING MAX(L.ID) IS NOT NULL

	                IF @@ROWCOUNT <= 0
	                BEGIN
		                INSERT	FarmersMarketEBTAdjustBenefitsFailureLog (
					                FarmersMarketFoodInstrumentVoidID, ctEBTErrorCodeID, IsSuccessfullyCommunicated, ErrorDateTime, SuccessfulDateTime, 
					                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
				                )
		                OUTPUT	inserted.ID INTO @FailureLogIDs (ID) 
		                SELECT	EVT.ID, @ctEBTErrorCodeID, @IsSuccessfullyCommunicated, 
				                ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now END, 
				                SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
				                @Now, @UserID, @Now, @UserID
		               		                FROM	FarmersMarketFoodInstrumentVoid EVT
				                LEFT JOIN FarmersMarketEBTAdjustBenefitsFailureLog L ON L.FarmersMarketFoodInstrumentVoidID = EVT.ID
								JOIN FarmersMarketFoodInstrument FI ON L.farmersmarketfoodinstrumentID = FI.ID
		                WHERE	FI.SerialNumber = @UniqueBenefitID
		                AND		L.ID IS NULL
	                END
                END

                SELECT	LogID = MAX(ID)
                FROM	@FailureLogIDs
                ").Value

            Using db = New FoodContext(Me.DataService)

                ' Filled the same way as in the WIC logger. BenefitReasonID normally comes from
                ' IsFMIssuance through CreateFMEBTAdjustBenefitsRequest, so it is 1 or 2.
                sql = String.Format(sql,
                                    request.UniqueBenefitID.Value.ToString("0"),
                                    request.BenefitReasonID.GetValueOrDefault(),
                                    AppUser.LoggedInUserID,
                                    EBTResponseMessage.GetErrorCodeID(response.ErrorCode),
                                    If(response.IsSuccess(), "1", "0"))

                ' The log id lands on the caller's request object, as in the WIC logger, and phase
                ' two reads it from there.
                request.FailureLogID = db.ExecuteScalar(Of Integer)(sql)
                db.SaveChanges()
            End Using
        End If

        ' Now update the failure log
        If request IsNot Nothing AndAlso Not request.FailureLogID.GetValueOrDefault() <= 0 AndAlso response IsNot Nothing Then
            ' Only a log row carrying a FarmersMarketFoodInstrumentID leads anywhere. Every log
            ' row for that instrument receives the outcome, and EBTReplacementDetail rows linked
            ' through that instrument get TryIssue. Success also sets the instrument's status to
            ' issued.
            Dim sql = New XCData("
                DECLARE @LogID INT = {0}
                DECLARE @UserID INT = {1}
                DECLARE @ctEBTErrorCodeID INT = {2}
                DECLARE @IsSuccessfullyCommunicated BIT = {3}
                DECLARE @IssuedStatusID INT = {4}
                DECLARE @VoidedStatusID INT = {5}

                DECLARE @Now DATETIME = GETDATE()
                DECLARE @EBTVoidTransactions TABLE (ID INT, FoodInstrumentId INT PRIMARY KEY (ID))


	            DECLARE @FoodInstrumentID INT = (SELECT TOP 1 FarmersMarketFoodInstrumentID FROM FarmersMarketEBTAdjustBenefitsFailureLog L WHERE L.ID = @LogID)

	            IF @FoodInstrumentID IS NOT NULL
	            BEGIN
		            UPDATE	FarmersMarketEBTAdjustBenefitsFailureLog
		            SET		ctEBTErrorCodeID = @ctEBTErrorCodeID,
				            IsSuccessfullyCommunicated = COALESCE(@IsSuccessfullyCommunicated, 0),
				            ErrorDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 0 THEN @Now ELSE L.ErrorDateTime END,
				            SuccessfulDateTime = CASE WHEN COALESCE(@IsSuccessfullyCommunicated, 0) = 1 THEN @Now END,
				            LastModifiedDate = @Now,
				            LastModifiedByAppUserID = @UserID
		            FROM	FarmersMarketEBTAdjustBenefitsFailureLog L
		            WHERE	L.FarmersMarketFoodInstrumentID = @FoodInstrumentID

                    UPDATE	EBTReplacementDetail
                    SET		TryIssue = 1,
		                    IsSuccessfullyIssued = COALESCE(@IsSuccessfullyCommunicated, 0),
		                    LastModifiedDate = @Now,
		                    LastModifiedByAppUserID = @UserID
                    FROM	EBTReplacementDetail D
		                    JOIN FarmersMarketEBTAdjustBenefitsFailureLog L ON L.FarmersMarketFoodInstrumentID = D.ReplacementFoodInstrumentID
                    WHERE	L.ID = @LogID

		            IF COALESCE(@IsSuccessfullyCommunicated, 0) = 1
		            BEGIN
			            UPDATE	FarmersMarketFoodInstrument
			            SET		ctFICreationStatusID = @IssuedStatusID,
					            LastModifiedDate = @Now,
					            LastModifiedByAppUserID = @UserID
			            WHERE	ID = @FoodInstrumentID
		            END
	            END


                -- Replacement

			    ").Value

            Using db = New FoodContext(Me.DataService)

                ' 3 and 4 fill @IssuedStatusID and @VoidedStatusID, the same values the WIC logger
                ' uses.
                sql = String.Format(sql,
                                    request.FailureLogID.Value,
                                    AppUser.LoggedInUserID,
                                    EBTResponseMessage.GetErrorCodeID(response.ErrorCode),
                                    If(response.IsSuccess(), "1", "0"),
                                    3,
                                    4)

                db.ExecuteNonQuery(sql)

                db.SaveChanges()

            End Using
            ' Finish participant update separately from the rest of the logging.
            If request.IsParticipationNeeded() AndAlso response.IsSuccess() Then
                ' Get the necessary data and update the participation of the food instrument
                Dim participationRequest As EBTUpdateParticipationRequest = request.ToEBTUpdateParticipationRequest(Me.DataService)
                ' Same participation rule as the WIC logger: a successful response plus a request
                ' that needs participation.
                UpdateFoodInstrumentParticipation(participationRequest)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs the response of an educational buy request on the matching educational buy detail.
    ''' </summary>
    ''' <param name="request">The EBTAdjustBenefitsRequest sent to EBT.</param>
    ''' <param name="response">The EBTResponseMessage received from EBT.</param>
    Public Sub LogEBTEducationalBuyAdjustBenefits(request As EBTAdjustBenefitsRequest, response As EBTResponseMessage)

        ' Needs a UniqueBenefitID and a response. It neither checks nor sets FailureLogID, so an
        ' educational buy result leaves the request's FailureLogID as it was.
        If request IsNot Nothing AndAlso request.UniqueBenefitID.HasValue AndAlso response IsNot Nothing Then
            Dim ebd As EducationalBuyDetail = Nothing
            Using db = New VendorContext(DataService)
                ' Looked up by FISerialNumber in a short-lived context. When several details share
                ' a serial number, the first one returned is used. The entity is then edited after
                ' this context closes.
                ebd = db.EducationalBuyDetails.FirstOrDefault(Function(e) e.FISerialNumber = request.UniqueBenefitID.Value)
            End Using
            If ebd IsNot Nothing Then
                ebd.IsSuccessfullyCommunicated = response.IsSuccess()
                ' The single error code is mapped to a list of ids, of which the first is kept.
                ebd.ctEBTErrorCodeID = EBTConfiguration.GetEBTErrorCodeIDs({response.ErrorCode}).FirstOrDefault()
                ' Success clears ErrorDateTime and stamps SuccessfulDateTime with the current
                ' time; failure does the opposite. Exactly one of the two timestamps is set after
                ' each call.
                If response.IsSuccess() Then
                    ebd.ErrorDateTime = Nothing
                    ebd.SuccessfulDateTime = TormevoDateTime.Now
                Else
                    ebd.ErrorDateTime = TormevoDateTime.Now
                    ebd.SuccessfulDateTime = Nothing
                End If
                Using db = New VendorContext(DataService)
                    ' InsertOrUpdate writes the edited entity through a fresh context, since the
                    ' one that loaded it has already been disposed.
                    db.EducationalBuyDetails.InsertOrUpdate(ebd)
                    db.SaveChanges()
                End Using
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs the participation SQL for the request's instruments and individuals. Success is
    ''' reported as (True, Nothing) and failure as (False, exception); exceptions from the SQL are
    ''' returned, not thrown. An empty request counts as success without touching the database.
    ''' </summary>
    Public Function UpdateFoodInstrumentParticipationBase(request As EBTUpdateParticipationRequest) As Tuple(Of Boolean, System.Exception)

        If (EBTUpdateParticipationRequest.IsEmpty(request)) Then
            Return New Tuple(Of Boolean, System.Exception)(True, Nothing)
        End If

        ' The batch works on table variables. It gathers the individuals and instruments and works
        ' out each instrument's operational participation month. It then builds one candidate
        ' participation row per instrument and individual from certification, family address
        ' county, food prescription and Medicaid data. Existing participation, or
        ' delayed-signature participation, whose attributes all match is reused. @IsDelayed picks
        ' which tables receive new rows and links, links that no longer apply are removed, and
        ' participation left with no link at all is soft-deleted with IsDeleted = 1.
        Dim sql As String = New XCData("
                BEGIN
	                SET NOCOUNT ON

	                DECLARE @ModifyDateTime DATETIME = GETDATE()
	                DECLARE @UserID INT = {0}
	                DECLARE @IsDelayed BIT = {1}

	                /* Get the individuals to add participation for */
	                DECLARE @Individuals TABLE (ID INT PRIMARY KEY)

	                INSERT	@Individuals (ID)
	                SELECT	DISTINCT
			                I.ID
	                FROM	Individual I
	                WHERE	I.ID IN ({2})

	                /* Get the food instruments to add participation to */
	                DECLARE @FoodInstruments TABLE (
		                ID INT, IssuedDate DATETIME, FirstUseDate DATETIME, LastUseDate DATETIME, CreatedDate DATETIME,
		                DaysInMonth INT, OperationalParticipationDate DATETIME, OperationalParticipationStartDate DATETIME, OperationalParticipationEndDate DATETIME, OperationalParticipationMonthID INT,
		                ParticipationDate DATETIME 
		                PRIMARY KEY (ID, IssuedDate, FirstUseDate, LastUseDate, CreatedDate)
	                )

	                INSERT	@FoodInstruments (ID, IssuedDate, FirstUseDate, LastUseDate, CreatedDate, DaysInMonth)
	                SELECT	FI.ID, FI.IssuedDate, FI.FirstUseDate, FI.LastUseDate, FI.CreatedDate, 
			                DaysInMonth = DAY(DATEADD(DAY, -1, DATEADD(MONTH, 1, CAST(MONTH(FI.LastUseDate) AS VARCHAR(MAX)) + '/1/' + CAST(YEAR(FI.LastUseDate) AS VARCHAR(MAX)))))
	                FROM	FoodInstrument FI
	                WHERE	FI.ID IN ({3})

	                /* Compute Operational Participation Month */
	                UPDATE	@FoodInstruments
	                SET		OperationalParticipationDate = CASE WHEN DAY(LastUseDate) = DaysInMonth THEN LastUseDate ELSE DATEADD(MONTH, -1, LastUseDate) END

	                UPDATE	@FoodInstruments
	                SET		OperationalParticipationMonthID = PM.ID,
			                OperationalParticipationStartDate = CAST(MONTH(FI.OperationalParticipationDate) AS VARCHAR(MAX)) + '/1/' + CAST(YEAR(FI.OperationalParticipationDate) AS VARCHAR(MAX)),
			                OperationalParticipationEndDate =  DATEADD(DAY, -1, DATEADD(MONTH, 1, CAST(MONTH(FI.OperationalParticipationDate) AS VARCHAR(MAX)) + '/1/' + CAST(YEAR(FI.OperationalParticipationDate) AS VARCHAR(MAX))))
	                FROM	@FoodInstruments FI
			                JOIN ParticipationMonth PM ON PM.PMYear = YEAR(FI.OperationalParticipationDate) AND PM.PMMonth = MONTH(FI.OperationalParticipationDate)

	                /* Get the current participation information for the individuals defined */
	                DECLARE @ParticipationToFoodInstrument TABLE (
		                FoodInstrumentID INT, ParticipationMonthID INT, IndividualID INT, ClinicID INT, FoodClassificationID INT, FamilyCountyID INT, ctPriorityLevelID INT,
		                IsMigrant BIT, IsMedicaid BIT, IsMilitary BIT, IsFoster BIT, IsDeleted BIT, OperationalParticipationMonthID INT, IsDisregarded BIT,
		                CreatedDate DATETIME, CreatedByAppUserID INT, LastModifiedDate DATETIME, LastModifiedByAppUserID INT
	                )

	                INSERT	@ParticipationToFoodInstrument (	
			                FoodInstrumentID, ParticipationMonthID, IndividualID, ClinicID, FoodClassificationID, FamilyCountyID, ctPriorityLevelID,
			                IsMigrant, IsMedicaid, IsMilitary, IsFoster, IsDeleted, OperationalParticipationMonthID, IsDisregarded,
			                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID 
	                )
	                SELECT	FoodInstrumentID = FI.ID,
			                ParticipationMonthID = PM.ID,
			                IndividualID = I.ID,
			                F.ClinicID,
			                FP.FoodClassificationID,
			                FamilyCountyID = A.CountyID,
			                CRT.ctPriorityLevelID,
			                IsMigrant = CAST(CASE WHEN F.lkMigrantStatusID IS NOT NULL THEN 1 ELSE 0 END AS BIT),
			                IsMedicaid = COALESCE(Medicaid.IsVerified & Medicaid.IsMedicaid, 0),
			                IsMilitary = CAST(CASE WHEN F.ctMilitaryStatusID IS NOT NULL AND F.ctMilitaryStatusID != 3 THEN 1 ELSE 0 END AS BIT),
			                IsFoster = I.IsFosterChild,
			                IsDeleted = CAST(0 AS BIT),
			                FI.OperationalParticipationMonthID,
			                IsDisregarded = CAST(0 AS BIT),
			                CreatedDate = @ModifyDateTime,
			                CreatedByAppUserID = @UserID,
			                LastModifiedDate = @ModifyDateTime,
			                LastModifiedByAppUserID = @UserID
	                FROM	@FoodInstruments FI
			                CROSS APPLY Individual I
			                JOIN Family F ON F.ID = I.FamilyID
			                JOIN Clinic C ON C.ID = F.ClinicID
			                CROSS APPLY (
				                SELECT	TOP 1
						                CRT.*
				                FROM	Certification CRT
						                OUTER APPLY (
							                SELECT	TOP 1
									                CRTT.*
							                FROM	CertificationTermination CRTT
							                WHERE	CRTT.CertificationID = CRT.ID
							                ORDER BY CRTT.TerminationDate DESC
						                ) CRTT
				                WHERE	CRT.IndividualID = I.ID
				                AND		CRT.StartDate <= FI.LastUseDate
				                AND		FI.FirstUseDate <= COALESCE(CRT.UpdatedEndDate, CRT.EndDate)
				                AND		(CRTT.ID IS NULL OR FI.IssuedDate >= CRTT.ReinstationDate OR FI.IssuedDate <= CRTT.TerminationDate)
				                ORDER BY CRT.ID DESC, CRTT.ID DESC
			                ) CRT
			                OUTER APPLY (
								SELECT TOP 1 AddressID 
								FROM ClinicToAddress 
								WHERE ClinicID = C.ID  
								AND ClinicID = C.ID 
								AND C.IsMailingAddressDifferent = ISNULL(IsMailingAddress, 0) 
								AND CAST(GETDATE() AS DATE) BETWEEN CAST(EffectiveDate AS DATE) AND ISNULL(CAST(ExpiryDate AS DATE), '1/1/9999') 
								ORDER BY EffectiveDate DESC, ID DESC 
			                ) CToA
			                OUTER APPLY (
								SELECT TOP 1 AddressID 
								FROM FamilyToAddress 
								WHERE FamilyID = F.ID 
								AND IsActive = 1 
								AND F.IsMailingAddressDifferent = IsMailingAddress 
								ORDER BY IsActive DESC, ID DESC 
			                ) FtoA
			                LEFT JOIN Address A ON A.ID = COALESCE(FtoA.AddressID, CtoA.AddressID)
			                LEFT JOIN ctState ST ON ST.ID = A.ctStateID
			                OUTER APPLY (
				                SELECT	TOP 1
						                FP.*
				                FROM	FoodPrescription FP
				                WHERE	FP.PrescriptionDate <= FI.FirstUseDate
				                AND		FP.CreatedDate < FI.CreatedDate
				                AND		FP.IndividualID = I.ID
				                ORDER BY FP.PrescriptionDate DESC, FP.ID DESC
			                ) FP
			                OUTER APPLY (
				                SELECT	TOP 1
						                IC.ContactID, AJD.IsVerified, AJP.IsMedicaid
				                FROM	IncomeContact IC
						                JOIN AdjunctDetail AJD ON AJD.IncomeContactID = IC.ContactID
						                LEFT JOIN lkAdjunctProof lkAJP ON lkAJP.ID = AJD.lkAdjunctProofID
						                LEFT JOIN AdjunctProgram AJP ON AJP.ID = COALESCE(AJD.AdjunctProgramID, lkAJP.AdjunctProgramID)
				                WHERE	AJD.IndividualID = I.ID
				                AND		((I.IsFosterChild = 1 AND (IC.ContactID = CRT.IncomeContactID OR IC.FosterIndividualID = I.ID)) OR I.IsFosterChild IS NULL OR I.IsFosterChild = 0)
				                AND		(((I.IsFosterChild IS NULL OR I.IsFosterChild = 0) AND (IC.ContactID = CRT.IncomeContactID OR (IC.FosterIndividualID IS NULL AND IC.FamilyID = F.ID))) OR I.IsFosterChild = 1)	
				                ORDER BY IC.LastModifiedDate DESC, IC.ContactID DESC
			                ) Medicaid
			                LEFT JOIN ParticipationMonth PM 
				                ON	PM.PMYear = YEAR(CASE WHEN CRT.StartDate > DATEADD(DAY, -35, FI.LastUseDate) THEN DATEADD(DAY, 1, FI.OperationalParticipationEndDate) ELSE FI.OperationalParticipationStartDate END)
				                AND	PM.PMMonth = MONTH(CASE WHEN CRT.StartDate > DATEADD(DAY, -35, FI.LastUseDate) THEN DATEADD(DAY, 1, FI.OperationalParticipationEndDate) ELSE FI.OperationalParticipationStartDate END)
	                WHERE	I.ID IN (SELECT ID FROM @Individuals)

	                /* Get the distinct participation records for the individuals defined */
	                DECLARE @Participation TABLE (
		                ParticipationID INT, DelayedSignatureParticipationID INT, 
		                ParticipationMonthID INT, IndividualID INT, ClinicID INT, FoodClassificationID INT, FamilyCountyID INT, ctPriorityLevelID INT,
		                IsMigrant BIT, IsMedicaid BIT, IsMilitary BIT, IsFoster BIT, IsDeleted BIT, OperationalParticipationMonthID INT, IsDisregarded BIT,
		                CreatedDate DATETIME, CreatedByAppUserID INT, LastModifiedDate DATETIME, LastModifiedByAppUserID INT
	                )

	                INSERT	@Participation (
			                ParticipationMonthID, IndividualID, ClinicID, FoodClassificationID, FamilyCountyID, ctPriorityLevelID,
			                IsMigrant, IsMedicaid, IsMilitary, IsFoster, IsDeleted, OperationalParticipationMonthID, IsDisregarded,
			                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID 
	                )
	                SELECT	DISTINCT
			                ParticipationMonthID, IndividualID, ClinicID, FoodClassificationID, FamilyCountyID, ctPriorityLevelID,
			                IsMigrant, IsMedicaid, IsMilitary, IsFoster, IsDeleted, OperationalParticipationMonthID, IsDisregarded,
			                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
	                FROM	@ParticipationToFoodInstrument

	                /* Get the participation records which match the current ones */
	                UPDATE	@Participation
	                SET		ParticipationID = P.ID
	                FROM	@Participation P1
			                CROSS APPLY (
				                SELECT	TOP	1
						                P.*
				                FROM	Participation P
				                WHERE	P.IndividualID = P1.IndividualID
				                AND		P.OperationalParticipationMonthID = P1.OperationalParticipationMonthID
				                AND		P.ParticipationMonthID = P1.ParticipationMonthID
				                AND		(P.IsDeleted IS NULL OR P.IsDeleted = 0)
				                AND		(P.IsDisregarded IS NULL OR P.IsDisregarded = 0)
				                ORDER BY P.ID DESC
			                ) P
	                WHERE	COALESCE(P.ClinicID, 0) = COALESCE(P1.ClinicID, 0)
	                AND		COALESCE(P.FoodClassificationID, 0) = COALESCE(P1.FoodClassificationID, 0)
	                AND		COALESCE(P.FamilyCountyID, 0) = COALESCE(P1.FamilyCountyID, 0)
	                AND		COALESCE(P.FoodClassificationID, 0) = COALESCE(P1.FoodClassificationID, 0)
	                AND		COALESCE(P.ctPriorityLevelID, 0) = COALESCE(P1.ctPriorityLevelID, 0)
	                AND		COALESCE(P.IsMigrant, 0) = COALESCE(P1.IsMigrant, 0)
	                AND		COALESCE(P.IsMedicaid, 0) = COALESCE(P1.IsMedicaid, 0)
	                AND		COALESCE(P.IsMilitary, 0) = COALESCE(P1.IsMilitary, 0)
	                AND		COALESCE(P.IsFoster, 0) = COALESCE(P1.IsFoster, 0)

	                /* Get the delayed signature participation records which match the current ones */
	                UPDATE	@Participation
	                SET		DelayedSignatureParticipationID = P.ID
	                FROM	@Participation P1
			                CROSS APPLY (
				                SELECT	TOP	1
						                P.*
				                FROM	DelayedSignatureParticipation P
				                WHERE	P.IndividualID = P1.IndividualID
				                AND		P.OperationalParticipationMonthID = P1.OperationalParticipationMonthID
				                AND		P.ParticipationMonthID = P1.ParticipationMonthID
				                AND		(P.IsDeleted IS NULL OR P.IsDeleted = 0)
				                AND		(P.IsDisregarded IS NULL OR P.IsDisregarded = 0)
				                ORDER BY P.ID DESC
			                ) P
	                WHERE	COALESCE(P.ClinicID, 0) = COALESCE(P1.ClinicID, 0)
	                AND		COALESCE(P.FoodClassificationID, 0) = COALESCE(P1.FoodClassificationID, 0)
	                AND		COALESCE(P.FamilyCountyID, 0) = COALESCE(P1.FamilyCountyID, 0)
	                AND		COALESCE(P.FoodClassificationID, 0) = COALESCE(P1.FoodClassificationID, 0)
	                AND		COALESCE(P.ctPriorityLevelID, 0) = COALESCE(P1.ctPriorityLevelID, 0)
	                AND		COALESCE(P.IsMigrant, 0) = COALESCE(P1.IsMigrant, 0)
	                AND		COALESCE(P.IsMedicaid, 0) = COALESCE(P1.IsMedicaid, 0)
	                AND		COALESCE(P.IsMilitary, 0) = COALESCE(P1.IsMilitary, 0)
	                AND		COALESCE(P.IsFoster, 0) = COALESCE(P1.IsFoster, 0)

	                IF @IsDelayed IS NULL OR @IsDelayed = 0
	                BEGIN

		                /* Build the participation mapping */
		                DECLARE @ParticipationMap TABLE (ID INT, ParticipationMonthID INT, IndividualID INT, OperationalParticipationMonthID INT)

		                INSERT	@ParticipationMap (
				                ID, ParticipationMonthID, IndividualID, OperationalParticipationMonthID
		                )
		                SELECT	DISTINCT 
				                ParticipationID, ParticipationMonthID, IndividualID, OperationalParticipationMonthID
		                FROM	@Participation
		                WHERE	ParticipationID IS NOT NULL

		                INSERT	Participation (
				                ParticipationMonthID, IndividualID, ClinicID, FoodClassificationID, FamilyCountyID, ctPriorityLevelID,
				                IsMigrant, IsMedicaid, IsMilitary, IsFoster, IsDeleted, OperationalParticipationMonthID, IsDisregarded,
				                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID 
		                )
		                OUTPUT	INSERTED.ID, INSERTED.ParticipationMonthID, INSERTED.IndividualID, INSERTED.OperationalParticipationMonthID 
		                INTO	@ParticipationMap (ID,  ParticipationMonthID, IndividualID, OperationalParticipationMonthID)
		                SELECT	ParticipationMonthID, IndividualID, ClinicID, FoodClassificationID, FamilyCountyID, ctPriorityLevelID,
				                IsMigrant, IsMedicaid, IsMilitary, IsFoster, IsDeleted, OperationalParticipationMonthID, IsDisregarded,
				                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID 
		                FROM	@Participation
		                WHERE	ParticipationID IS NULL

		                /* Build mapping of participation to food instruments */
		                DECLARE @ParticipationToFoodInstrumentMap TABLE (FoodInstrumentID INT, ParticipationID INT PRIMARY KEY (FoodInstrumentID, ParticipationID))

		                INSERT	@ParticipationToFoodInstrumentMap (FoodInstrumentID, ParticipationID)
		                SELECT	DISTINCT
				                FI.FoodInstrumentID, P.ID
		                FROM	@ParticipationToFoodInstrument FI
				                JOIN @ParticipationMap P ON P.IndividualID = FI.IndividualID AND P.ParticipationMonthID = FI.ParticipationMonthID AND P.OperationalParticipationMonthID = FI.OperationalParticipationMonthID

		                /* Insert new participation to food instrument records */
		                INSERT	ParticipationToFoodInstrument (FoodInstrumentID, ParticipationID, CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID)
		                SELECT	Map.FoodInstrumentID, Map.ParticipationID, @ModifyDateTime, @UserID, @ModifyDateTime, @UserID
		                FROM	@ParticipationToFoodInstrumentMap Map
				                LEFT JOIN ParticipationToFoodInstrument PtoFI ON PtoFI.FoodInstrumentID = Map.FoodInstrumentID AND PtoFI.ParticipationID = Map.ParticipationID
		                WHERE	PtoFI.ID IS NULL

		                /* Delete delayed signature participation that no longer applies. */
		                DECLARE @DelayedSignatureParticipationIDs TABLE (ID INT)

		                DELETE	DelayedSignatureParticipationToFoodInstrument
		                OUTPUT	DELETED.DelayedSignatureParticipationID 
		                INTO	@DelayedSignatureParticipationIDs (ID)
		                WHERE	FoodInstrumentID IN (SELECT FoodInstrumentID FROM @ParticipationToFoodInstrumentMap)
		                AND		DelayedSignatureParticipationID IS NOT NULL

		                DELETE	DelayedSignatureParticipation
		                FROM	DelayedSignatureParticipation DSP
				                JOIN @DelayedSignatureParticipationIDs DSP1 ON DSP1.ID = DSP.ID
				                LEFT JOIN DelayedSignatureParticipationToFoodInstrument DSPtoFI ON DSPtoFI.DelayedSignatureParticipationID = DSP.ID
		                WHERE	DSPtoFI.ID IS NULL

		                /* Delete delayed participation that no longer applies */
		                DECLARE @OldParticipationToFoodInstrumentMap TABLE (FoodInstrumentID INT, ParticipationID INT)

		                DELETE	DelayedSignatureParticipationToFoodInstrument
		                OUTPUT	DELETED.FoodInstrumentID, DELETED.ParticipationID 
		                INTO	@OldParticipationToFoodInstrumentMap (FoodInstrumentID, ParticipationID)
		                WHERE	FoodInstrumentID IN (SELECT FoodInstrumentID FROM @ParticipationToFoodInstrumentMap)
		                AND		ParticipationID IS NOT NULL

		                DELETE	ParticipationToFoodInstrument
		                OUTPUT	DELETED.FoodInstrumentID, DELETED.ParticipationID 
		                INTO	@OldParticipationToFoodInstrumentMap (FoodInstrumentID, ParticipationID)
		                WHERE	FoodInstrumentID IN (SELECT FoodInstrumentID FROM @ParticipationToFoodInstrumentMap)
		                AND		NOT ParticipationID IN (SELECT ParticipationID FROM @ParticipationToFoodInstrumentMap)
		
		                UPDATE	Participation
		                SET		IsDeleted = 1,
				                LastModifiedDate = @ModifyDateTime,
				                LastModifiedByAppUserID = @UserID
		                FROM	Participation P
				                OUTER APPLY (
					                SELECT	TOP 1
							                PtoFI.ID
					                FROM	ParticipationToFoodInstrument PtoFI
					                WHERE	PtoFI.ParticipationID = P.ID
					                ORDER BY PtoFI.ID ASC
				                ) PtoFI
				                OUTER APPLY (
					                SELECT	TOP 1
							                DSPtoFI.ID
					                FROM	DelayedSignatureParticipationToFoodInstrument DSPtoFI
					                WHERE	DSPtoFI.ParticipationID = P.ID
					                ORDER BY DSPtoFI.ID ASC
				                ) DSPtoFI
		                WHERE	P.ID IN (SELECT ParticipationID FROM @OldParticipationToFoodInstrumentMap)
		                AND		PtoFI.ID IS NULL
		                AND		DSPtoFI.ID IS NULL

	                END
	                ELSE
	                BEGIN
		                /* Build the delayed participation mapping */
		                DECLARE @DelayedParticipationMap TABLE (ID INT, ParticipationMonthID INT, IndividualID INT, OperationalParticipationMonthID INT)

		                INSERT	@DelayedParticipationMap (
				                ID, ParticipationMonthID, IndividualID, OperationalParticipationMonthID
		                )
		                SELECT	DISTINCT 
				                DelayedSignatureParticipationID, ParticipationMonthID, IndividualID, OperationalParticipationMonthID
		                FROM	@Participation
		                WHERE	DelayedSignatureParticipationID IS NOT NULL

		                INSERT	DelayedSignatureParticipation (
				                ParticipationMonthID, IndividualID, ClinicID, FoodClassificationID, FamilyCountyID, ctPriorityLevelID,
				                IsMigrant, IsMedicaid, IsMilitary, IsFoster, IsDeleted, OperationalParticipationMonthID, IsDisregarded,
				                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID 
		                )
		                OUTPUT	INSERTED.ID, INSERTED.ParticipationMonthID, INSERTED.IndividualID, INSERTED.OperationalParticipationMonthID 
		                INTO	@DelayedParticipationMap (ID,  ParticipationMonthID, IndividualID, OperationalParticipationMonthID)
		                SELECT	ParticipationMonthID, IndividualID, ClinicID, FoodClassificationID, FamilyCountyID, ctPriorityLevelID,
				                IsMigrant, IsMedicaid, IsMilitary, IsFoster, IsDeleted, OperationalParticipationMonthID, IsDisregarded,
				                CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID 
		                FROM	@Participation
		                WHERE	DelayedSignatureParticipationID IS NULL

		                /* Build mapping of delayed participation to food instruments */
		                DECLARE @DelayedParticipationToFoodInstrumentMap TABLE (FoodInstrumentID INT, DelayedSignatureParticipationID INT PRIMARY KEY (FoodInstrumentID, DelayedSignatureParticipationID))

		                INSERT	@DelayedParticipationToFoodInstrumentMap (FoodInstrumentID, DelayedSignatureParticipationID)
		                SELECT	DISTINCT
				                FI.FoodInstrumentID, P.ID
		                FROM	@ParticipationToFoodInstrument FI
				                JOIN @DelayedParticipationMap P ON P.IndividualID = FI.IndividualID AND P.ParticipationMonthID = FI.ParticipationMonthID AND P.OperationalParticipationMonthID = FI.OperationalParticipationMonthID

		                /* Insert new participation to food instrument records */
		                INSERT	DelayedSignatureParticipationToFoodInstrument (FoodInstrumentID, DelayedSignatureParticipationID, CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID)
		                SELECT	Map.FoodInstrumentID, Map.DelayedSignatureParticipationID, @ModifyDateTime, @UserID, @ModifyDateTime, @UserID
		                FROM	@DelayedParticipationToFoodInstrumentMap Map
				                LEFT JOIN DelayedSignatureParticipationToFoodInstrument PtoFI ON PtoFI.FoodInstrumentID = Map.FoodInstrumentID AND PtoFI.DelayedSignatureParticipationID = Map.DelayedSignatureParticipationID
		                WHERE	PtoFI.ID IS NULL

		                /* Delete delayed signature participation that no longer applies. */
		                DECLARE @DelayedSignatureParticipationIDs2 TABLE (ID INT, ParticipationID INT)

		                DELETE	DelayedSignatureParticipationToFoodInstrument
		                OUTPUT	DELETED.DelayedSignatureParticipationID, DELETED.ParticipationID
		                INTO	@DelayedSignatureParticipationIDs2 (ID, ParticipationID)
		                WHERE	FoodInstrumentID IN (SELECT FoodInstrumentID FROM @DelayedParticipationToFoodInstrumentMap)
		                AND		(
					                DelayedSignatureParticipationID IS NULL OR 
					                NOT DelayedSignatureParticipationID IN (SELECT DelayedSignatureParticipationID FROM @DelayedParticipationToFoodInstrumentMap)
				                )

		                DELETE	DelayedSignatureParticipation
		                FROM	DelayedSignatureParticipation DSP
				                JOIN @DelayedSignatureParticipationIDs2 DSP1 ON DSP1.ID = DSP.ID
				                LEFT JOIN DelayedSignatureParticipationToFoodInstrument DSPtoFI ON DSPtoFI.DelayedSignatureParticipationID = DSP.ID
		                WHERE	DSPtoFI.ID IS NULL

		                /* Delete delayed participation that no longer applies */
		                DECLARE @DelayedSignatureParticipations TABLE (ParticipationID INT)

		                INSERT	@DelayedSignatureParticipations
		                SELECT	ParticipationID
		                FROM	@DelayedSignatureParticipationIDs2
		                WHERE	ParticipationID IS NOT NULL


		                DELETE	ParticipationToFoodInstrument
		                OUTPUT	DELETED.ID INTO @DelayedSignatureParticipations (ParticipationID)
		                WHERE	FoodInstrumentID IN (SELECT FoodInstrumentID FROM @DelayedParticipationToFoodInstrumentMap)
	
		                UPDATE	Participation
		                SET		IsDeleted = 1,
				                LastModifiedDate = @ModifyDateTime,
				                LastModifiedByAppUserID = @UserID
		                FROM	Participation P
				                OUTER APPLY (
					                SELECT	TOP 1
							                PtoFI.ID
					                FROM	ParticipationToFoodInstrument PtoFI
					                WHERE	PtoFI.ParticipationID = P.ID
					                ORDER BY PtoFI.ID ASC
				                ) PtoFI
				                OUTER APPLY (
					                SELECT	TOP 1
							                DSPtoFI.ID
					                FROM	DelayedSignatureParticipationToFoodInstrument DSPtoFI
					                WHERE	DSPtoFI.ParticipationID = P.ID
					                ORDER BY DSPtoFI.ID ASC
				                ) DSPtoFI
		                WHERE	P.ID IN (SELECT ParticipationID FROM @DelayedSignatureParticipations)
		                AND		PtoFI.ID IS NULL
		                AND		DSPtoFI.ID IS NULL


	                END

                END
                ").Value()

        ' Operational month rule inside the SQL: an instrument whose last use date is the last day
        ' of its month counts in that month, otherwise in the month before. For example, a last
        ' use date on the 30th of a 30-day month stays in that month, while one on the 15th moves
        ' back one month. The participation month is the month after the operational month when
        ' the certification started within 35 days before the last use date. Otherwise it is the
        ' operational month itself.
        Try
            ' Non-delayed mode also moves an instrument off delayed-signature participation. Its
            ' delayed links are deleted, and any delayed participation left with no link is
            ' removed outright rather than soft-deleted.
            Using db = New FoodContext(Me.DataService)
                ' {0} is DataService.LoggedInUserID and {1} is the delayed flag as 1 or 0. {2} and
                ' {3} are the individual and instrument ids joined with commas into the IN lists;
                ' ids 5 and 8, for example, become IN (5,8).
                sql = String.Format(sql, DataService.LoggedInUserID, If(request.IsDelayedParticipation, "1", "0"), String.Join(",", request.IndividualIDs), String.Join(",", request.FoodInstrumentIDs))
                db.ExecuteNonQuery(sql)
                db.SaveChanges()

            End Using
            Return New Tuple(Of Boolean, System.Exception)(True, Nothing)
        Catch ex As Exception
            Return New Tuple(Of Boolean, System.Exception)(False, ex)
        End Try
    End Function

    ''' <summary>
    ''' Base function to create a duplicate void based on the SerialNumber of a food instrument or the unique benefit id of the ebt void transaction
    ''' </summary>
    ''' <param name="SerialNumber">The serial number of the food instrument or unique benefit id of the ebt void transaction</param>
    ''' <returns>Nothing if duplicate cannot be created; otherwise, the newly created food instrument id and ebt transaction void id</returns>
    Public Function CreateDuplicateIssuance(SerialNumber As Decimal, IndividualIDs As List(Of Integer), IsDelayedParticipation As Boolean?) As Tuple(Of Integer?, Decimal)
        ' Creates a new food instrument copying an existing one under a newly drawn serial number.
        ' The SQL first reads the instrument with the given serial; failing that, it reads the
        ' EBTVoidTransaction with that serial plus its EBTVoid and original instrument. An EBTVoid
        ' source is copied from the void and its EBTVoidDetail rows, named after the foster
        ' individual or else the family's first parent or guardian. Otherwise the instrument and
        ' its detail rows are copied. In both cases expiration is the last use date plus the
        ' configured expiry days.
        Dim sql As String = New XCData("
            DECLARE @SerialNumber DECIMAL = {0}
            DECLARE @NewSerialNumber DECIMAL = {1}
            DECLARE @ctFICreationStatusID INT = {2}
            DECLARE @ExpiryDays INT = {3}
            DECLARE @UserID INT = {4}
            DECLARE @Now DATETIME = GETDATE()

            DECLARE @NewFoodInstrumentIDs TABLE (FoodInstrumentID INT)
            DECLARE @FoodInstrumentID INT, @EBTVoidID INT, @FirstUseDate DATETIME, @LastUseDate DATETIME, @ExpirationDate DATETIME

            SELECT	@FoodInstrumentID = FI.ID,
		            @FirstUseDate = FI.FirstUseDate,
		            @LastUseDate = FI.LastUseDate,
		            @ExpirationDate = DATEADD(DD, @ExpiryDays, FI.LastUseDate)
            FROM	FoodInstrument FI
            WHERE	FI.SerialNumber = @SerialNumber

            -- if the serial number was not associated with a food instrument then try to get the information associated with the ebt void.
            IF @FoodInstrumentID IS NULL
            BEGIN
	            SELECT	@FoodInstrumentID = EVT.FoodInstrumentID,
			            @EBTVoidID = EVT.EBTVoidID,
			            @FirstUseDate = COALESCE(EV.FirstUseDate, FI.FirstUseDate),
			            @LastUseDate = COALESCE(EV.LastUseDate, FI.LastUseDate),
			            @ExpirationDate = DATEADD(DD, @ExpiryDays, COALESCE(EV.LastUseDate, FI.LastUseDate))
	            FROM	EBTVoidTransaction EVT
			            LEFT JOIN EBTVoid EV ON EV.ID = EVT.EBTVoidID
			            LEFT JOIN FoodInstrument FI ON FI.ID = EVT.FoodInstrumentID
	            WHERE	EVT.SerialNumber = @SerialNumber
            END

            -- Duplicate an existing ebt void and details into a new food instrument and details
            IF @EBTVoidID IS NOT NULL
            BEGIN
	            INSERT	FoodInstrument (
				            ClinicID, FamilyID, SerialNumber, ctFICreationStatusID, IsExcludedFromNTE,
				            IssuedDate, FirstUseDate, LastUseDate, ExpirationDate, 
				            PrintName, FirstName, LastName,
				            CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
			            )
	            OUTPUT	inserted.ID INTO @NewFoodInstrumentIDs (FoodInstrumentID)
	            SELECT		EV.ClinicID, FamilyID = F.ID, SerialNumber = @NewSerialNumber, ctFICreationStatusID = @ctFICreationStatusID, IsExcludedFromNTE = CAST(0 AS BIT),
				            @Now, @FirstUseDate, @LastUseDate, @ExpirationDate, 
				            PrintName = CASE WHEN I.ID IS NULL THEN dbo.FormatFullName(PGC.FirstName, PGC.MiddleName, PGC.LastName, NULL, 0) ELSE dbo.FormatFullName(I.FirstName, I.MiddleName, I.LastName, NULL, 0) END, 
				            FirstName = CASE WHEN I.ID IS NULL THEN PGC.FirstName ELSE I.FirstName END,
				            LastName = CASE WHEN I.ID IS NULL THEN PGC.LastName ELSE I.LastName END,
				            @Now, @UserID, @Now, @UserID
	            FROM		EBTVoid EV 
				            JOIN EBTVoidTransaction EVT ON EVT.EBTVoidID = EV.ID AND EVT.SerialNumber = @SerialNumber
				            LEFT JOIN Individual I ON I.ID = EV.FosterIndividualID
				            LEFT JOIN Family F ON F.ID = COALESCE(I.FamilyID, EV.FamilyID)
				            LEFT JOIN ParentGuardianCareTaker PGC ON PGC.ID = F.ParentGuardian1ID
	            WHERE		EV.ID = @EBTVoidID

	            INSERT	FoodInstrumentDetail (
				            FoodInstrumentID, FoodSubcategoryID, Quantity, IsOrOptionSelected, ctAlternateFundingSourceID,
				            CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
			            )
	            SELECT	FI.FoodInstrumentID, EVD.FoodSubcategoryID, EVD.Quantity, IsOrOptionSelected = CAST(0 AS BIT), ctAlternateFundingSourceID = CAST(NULL AS INT),
			            @Now, @UserID, @Now, @UserID
	            FROM	EBTVoidDetail EVD
			            CROSS APPLY @NewFoodInstrumentIDs FI
	            WHERE	EVD.EBTVoidID = @EBTVoidID

            END
            -- Duplicate an existing food instrument and details
            ELSE IF @FoodInstrumentID IS NOT NULL
            BEGIN
	            INSERT	FoodInstrument (
				            ClinicID, FamilyID, SerialNumber, ctFICreationStatusID, IsExcludedFromNTE,
				            IssuedDate, FirstUseDate, LastUseDate, ExpirationDate, 
				            PrintName, FirstName, LastName,
				            CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
			            )
	            OUTPUT	inserted.ID INTO @NewFoodInstrumentIDs (FoodInstrumentID)
	            SELECT	FI.ClinicID, FI.FamilyID, SerialNumber = @NewSerialNumber, ctFICreationStatusID = @ctFICreationStatusID, FI.IsExcludedFromNTE,
			            @Now, @FirstUseDate, @LastUseDate, @ExpirationDate, 
			            FI.PrintName, FI.FirstName, FI.LastName,
			            @Now, @UserID, @Now, @UserID
	            FROM	FoodInstrument FI
	            WHERE	FI.ID = @FoodInstrumentID

	            INSERT	FoodInstrumentDetail (
				            FoodInstrumentID, FoodSubcategoryID, Quantity, IsOrOptionSelected, ctAlternateFundingSourceID,
				            CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
			            )
	            SELECT	FI.FoodInstrumentID, FID.FoodSubcategoryID, FID.Quantity, FID.IsOrOptionSelected, FID.ctAlternateFundingSourceID,
			            @Now, @UserID, @Now, @UserID
	            FROM	FoodInstrumentDetail FID
			            CROSS APPLY @NewFoodInstrumentIDs FI
	            WHERE	FID.FoodInstrumentID = @FoodInstrumentID
            END

            SELECT	TOP 1
		            NFI.FoodInstrumentID
            FROM	@NewFoodInstrumentIDs NFI
            ORDER BY NFI.FoodInstrumentID         
            ").Value

        Dim newFoodInstrumentId As Integer? = Nothing
        ' The new serial number is drawn before the SQL runs and is returned even when nothing
        ' gets duplicated.
        Dim newSerialNumber As Decimal = Me.GetNextSerialNumber(1)
        Using db = New FoodContext(Me.DataService)

            ' {2} is the creation status given to the new instrument (1) and {3} is the number of
            ' expiry days. A setting of 30, for example, puts the expiration 30 days after the
            ' last use date.
            sql = String.Format(sql, SerialNumber.ToString("0"), newSerialNumber.ToString("0"), 1, SystemConfiguration.Current.FIExpiresafterDays, DataService.LoggedInUserID)
            ' Holds the new instrument id, or nothing when the serial number matched no instrument
            ' or void transaction. Only a value triggers the participation update below.
            newFoodInstrumentId = db.ExecuteScalar(Of Integer?)(sql)

            db.SaveChanges()

        End Using

        If newFoodInstrumentId.HasValue Then

            ' Update participation summary information
            Dim participationRequest As EBTUpdateParticipationRequest = New EBTUpdateParticipationRequest({newFoodInstrumentId.Value}, IndividualIDs, IsDelayedParticipation)
            ' The new instrument's participation is built for the caller's individuals, delayed or
            ' not as requested; a Nothing delayed flag is passed on unchanged.
            UpdateFoodInstrumentParticipation(participationRequest)

        End If

        ' Both values come back even when nothing was created. A caller can tell an unmatched
        ' serial (no id) from success while still seeing the serial that was drawn.
        Return New Tuple(Of Integer?, Decimal)(newFoodInstrumentId, newSerialNumber)

    End Function

    ''' <summary>
    ''' Base function to determine the default void reason
    ''' </summary>
    ''' <returns>The VoidReasonID selected</returns>
    Public Function DetermineDefaultVoidReasonID() As Integer

        ' Falls back to reason id 1 when no active void reason is configured.
        Dim VoidReasonID As Integer = 1
        ' Active reasons only, ordered by DisplayOrder; an unset IsActive counts as inactive.
        Dim VoidReasons = (From _Reason In Configuration.Current.VoidReasons Where _Reason.IsActive.GetValueOrDefault() Order By _Reason.DisplayOrder Select _Reason).ToList()
        If VoidReasons IsNot Nothing And VoidReasons.Count > 0 Then
            ' The first active reason by display order is the default unless the next check finds
            ' a return reason.
            VoidReasonID = VoidReasons.First().ID
            ' LastIndexOf returns -1 when the text is absent, so >= 0 means the name contains
            ' Return anywhere, matched case-sensitively. Example: active reasons Lost (id 7, order
            ' 1) and Returned (id 9, order 2) give 9.
            Dim foundVoidReason = (From _Reason In VoidReasons Where _Reason.Name.LastIndexOf("Return") >= 0 Select _Reason.ID).FirstOrDefault()
            ' FirstOrDefault gives 0 when no name matches, so only a positive id replaces the
            ' default.
            If foundVoidReason > 0 Then
                VoidReasonID = foundVoidReason
            End If
        End If
        Return VoidReasonID
    End Function

    ''' <summary>
    ''' Based on the VoidReasonID set the StatusID to either Voided or ReturnCanceled
    ''' </summary>
    ''' <param name="VoidReasonID">The selected VoidReasonID</param>
    ''' <returns>The VoidStatusID to use</returns>
    Public Function DetermineVoidStatusIDGivenVoidReasonID(VoidReasonID As Integer) As Integer
        Dim VoidStatusID As Integer
        ' Looks the reason up in configuration whether or not it is active.
        Dim VoidReason As Lookup.FIVoidReason = (From _Reason In Configuration.Current.VoidReasons Where _Reason.ID = VoidReasonID).FirstOrDefault()
        ' Status 4 applies when the reason exists and says the instrument is in hand. An unknown
        ' reason id, or a reason not in hand, gives 5.
        If VoidReason IsNot Nothing AndAlso VoidReason.IsFoodInstrumentInHand Then
            VoidStatusID = 4
        Else
            VoidStatusID = 5
        End If
        Return VoidStatusID
    End Function

    ''' <summary>
    ''' Base function to void farmers market food instruments based on a list of food instrument ids or a list of decimales (SerialNumber)
    ''' </summary>
    ''' <param name="VoidReasonID">The VoidReasonID to void the food instruments with</param>
    ''' <param name="VoidDate">The date to void the information with</param>
    ''' <param name="FoodInstrumentIDs">The list of food instrument ids to void</param>
    ''' <param name="SerialNumbers">The list of serial numbers to void</param>
    ''' <returns>Returns a list if integers that are the ids of voided food instruments</returns>
    Public Function VoidFMFoodInstrumentsBase(VoidReasonID As Integer?, VoidDate As Date, FoodInstrumentIDs As List(Of Integer), SerialNumbers As List(Of Decimal)) As List(Of Integer)
        ' The result holds the ids written to FarmersMarketFoodInstrumentVoid, updated and
        ' inserted alike, rather than instrument ids. It stays empty when both inputs are empty.
        Dim VoidedFoodInstrumentIDs As List(Of Integer) = New List(Of Integer)
        ' Either list may drive the void. When both are given the id list wins, because only it is
        ' formatted below and the SQL tests the id parameter first.
        If (Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0) OrElse (Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0) Then
            ' Builds the set of farmers market instrument ids, from the id list or by serial
            ' number, and sets each instrument's status. It then updates any existing void row
            ' with the reason and date and inserts void rows only for instruments that still lack
            ' one. Example: three instruments, one already voided: the update touches one row, 1 <
            ' 3 triggers two inserts, and three void ids are returned. Unknown serial numbers
            ' simply find no instrument.
            Dim sql = New XCData("
 	            DECLARE @pFoodInstrumentIDs VARCHAR(MAX) = '{0}'
				DECLARE @pSerialNumbers VARCHAR(MAX) = '{1}'
	            DECLARE @VoidStatusID INT = {2}
	            DECLARE @VoidReasonID INT = {3}
                DECLARE @VoidDate DATE = CAST('{4}' AS DATE)
	            DECLARE @UserID INT = {5}

	            DECLARE @Now DATETIME = GETDATE()

				DECLARE @FoodInstrumentIDs TABLE (FoodInstrumentID INT PRIMARY KEY (FoodInstrumentID))

				IF @pFoodInstrumentIDs IS NOT NULL AND DATALENGTH(@pFoodInstrumentIDs) > 0
				BEGIN
					-- Parse Food Instrument IDs
					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	DISTINCT
							CAST(R.String AS INT)
					FROM	dbo.SplitText(@pFoodInstrumentIDs, ',') R
				END
				ELSE IF @pSerialNumbers IS NOT NULL AND DATALENGTH(@pSerialNumbers) > 0 
				BEGIN
					DECLARE @SerialNumbers TABLE (SerialNumber DECIMAL PRIMARY KEY (SerialNumber))

					INSERT	@SerialNumbers
					SELECT	DISTINCT
							CAST(R.String AS DECIMAL)
					FROM	dbo.SplitText(@pSerialNumbers, ',') R

					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	FoodInstrumentID = FI.ID
					FROM	@SerialNumbers S
							JOIN FarmersMarketFoodInstrument FI ON FI.SerialNumber = S.SerialNumber
				
				END

				DECLARE @FoodInstrumentsCount INT = (SELECT COUNT(*) FROM @FoodInstrumentIDs)
				DECLARE @UpdatedFoodInstrumentsCount INT = 0

				DECLARE @FoodInstrumentVoidIDs TABLE (ID INT)

				IF @FoodInstrumentsCount > 0
				BEGIN
					UPDATE	FarmersMarketFoodInstrument
					SET		ctFICreationStatusID = @VoidStatusID,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					FROM	FarmersMarketFoodInstrument FI
							JOIN @FoodInstrumentIDs FIs ON FIs.FoodInstrumentID = FI.ID

					UPDATE	FarmersMarketFoodInstrumentVoid
					SET		ctFIVoidReasonID = @VoidReasonID,
							VoidDate = @VoidDate,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					OUTPUT  inserted.ID INTO @FoodInstrumentVoidIDs (ID)
					FROM	FarmersMarketFoodInstrumentVoid FIV
							JOIN @FoodInstrumentIDs FI ON FI.FoodInstrumentID = FIV.FarmersMarketFoodInstrumentID

					SELECT	@UpdatedFoodInstrumentsCount = @@ROWCOUNT
					
					IF @UpdatedFoodInstrumentsCount < @FoodInstrumentsCount
					BEGIN
						INSERT	FarmersMarketFoodInstrumentVoid (FarmersMarketFoodInstrumentID, ctFIVoidReasonID, VoidDate, CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID)
						OUTPUT  inserted.ID INTO @FoodInstrumentVoidIDs (ID)
						SELECT	FI.FoodInstrumentID, @VoidReasonID, @VoidDate, @Now, @UserID, @Now, @UserID
						FROM	@FoodInstrumentIDs FI
								LEFT JOIN FarmersMarketFoodInstrumentVoid FIV ON FIV.FarmersMarketFoodInstrumentID = FI.FoodInstrumentID
						WHERE	FIV.ID IS NULL
					END
				END

				SELECT ID FROM @FoodInstrumentVoidIDs   
                ").Value

            Dim formattedFoodInstrumentIDs As String = String.Empty
            Dim formattedSerialNumbers As String = String.Empty
            ' The VB If operator evaluates DetermineDefaultVoidReasonID only when no reason was
            ' passed in.
            Dim formattedVoidReasonID As Integer = If(VoidReasonID, DetermineDefaultVoidReasonID())
            ' The void status always follows the final reason, so a caller cannot choose status
            ' and reason separately.
            Dim formattedVoidStatusID As Integer = DetermineVoidStatusIDGivenVoidReasonID(formattedVoidReasonID)
            ' The SQL CASTs this month-first text back to DATE.
            Dim formattedVoidDate As String = VoidDate.ToString("MM/dd/yyyy")

            If Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0 Then
                ' Ids are joined with commas for dbo.SplitText; [12, 15], for example, becomes
                ' "12,15". Serial numbers use the whole-number format so they split and CAST back
                ' to DECIMAL cleanly.
                formattedFoodInstrumentIDs = String.Join(",", FoodInstrumentIDs.Select(Function(id) id))
            ElseIf Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0 Then
                formattedSerialNumbers = String.Join(",", SerialNumbers.Select(Function(s) s.ToString("0")))
            End If

            Using db = New FoodContext(Me.DataService)
                ' Placeholders in order: ids, serials, status, reason, date, user. Only one of the
                ' first two carries content, and the SQL branches on which one does.
                VoidedFoodInstrumentIDs = db.ExecuteSQLQuery(Of Integer)(String.Format(sql, formattedFoodInstrumentIDs, formattedSerialNumbers, formattedVoidStatusID, formattedVoidReasonID, formattedVoidDate, AppUser.LoggedInUserID))
                db.SaveChanges()
            End Using

        End If

        Return VoidedFoodInstrumentIDs

    End Function

    ''' <summary>
    ''' Base function to void food instrument participation based on a list of food instrument ids or a list of decimales (SerialNumber)
    ''' </summary>
    ''' <param name="FoodInstrumentIDs">The list of food instrument ids to void</param>
    ''' <param name="SerialNumbers">The list of serial numbers to void</param>
    Public Sub VoidFMFoodInstrumentParticipationBase(FoodInstrumentIDs As List(Of Integer), SerialNumbers As List(Of Decimal))
        ' Withdraws farmers market participation for the given instruments. It collects
        ' participation and delayed-signature participation linked to them and drops any still
        ' linked to an instrument with no FarmersMarketFoodInstrumentVoid row. The rest are marked
        ' IsDeleted = 1. Example: participation linked to X, which has a void row, and Y, which
        ' has none, is kept; once Y is also voided, a later call deletes it. Void rows must exist
        ' first, so callers void the instruments before calling this.
        If (Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0) OrElse (Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0) Then
            Dim sql = New XCData("
                DECLARE @pFoodInstrumentIDs VARCHAR(MAX) = '{0}'
				DECLARE @pSerialNumbers VARCHAR(MAX) = '{1}'
                DECLARE @UserID INT = {2}
                DECLARE @Now DATETIME = GETDATE()

				DECLARE @FoodInstrumentIDs TABLE (FoodInstrumentID INT PRIMARY KEY (FoodInstrumentID))
				IF @pFoodInstrumentIDs IS NOT NULL AND DATALENGTH(@pFoodInstrumentIDs) > 0
				BEGIN
					-- Parse Food Instrument IDs
					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	DISTINCT
							CAST(R.String AS INT)
					FROM	dbo.SplitText(@pFoodInstrumentIDs, ',') R
				END
				ELSE IF @pSerialNumbers IS NOT NULL AND DATALENGTH(@pSerialNumbers) > 0 
				BEGIN
					--NOTE FM EBT does not void transactions, only Farmers Market Food Instruments so there
					--is not a corresponding EVTVoidTransaction table

					DECLARE @SerialNumbers TABLE (SerialNumber DECIMAL PRIMARY KEY (SerialNumber))

					INSERT	@SerialNumbers
					SELECT	DISTINCT
							CAST(R.String AS DECIMAL)
					FROM	dbo.SplitText(@pSerialNumbers, ',') R

					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	FoodInstrumentID = FI.ID
					FROM	@SerialNumbers S
							JOIN FarmersMarketFoodInstrument FI ON FI.SerialNumber = S.SerialNumber

				END

                -- Get the participation records associated to the serial numbers
                DECLARE @FarmersMarketParticipation TABLE (ParticipationID INT, FoodInstrumentID INT, ctFICreationStatusID INT, PRIMARY KEY (ParticipationID, FoodInstrumentID, ctFICreationStatusID))

                INSERT	@FarmersMarketParticipation (ParticipationID, FoodInstrumentID, ctFICreationStatusID)
                SELECT	PtoFI.FarmersMarketParticipationID, PtoFI.FarmersMarketFoodInstrumentID, FI.ctFICreationStatusID
                FROM	@FoodInstrumentIDs FIIDs
		                JOIN FarmersMarketFoodInstrument FI ON FI.ID = FIIDs.FoodInstrumentID
		                JOIN FarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI ON PtoFI.FarmersMarketFoodInstrumentID = FI.ID
                UNION
                SELECT	PtoFI.FarmersMarketParticipationID, PtoFI.FarmersMarketFoodInstrumentID, FI.ctFICreationStatusID
                FROM	@FoodInstrumentIDs FIIDs
		                JOIN FarmersMarketFoodInstrument FI ON FI.ID = FIIDs.FoodInstrumentID
		                JOIN DelayedSignatureFarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI ON PtoFI.FarmersMarketFoodInstrumentID = FI.ID
                WHERE	PtoFI.FarmersMarketParticipationID IS NOT NULL	

                -- Get the delayed signature participation records associated to the serial numbers
                DECLARE @FoodInstrumentDelayedParticipation TABLE (DelayedSignatureParticipationID INT, FoodInstrumentID INT, ctFICreationStatusID INT, PRIMARY KEY (DelayedSignatureParticipationID, FoodInstrumentID, ctFICreationStatusID))

                INSERT	@FoodInstrumentDelayedParticipation (DelayedSignatureParticipationID, FoodInstrumentID, ctFICreationStatusID)
                SELECT	PtoFI.DelayedSignatureFarmersMarketParticipationID, PtoFI.FarmersMarketFoodInstrumentID, FI.ctFICreationStatusID
                FROM	@FoodInstrumentIDs FIIDs
		                JOIN FarmersMarketFoodInstrument FI ON FI.ID = FIIDs.FoodInstrumentID
		                JOIN DelayedSignatureFarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI ON PtoFI.FarmersMarketFoodInstrumentID = FI.ID
                WHERE	PtoFI.DelayedSignatureFarmersMarketParticipationID IS NOT NULL

                -- Get the participation records that need to be marked as deleted
                DECLARE @ParticipationIDs TABLE (ParticipationID INT PRIMARY KEY (ParticipationID))

                INSERT	@ParticipationIDs (ParticipationID)
                SELECT	DISTINCT
		                P.ParticipationID
                FROM	@FarmersMarketParticipation P

                -- Remove the participation records still associated to non voided food instruments
				DECLARE @ParticipationIDsToDelete TABLE (RowID INT IDENTITY(1, 1), ParticipationID INT)

				INSERT	@ParticipationIDsToDelete (ParticipationID)
				SELECT	P.ParticipationID
				FROM	@ParticipationIDs P
						JOIN FarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI ON PtoFI.FarmersMarketParticipationID = P.ParticipationID
						LEFT JOIN FarmersMarketFoodInstrumentVoid FIV ON FIV.FarmersMarketFoodInstrumentID = PtoFI.FarmersMarketFoodInstrumentID
				WHERE	FIV.ID IS NULL
				UNION ALL
				SELECT	P.ParticipationID
				FROM	@ParticipationIDs P
						JOIN DelayedSignatureFarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI ON PtoFI.FarmersMarketParticipationID = P.ParticipationID
						LEFT JOIN FarmersMarketFoodInstrumentVoid FIV ON FIV.FarmersMarketFoodInstrumentID = PtoFI.FarmersMarketFoodInstrumentID
				WHERE	FIV.ID IS NULL

				DELETE	@ParticipationIDs
				FROM	@ParticipationIDs P
						CROSS APPLY (
							SELECT	TOP 1
									P1.ParticipationID
							FROM	@ParticipationIDsToDelete P1
							WHERE	P1.ParticipationID = P.ParticipationID
							ORDER BY RowID ASC
						) P1

                -- Get the delayed signature participation records that need to be marked as deleted
                DECLARE @DelayedSignatureParticipationIDs TABLE (DelayedSignatureParticipationID INT PRIMARY KEY (DelayedSignatureParticipationID))

                INSERT	@DelayedSignatureParticipationIDs (DelayedSignatureParticipationID)
                SELECT	DISTINCT
		                P.DelayedSignatureParticipationID
                FROM	@FoodInstrumentDelayedParticipation P

                -- Remove the delayed signature participation records still associated to non voided food instruments
				DECLARE @DelayedSignatureParticipationIDsToDelete TABLE (RowID INT IDENTITY(1, 1), DelayedSignatureParticipationID INT)

				INSERT	@DelayedSignatureParticipationIDsToDelete (DelayedSignatureParticipationID)
				SELECT	P.DelayedSignatureParticipationID
				FROM	@DelayedSignatureParticipationIDs P
						JOIN DelayedSignatureFarmersMarketParticipationToFarmersMarketFoodInstrument PtoFI ON PtoFI.DelayedSignatureFarmersMarketParticipationID = P.DelayedSignatureParticipationID
						LEFT JOIN FarmersMarketFoodInstrumentVoid FIV ON FIV.FarmersMarketFoodInstrumentID = PtoFI.FarmersMarketFoodInstrumentID
				WHERE	FIV.ID IS NULL

				DELETE	@DelayedSignatureParticipationIDs
				FROM	@DelayedSignatureParticipationIDs P
						CROSS APPLY (
							SELECT	TOP 1
									P1.DelayedSignatureParticipationID
							FROM	@DelayedSignatureParticipationIDsToDelete P1
							WHERE	P1.DelayedSignatureParticipationID = P.DelayedSignatureParticipationID
							ORDER BY RowID ASC
						) P1

                -- Mark the participation records as deleted
				IF EXISTS (SELECT 1 FROM @ParticipationIDs)
				BEGIN
					UPDATE	FarmersMarketParticipation
					SET		IsDeleted = 1,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					FROM	FarmersMarketParticipation P
							JOIN @ParticipationIDs P1 ON P1.ParticipationID = P.ID
					WHERE	P.IsDeleted = 0
				END

                -- Mark the delayed signature participation records as deleted
				IF EXISTS (SELECT 1 FROM @DelayedSignatureParticipationIDs)
				BEGIN
					UPDATE	DelayedSignatureFarmersMarketParticipation
					SET		IsDeleted = 1,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					FROM	DelayedSignatureFarmersMarketParticipation P
							JOIN @DelayedSignatureParticipationIDs P1 ON P1.DelayedSignatureParticipationID = P.ID
					WHERE	P.IsDeleted = 0
				END
                ").Value

            Dim formattedFoodInstrumentIDs As String = String.Empty
            Dim formattedSerialNumbers As String = String.Empty

            ' Same input convention as VoidFMFoodInstrumentsBase: the id list first, else
            ' whole-number serial numbers, each comma-joined.
            If Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0 Then
                formattedFoodInstrumentIDs = String.Join(",", FoodInstrumentIDs.Select(Function(id) id))
            ElseIf Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0 Then
                formattedSerialNumbers = String.Join(",", SerialNumbers.Select(Function(s) s.ToString("0")))
            End If

            Using db = New FoodContext(Me.DataService)
                ' Three placeholders: ids, serials, and the user from AppUser.
                db.ExecuteNonQuery(String.Format(sql, formattedFoodInstrumentIDs, formattedSerialNumbers, AppUser.LoggedInUserID))
                db.SaveChanges()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Base function to void food instruments based on a list of food instrument ids or a list of decimales (SerialNumber)
    ''' </summary>
    ''' <param name="VoidReasonID">The VoidReasonID to void the food instruments with</param>
    ''' <param name="VoidDate">The date to void the information with</param>
    ''' <param name="FoodInstrumentIDs">The list of food instrument ids to void</param>
    ''' <param name="SerialNumbers">The list of serial numbers to void</param>
    ''' <returns></returns>
    Public Function VoidFoodInstrumentsBase(VoidReasonID As Integer?, VoidDate As Date, FoodInstrumentIDs As List(Of Integer), SerialNumbers As List(Of Decimal)) As List(Of Integer)
        ' WIC counterpart of VoidFMFoodInstrumentsBase, returning FoodInstrumentVoid ids. Serial
        ' numbers are matched both as FoodInstrument serials and as EBTVoidTransaction serials, so
        ' a void serial from CreateEBTVoidTransactions reaches its original instrument.
        Dim VoidedFoodInstrumentIDs As List(Of Integer) = New List(Of Integer)
        If (Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0) OrElse (Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0) Then
            ' Same three steps as the FM version over FoodInstrument and FoodInstrumentVoid: set
            ' status, update existing void rows, insert missing ones. The UNION leaves a single id
            ' when an instrument is found both by its own serial and through a void serial.
            Dim sql = New XCData("
 	            DECLARE @pFoodInstrumentIDs VARCHAR(MAX) = '{0}'
				DECLARE @pSerialNumbers VARCHAR(MAX) = '{1}'
	            DECLARE @VoidStatusID INT = {2}
	            DECLARE @VoidReasonID INT = {3}
                DECLARE @VoidDate DATE = CAST('{4}' AS DATE)
	            DECLARE @UserID INT = {5}

	            DECLARE @Now DATETIME = GETDATE()

				DECLARE @FoodInstrumentIDs TABLE (FoodInstrumentID INT PRIMARY KEY (FoodInstrumentID))

				IF @pFoodInstrumentIDs IS NOT NULL AND DATALENGTH(@pFoodInstrumentIDs) > 0
				BEGIN
					-- Parse Food Instrument IDs
					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	DISTINCT
							CAST(R.String AS INT)
					FROM	dbo.SplitText(@pFoodInstrumentIDs, ',') R
				END
				ELSE IF @pSerialNumbers IS NOT NULL AND DATALENGTH(@pSerialNumbers) > 0 
				BEGIN
					DECLARE @SerialNumbers TABLE (SerialNumber DECIMAL PRIMARY KEY (SerialNumber))

					INSERT	@SerialNumbers
					SELECT	DISTINCT
							CAST(R.String AS DECIMAL)
					FROM	dbo.SplitText(@pSerialNumbers, ',') R

					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	FoodInstrumentID = FI.ID
					FROM	@SerialNumbers S
							JOIN FoodInstrument FI ON FI.SerialNumber = S.SerialNumber
					UNION
					SELECT	EVT.FoodInstrumentId
					FROM	@SerialNumbers S
							JOIN EBTVoidTransaction EVT ON EVT.SerialNumber = S.SerialNumber
					WHERE	EVT.FoodInstrumentId IS NOT NULL
				END

				DECLARE @FoodInstrumentsCount INT = (SELECT COUNT(*) FROM @FoodInstrumentIDs)
				DECLARE @UpdatedFoodInstrumentsCount INT = 0

				DECLARE @FoodInstrumentVoidIDs TABLE (ID INT)

				IF @FoodInstrumentsCount > 0
				BEGIN
					UPDATE	FoodInstrument
					SET		ctFICreationStatusID = @VoidStatusID,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					FROM	FoodInstrument FI
							JOIN @FoodInstrumentIDs FIs ON FIs.FoodInstrumentID = FI.ID

					UPDATE	FoodInstrumentVoid
					SET		ctFIVoidReasonID = @VoidReasonID,
							VoidDate = @VoidDate,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					OUTPUT  inserted.ID INTO @FoodInstrumentVoidIDs (ID)
					FROM	FoodInstrumentVoid FIV
							JOIN @FoodInstrumentIDs FI ON FI.FoodInstrumentID = FIV.FoodInstrumentID

					SELECT	@UpdatedFoodInstrumentsCount = @@ROWCOUNT
					
					IF @UpdatedFoodInstrumentsCount < @FoodInstrumentsCount
					BEGIN
						INSERT	FoodInstrumentVoid (FoodInstrumentID, ctFIVoidReasonID, VoidDate, CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID)
						OUTPUT  inserted.ID INTO @FoodInstrumentVoidIDs (ID)
						SELECT	FI.FoodInstrumentID, @VoidReasonID, @VoidDate, @Now, @UserID, @Now, @UserID
						FROM	@FoodInstrumentIDs FI
								LEFT JOIN FoodInstrumentVoid FIV ON FIV.FoodInstrumentID = FI.FoodInstrumentID
						WHERE	FIV.ID IS NULL
					END
				END

				SELECT ID FROM @FoodInstrumentVoidIDs   
                ").Value

            Dim formattedFoodInstrumentIDs As String = String.Empty
            Dim formattedSerialNumbers As String = String.Empty
            ' The default reason is computed only when none is given, and the status follows from
            ' the final reason. For example, a reason marked in hand yields status 4.
            Dim formattedVoidReasonID As Integer = If(VoidReasonID, DetermineDefaultVoidReasonID())
            Dim formattedVoidStatusID As Integer = DetermineVoidStatusIDGivenVoidReasonID(formattedVoidReasonID)
            Dim formattedVoidDate As String = VoidDate.ToString("MM/dd/yyyy")

            If Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0 Then
                formattedFoodInstrumentIDs = String.Join(",", FoodInstrumentIDs.Select(Function(id) id))
            ElseIf Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0 Then
                ' Whole-number serials are joined with commas; 1001 and 1002, for example, become
                ' "1001,1002".
                formattedSerialNumbers = String.Join(",", SerialNumbers.Select(Function(s) s.ToString("0")))
            End If

            Using db = New FoodContext(Me.DataService)
                VoidedFoodInstrumentIDs = db.ExecuteSQLQuery(Of Integer)(String.Format(sql, formattedFoodInstrumentIDs, formattedSerialNumbers, formattedVoidStatusID, formattedVoidReasonID, formattedVoidDate, AppUser.LoggedInUserID))
                db.SaveChanges()
            End Using

        End If

        Return VoidedFoodInstrumentIDs

    End Function

    ''' <summary>
    ''' Base function to void food instrument participation based on a list of food instrument ids or a list of decimales (SerialNumber)
    ''' </summary>
    ''' <param name="FoodInstrumentIDs">The list of food instrument ids to void</param>
    ''' <param name="SerialNumbers">The list of serial numbers to void</param>
    Public Sub VoidFoodInstrumentParticipationBase(FoodInstrumentIDs As List(Of Integer), SerialNumbers As List(Of Decimal))
        ' WIC participation withdrawal under the same rule as the FM version. Participation still
        ' linked to any instrument without a FoodInstrumentVoid row is kept, and the rest is
        ' soft-deleted.
        If (Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0) OrElse (Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0) Then
            ' Serial numbers resolve through FoodInstrument and EBTVoidTransaction, as in
            ' VoidFoodInstrumentsBase. Regular participation is gathered from both direct and
            ' delayed-signature links, and delayed-signature participation only from delayed
            ' links. Each set is pruned separately before its rows are marked deleted.
            Dim sql = New XCData("
                DECLARE @pFoodInstrumentIDs VARCHAR(MAX) = '{0}'
				DECLARE @pSerialNumbers VARCHAR(MAX) = '{1}'
                DECLARE @UserID INT = {2}
                DECLARE @Now DATETIME = GETDATE()

				DECLARE @FoodInstrumentIDs TABLE (FoodInstrumentID INT PRIMARY KEY (FoodInstrumentID))

				IF @pFoodInstrumentIDs IS NOT NULL AND DATALENGTH(@pFoodInstrumentIDs) > 0
				BEGIN
					-- Parse Food Instrument IDs
					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	DISTINCT
							CAST(R.String AS INT)
					FROM	dbo.SplitText(@pFoodInstrumentIDs, ',') R
				END
				ELSE IF @pSerialNumbers IS NOT NULL AND DATALENGTH(@pSerialNumbers) > 0 
				BEGIN
					DECLARE @SerialNumbers TABLE (SerialNumber DECIMAL PRIMARY KEY (SerialNumber))

					INSERT	@SerialNumbers
					SELECT	DISTINCT
							CAST(R.String AS DECIMAL)
					FROM	dbo.SplitText(@pSerialNumbers, ',') R

					INSERT	@FoodInstrumentIDs (FoodInstrumentID)
					SELECT	FoodInstrumentID = FI.ID
					FROM	@SerialNumbers S
							JOIN FoodInstrument FI ON FI.SerialNumber = S.SerialNumber
					UNION
					SELECT	EVT.FoodInstrumentId
					FROM	@SerialNumbers S
							JOIN EBTVoidTransaction EVT ON EVT.SerialNumber = S.SerialNumber
					WHERE	EVT.FoodInstrumentId IS NOT NULL
				END

                -- Get the participation records associated to the serial numbers
                DECLARE @FoodInstrumentParticipation TABLE (ParticipationID INT, FoodInstrumentID INT, ctFICreationStatusID INT, PRIMARY KEY (ParticipationID, FoodInstrumentID, ctFICreationStatusID))

                INSERT	@FoodInstrumentParticipation (ParticipationID, FoodInstrumentID, ctFICreationStatusID)
                SELECT	PtoFI.ParticipationID, PtoFI.FoodInstrumentID, FI.ctFICreationStatusID
                FROM	@FoodInstrumentIDs FIIDs
		                JOIN FoodInstrument FI ON FI.ID = FIIDs.FoodInstrumentID
		                JOIN ParticipationToFoodInstrument PtoFI ON PtoFI.FoodInstrumentID = FI.ID
                UNION
                SELECT	PtoFI.ParticipationID, PtoFI.FoodInstrumentID, FI.ctFICreationStatusID
                FROM	@FoodInstrumentIDs FIIDs
		                JOIN FoodInstrument FI ON FI.ID = FIIDs.FoodInstrumentID
		                JOIN DelayedSignatureParticipationToFoodInstrument PtoFI ON PtoFI.FoodInstrumentID = FI.ID
                WHERE	PtoFI.ParticipationID IS NOT NULL	

                -- Get the delayed signature participation records associated to the serial numbers
                DECLARE @FoodInstrumentDelayedParticipation TABLE (DelayedSignatureParticipationID INT, FoodInstrumentID INT, ctFICreationStatusID INT, PRIMARY KEY (DelayedSignatureParticipationID, FoodInstrumentID, ctFICreationStatusID))

                INSERT	@FoodInstrumentDelayedParticipation (DelayedSignatureParticipationID, FoodInstrumentID, ctFICreationStatusID)
                SELECT	PtoFI.DelayedSignatureParticipationID, PtoFI.FoodInstrumentID, FI.ctFICreationStatusID
                FROM	@FoodInstrumentIDs FIIDs
		                JOIN FoodInstrument FI ON FI.ID = FIIDs.FoodInstrumentID
		                JOIN DelayedSignatureParticipationToFoodInstrument PtoFI ON PtoFI.FoodInstrumentID = FI.ID
                WHERE	PtoFI.DelayedSignatureParticipationID IS NOT NULL

                -- Get the participation records that need to be marked as deleted
                DECLARE @ParticipationIDs TABLE (ParticipationID INT PRIMARY KEY (ParticipationID))

                INSERT	@ParticipationIDs (ParticipationID)
                SELECT	DISTINCT
		                P.ParticipationID
                FROM	@FoodInstrumentParticipation P

                -- Remove the participation records still associated to non voided food instruments
				DECLARE @ParticipationIDsToDelete TABLE (RowID INT IDENTITY(1, 1), ParticipationID INT)

				INSERT	@ParticipationIDsToDelete (ParticipationID)
				SELECT	P.ParticipationID
				FROM	@ParticipationIDs P
						JOIN ParticipationToFoodInstrument PtoFI ON PtoFI.ParticipationID = P.ParticipationID
						LEFT JOIN FoodInstrumentVoid FIV ON FIV.FoodInstrumentID = PtoFI.FoodInstrumentID
				WHERE	FIV.ID IS NULL
				UNION ALL
				SELECT	P.ParticipationID
				FROM	@ParticipationIDs P
						JOIN DelayedSignatureParticipationToFoodInstrument PtoFI ON PtoFI.ParticipationID = P.ParticipationID
						LEFT JOIN FoodInstrumentVoid FIV ON FIV.FoodInstrumentID = PtoFI.FoodInstrumentID
				WHERE	FIV.ID IS NULL

				DELETE	@ParticipationIDs
				FROM	@ParticipationIDs P
						CROSS APPLY (
							SELECT	TOP 1
									P1.ParticipationID
							FROM	@ParticipationIDsToDelete P1
							WHERE	P1.ParticipationID = P.ParticipationID
							ORDER BY RowID ASC
						) P1

                -- Get the delayed signature participation records that need to be marked as deleted
                DECLARE @DelayedSignatureParticipationIDs TABLE (DelayedSignatureParticipationID INT PRIMARY KEY (DelayedSignatureParticipationID))

                INSERT	@DelayedSignatureParticipationIDs (DelayedSignatureParticipationID)
                SELECT	DISTINCT
		                P.DelayedSignatureParticipationID
                FROM	@FoodInstrumentDelayedParticipation P

                -- Remove the delayed signature participation records still associated to non voided food instruments
				DECLARE @DelayedSignatureParticipationIDsToDelete TABLE (RowID INT IDENTITY(1, 1), DelayedSignatureParticipationID INT)

				INSERT	@DelayedSignatureParticipationIDsToDelete (DelayedSignatureParticipationID)
				SELECT	P.DelayedSignatureParticipationID
				FROM	@DelayedSignatureParticipationIDs P
						JOIN DelayedSignatureParticipationToFoodInstrument PtoFI ON PtoFI.DelayedSignatureParticipationID = P.DelayedSignatureParticipationID
						LEFT JOIN FoodInstrumentVoid FIV ON FIV.FoodInstrumentID = PtoFI.FoodInstrumentID
				WHERE	FIV.ID IS NULL

				DELETE	@DelayedSignatureParticipationIDs
				FROM	@DelayedSignatureParticipationIDs P
						CROSS APPLY (
							SELECT	TOP 1
									P1.DelayedSignatureParticipationID
							FROM	@DelayedSignatureParticipationIDsToDelete P1
							WHERE	P1.DelayedSignatureParticipationID = P.DelayedSignatureParticipationID
							ORDER BY RowID ASC
						) P1

                -- Mark the participation records as deleted
				IF EXISTS (SELECT 1 FROM @ParticipationIDs)
				BEGIN
					UPDATE	Participation
					SET		IsDeleted = 1,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					FROM	Participation P
							JOIN @ParticipationIDs P1 ON P1.ParticipationID = P.ID
					WHERE	P.IsDeleted = 0
				END

                -- Mark the delayed signature participation records as deleted
				IF EXISTS (SELECT 1 FROM @DelayedSignatureParticipationIDs)
				BEGIN
					UPDATE	DelayedSignatureParticipation
					SET		IsDeleted = 1,
							LastModifiedByAppUserID = @UserID,
							LastModifiedDate = @Now
					FROM	DelayedSignatureParticipation P
							JOIN @DelayedSignatureParticipationIDs P1 ON P1.DelayedSignatureParticipationID = P.ID
					WHERE	P.IsDeleted = 0
				END
                ").Value

            Dim formattedFoodInstrumentIDs As String = String.Empty
            Dim formattedSerialNumbers As String = String.Empty

            If Not FoodInstrumentIDs Is Nothing AndAlso FoodInstrumentIDs.Count > 0 Then
                formattedFoodInstrumentIDs = String.Join(",", FoodInstrumentIDs.Select(Function(id) id))
            ElseIf Not SerialNumbers Is Nothing AndAlso SerialNumbers.Count > 0 Then
                formattedSerialNumbers = String.Join(",", SerialNumbers.Select(Function(s) s.ToString("0")))
            End If

            Using db = New FoodContext(Me.DataService)
                ' Three placeholders: ids, serials, and the user from AppUser.
                db.ExecuteNonQuery(String.Format(sql, formattedFoodInstrumentIDs, formattedSerialNumbers, AppUser.LoggedInUserID))
                db.SaveChanges()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Finishes participation that has been delayed. This is used for Food Instruments.
    ''' </summary>
    ''' <param name="SerialNumbers">(optional) The list of food instruments to finalize the participation for (by serial #).</param>
    ''' <param name="IndividualIDs">(optional) The list of individuals to finalize the participation for.</param>
    Public Sub FinalizeParticipation(SerialNumbers As List(Of Decimal), IndividualIDs As List(Of Integer))

        ' Without individuals nothing can be finalized, so the instrument lookup is skipped.
        If IndividualIDs Is Nothing OrElse Not IndividualIDs.Count > 0 Then
            Exit Sub
        End If

        ' Get the food instrument IDs
        Dim foodInstrumentIDs As List(Of Integer) = GetFoodInstrumentIdsFromSerialNumbers(SerialNumbers)

        ' Serial numbers that match no FoodInstrument drop out; if none match, nothing is done.
        If foodInstrumentIDs Is Nothing OrElse Not foodInstrumentIDs.Count > 0 Then
            Exit Sub
        End If

        ' Since IsDelayed = False, all participation must be entered for food instruments.
        Dim participationRequests As List(Of EBTUpdateParticipationRequest) = New List(Of EBTUpdateParticipationRequest)
        ' One request per instrument, each non-delayed, so the participation SQL moves that
        ' instrument from delayed-signature to regular participation for the given individuals.
        ' Example: two instruments and individuals [3, 4] produce two requests, each carrying both
        ' individuals.
        foodInstrumentIDs.ForEach(Sub(FoodInstrumentID)
                                      participationRequests.Add(New EBTUpdateParticipationRequest({FoodInstrumentID}, IndividualIDs, False))
                                  End Sub)

        ' To finalize this, make update participation calls for all participation requests, which will
        '   be non-delayed entries for each food instrument (so regular participation).
        participationRequests.ForEach(Sub(request As EBTUpdateParticipationRequest)
                                          ' Each request runs as its own SQL batch. The returned
                                          ' Tuples are not inspected, so a failure for one
                                          ' instrument does not stop the rest.
                                          Me.UpdateFoodInstrumentParticipation(request)
                                      End Sub)

    End Sub

    ''' <summary>
    ''' Returns the food instruments that were successfully transmitted given a set of Food Instrument Serial Numbers
    ''' </summary>
    ''' <param name="SerialNumbers">List of Food Instrument Serial Numbers</param>
    ''' <param name="UnrecoverableErrorCodeIDs">List of Error codes that prevent transmission</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTransmittedFMSerialNumbers(SerialNumbers As List(Of Decimal), UnrecoverableErrorCodeIDs As List(Of Integer)) As List(Of Decimal)

        Dim formattedSerialNumbers As String = String.Empty
        Dim formattedUnrecoverableErrorCodeIDs As String = String.Empty
        ' Despite its name, this list ends up holding the serial numbers that count as
        ' transmitted.
        Dim failedSerialNumbersList As List(Of Decimal) = New List(Of Decimal)
        ' Returns each given serial number that has a farmers market failure log whose error code
        ' is outside the unrecoverable list. T-SQL scopes a DECLARE to the whole batch, so a table
        ' declared inside a skipped IF still exists, just empty. No serial numbers therefore
        ' returns nothing, and no unrecoverable codes lets every logged serial qualify. A log with
        ' a NULL error code is excluded when the unrecoverable list has entries, since NULL NOT IN
        ' a non-empty list is not true.
        Dim sql = New XCData(" 
					DECLARE @pUnrecoverableErrorCodeIDs VARCHAR(MAX) = '{0}'
					DECLARE @pSerialNumbers VARCHAR(MAX) = '{1}'


					If @pSerialNumbers is not null and Datalength(@pSerialNumbers) > 0
						BEGIN
							DECLARE @SerialNumbers TABLE (SerialNumber DECIMAL PRIMARY KEY (SerialNumber))
							INSERT	@SerialNumbers
							SELECT	DISTINCT
									CAST(R.String AS DECIMAL)
							FROM	dbo.SplitText(@pSerialNumbers, ',') R
						END
					If @pUnrecoverableErrorCodeIDs is not null and Datalength(@pUnrecoverableErrorCodeIDs) > 0
						BEGIN
							DECLARE @UnrecoverableErrorCodeIDs TABLE (ErrorCodeID DECIMAL PRIMARY KEY (ErrorCodeID))
							INSERT	@UnrecoverableErrorCodeIDs
							SELECT	DISTINCT
									CAST(R.String AS DECIMAL)
							FROM	dbo.SplitText(@pUnrecoverableErrorCodeIDs, ',') R
						END

		

					Select Distinct fi.SerialNumber  From FarmersMarketEBTAdjustBenefitsFailureLog log
					Inner Join dbo.FarmersMarketFoodInstrument fi On fi.ID = log.FarmersMarketFoodInstrumentID
					inner join @SerialNumbers serial on fi.SerialNumber = serial.SerialNumber
					Where fi.SerialNumber in (Select SerialNumber from @SerialNumbers) and  log.ctEBTErrorCodeID Not In (Select ErrorCodeID from @UnrecoverableErrorCodeIDs)
				 ").Value

        If SerialNumbers IsNot Nothing AndAlso SerialNumbers.Count > 0 Then
            ' Serial numbers use the default Decimal text here, which the SQL CASTs back to
            ' DECIMAL.
            formattedSerialNumbers = String.Join(",", SerialNumbers.Select(Function(id) id))
        End If

        If UnrecoverableErrorCodeIDs IsNot Nothing AndAlso UnrecoverableErrorCodeIDs.Count > 0 Then
            formattedUnrecoverableErrorCodeIDs = String.Join(",", UnrecoverableErrorCodeIDs.Select(Function(s) s.ToString("0")))
        End If

        Using db = New FoodContext(Me.DataService)
            ' Placeholder {0} takes the error codes and {1} the serial numbers, the reverse of the
            ' method's parameter order.
            failedSerialNumbersList = db.ExecuteSQLQuery(Of Decimal)(String.Format(sql, formattedUnrecoverableErrorCodeIDs, formattedSerialNumbers, AppUser.LoggedInUserID))
        End Using
        Return failedSerialNumbersList
    End Function

    ''' <summary>
    ''' Creates a Farmers Market Food Instrument Void record for the food instrument.  The SerialNumber is the SerialNumber of the food instrument.  
    ''' The VoidSerialNumber is the serial number sent by the webservice as the partial void code.
    ''' </summary>
    ''' <param name="SerialNumber">The serial number of the food instrument to void.</param>
    ''' <param name="VoidSerialNumber">The serial number sent by the web service as the partial void code.</param>
    ''' <returns>The identifier of the new FarmersMarketFoodInstrumentVoid record.</returns>
    Private Function CreateUnduplicatedFarmersMarketEBTVoid(SerialNumber As Decimal, VoidSerialNumber As Decimal) As Integer?

        ' Stays Nothing unless a new void row is created.
        Dim identifier As Integer? = Nothing

        ' Zero or negative serial numbers return Nothing without touching the database.
        If SerialNumber > 0 AndAlso VoidSerialNumber > 0 Then

            ' Inserts a FarmersMarketFoodInstrumentVoid for the instrument with this serial only
            ' when it has none yet. The row is stamped with the successful error code and the
            ' current time. A second call for the same instrument inserts nothing and returns no
            ' id.
            Dim sql = New XCData("
                DECLARE @SerialNumber DECIMAL = {0}
                DECLARE @VoidSerialNumber DECIMAL = {1}
                DECLARE @ctEBTErrorCodeID INT = {2}
                DECLARE @UserID INT = {3}
                DECLARE @Now DATETIME = GETDATE()

                DECLARE @EBTVoidTransactionIDs TABLE (EBTVoidTransactionID INT)

                INSERT	FarmersMarketFoodInstrumentVoid (FarmersMarketFoodInstrumentId, ctEBTErrorCodeID, ErrorDateTime,  CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID)
                OUTPUT	inserted.ID INTO @EBTVoidTransactionIDs (EBTVoidTransactionID)
                SELECT	FI.ID, @ctEBTErrorCodeID, @Now, @Now, @UserID, @Now, @UserID
                FROM	FarmersMarketFoodInstrument FI
		                LEFT JOIN FarmersMarketFoodInstrumentVoid EVT ON EVT.FarmersMarketFoodInstrumentId = FI.ID
                WHERE	FI.SerialNumber = @SerialNumber
                AND		EVT.ID IS NULL

                SELECT	TOP 1 
		                EBTVoidTransactionID 
                FROM	@EBTVoidTransactionIDs
                ").Value

            Using db = New FoodContext(Me.DataService)

                ' Placeholders: serial, void serial, the successful error code id, and
                ' DataService's user.
                identifier = db.ExecuteScalar(Of Integer?)(String.Format(sql, SerialNumber.ToString("0"), VoidSerialNumber.ToString("0"), EBTConfiguration.GetSuccessfulErrorCodeId(), DataService.LoggedInUserID))

                ' Save the updates
                db.SaveChanges()
            End Using

        End If

        Return identifier
    End Function

    ''' <summary>
    ''' Creates an EBT Void Transaction record for the food instrument.  The SerialNumber is the SerialNumber of the food instrument.  
    ''' The VoidSerialNumber is the serial number sent by the webservice as the partial void code.
    ''' </summary>
    ''' <param name="SerialNumber">The serial number of the food instrument to void.</param>
    ''' <param name="VoidSerialNumber">The serial number sent by the web service as the partial void code.</param>
    ''' <returns>The identifier of the new EBTVoidTransaction record.</returns>
    Private Function CreateUnduplicatedEBTVoidTransaction(SerialNumber As Decimal, VoidSerialNumber As Decimal) As Integer?

        ' Stays Nothing unless a new EBTVoidTransaction is created.
        Dim identifier As Integer? = Nothing

        If SerialNumber > 0 AndAlso VoidSerialNumber > 0 Then

            ' Inserts one EBTVoidTransaction that stores the void serial number against the
            ' original instrument, marked not yet communicated. The insert happens only when the
            ' instrument has no void transaction at all. Because of that check, an instrument gets
            ' at most one void transaction through this path, and a repeat call returns no id.
            Dim sql = New XCData("
                DECLARE @SerialNumber DECIMAL = {0}
                DECLARE @VoidSerialNumber DECIMAL = {1}
                DECLARE @ctEBTErrorCodeID INT = {2}
                DECLARE @UserID INT = {3}
                DECLARE @Now DATETIME = GETDATE()

                DECLARE @EBTVoidTransactionIDs TABLE (EBTVoidTransactionID INT)

                INSERT	EBTVoidTransaction (FoodInstrumentId, SerialNumber, ctEBTErrorCodeID, ErrorDateTime, IsSuccessfullyCommunicated, CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID)
                OUTPUT	inserted.ID INTO @EBTVoidTransactionIDs (EBTVoidTransactionID)
                SELECT	FI.ID, @VoidSerialNumber, @ctEBTErrorCodeID, @Now, 0, @Now, @UserID, @Now, @UserID
                FROM	FoodInstrument FI
		                LEFT JOIN EBTVoidTransaction EVT ON EVT.FoodInstrumentId = FI.ID
                WHERE	FI.SerialNumber = @SerialNumber
                AND		EVT.ID IS NULL

                SELECT	TOP 1 
		                EBTVoidTransactionID 
                FROM	@EBTVoidTransactionIDs
                ").Value

            Using db = New FoodContext(Me.DataService)

                ' The successful error code id is stored as the starting code, with ErrorDateTime
                ' set to now and IsSuccessfullyCommunicated 0, until LogEBTAdjustBenefits records
                ' the real outcome.
                identifier = db.ExecuteScalar(Of Integer?)(String.Format(sql, SerialNumber.ToString("0"), VoidSerialNumber.ToString("0"), EBTConfiguration.GetSuccessfulErrorCodeId(), DataService.LoggedInUserID))

                ' Save the updates
                db.SaveChanges()
            End Using

        End If

        Return identifier
    End Function

    ''' <summary>
    ''' Records a void transaction for each serial number. The result lines up by index with
    ''' SerialNumbers: the new void serial number to send to EBT as the debit; 0 for an instrument
    ''' still printing or pending, whose benefits never reached EBT, so it is voided here only; or
    ''' Nothing when no void was made (unknown serial number, instrument already voided, or a void
    ''' transaction already recorded for it).
    ''' </summary>
    Private Function CreateEBTVoidTransactions(SerialNumbers As List(Of Decimal)) As List(Of Decimal?)
        ' One entry per serial number in input order; VoidEBTFoodInstruments relies on this
        ' alignment to map codes back to serial numbers.
        Dim voidCodes As New List(Of Decimal?)
        For Each serialNumber As Decimal In SerialNumbers
            Dim statusID As Integer?
            Using db = New FoodContext(Me.DataService)
                ' Casting to Integer? makes an unknown serial number yield Nothing rather than a
                ' status of 0, so it lands in the no-void case instead of the not-issued case.
                statusID = db.FoodInstruments.Where(Function(fi) fi.SerialNumber = serialNumber).Select(Function(fi) CType(fi.ctFICreationStatusID, Integer?)).FirstOrDefault()
            End Using
            ' Unknown and already-voided instruments get Nothing.
            If Not statusID.HasValue OrElse statusID = Lookup.FICreationStatusEnum.Voided OrElse statusID = Lookup.FICreationStatusEnum.VoidedNotInHand Then
                voidCodes.Add(Nothing)
            ElseIf statusID < Lookup.FICreationStatusEnum.Issued Then
                ' Statuses below Issued never reached EBT, so 0 asks the caller for a local void
                ' only.
                voidCodes.Add(0D)
            Else
                ' A fresh serial number is drawn for each issued instrument. If the instrument
                ' already has a void transaction, the insert returns no id and the entry is
                ' Nothing. Example: serials [A, B], both issued, with B already holding a void
                ' transaction: the result is [new serial, Nothing].
                Dim voidSerialNumber As Decimal = GetNextSerialNumber(1)
                voidCodes.Add(If(CreateUnduplicatedEBTVoidTransaction(serialNumber, voidSerialNumber).HasValue, voidSerialNumber, New Decimal?()))
            End If
        Next
        Return voidCodes
    End Function

    ''' <summary>
    ''' Records a farmers market void for each serial number. FM EBT voids the instrument itself, so
    ''' the entry is the instrument's own serial number, or Nothing when no void was made (unknown
    ''' serial number or instrument already voided).
    ''' </summary>
    Private Function CreateFMEBTVoidTransactions(SerialNumbers As List(Of Decimal)) As List(Of Decimal?)
        ' Each serial number is passed as both the instrument and the void serial, since FM voids
        ' the instrument under its own number. Example: [A, B] where B already has a void row
        ' gives [A, Nothing].
        Return SerialNumbers.Select(Function(s) If(CreateUnduplicatedFarmersMarketEBTVoid(s, s).HasValue, s, New Decimal?())).ToList()
    End Function

    ''' <summary>
    ''' Serial numbers of the given food instruments, or of the farmers market instruments when
    ''' IsFarmersMarket is set. Nothing gives an empty list.
    ''' </summary>
    Public Function GetFoodInstrumentSerialNumbersFromFoodInstrumentIds(FoodInstrumentIds As List(Of Integer), IsFarmersMarket As Boolean) As List(Of Decimal)
        ' A Nothing list returns an empty list before any database work.
        If FoodInstrumentIds Is Nothing Then Return New List(Of Decimal)
        Using db = New FoodContext(Me.DataService)
            If IsFarmersMarket Then
                ' Contains becomes a SQL IN over the ids. Ids without an instrument are dropped,
                ' and no ordering is applied, so results need not follow input order.
                Return db.FarmersMarketFoodInstruments.Where(Function(fi) FoodInstrumentIds.Contains(fi.ID)).Select(Function(fi) fi.SerialNumber).ToList()
            End If
            ' WIC instruments are used when IsFarmersMarket is False.
            Return db.FoodInstruments.Where(Function(fi) FoodInstrumentIds.Contains(fi.ID)).Select(Function(fi) fi.SerialNumber).ToList()
        End Using
    End Function

    ''' <summary>
    ''' IDs of the food instruments with the given serial numbers. Nothing gives an empty list.
    ''' </summary>
    Public Function GetFoodInstrumentIdsFromSerialNumbers(SerialNumbers As List(Of Decimal)) As List(Of Integer)
        ' A Nothing list returns an empty list before any database work.
        If SerialNumbers Is Nothing Then Return New List(Of Integer)
        Using db = New FoodContext(Me.DataService)
            ' Unknown serial numbers are dropped, and no ordering is applied to the ids returned.
            Return db.FoodInstruments.Where(Function(fi) SerialNumbers.Contains(fi.SerialNumber)).Select(Function(fi) fi.ID).ToList()
        End Using
    End Function

#End Region

End Class
