''' <summary>
''' Turns the remaining balances on food instruments into saved EBT voids, then passes the resulting
''' serial numbers to the base class for adjust-benefits processing. VoidEBTBalances calls
''' ConvertBalancesToEBTVoids, which calls ConvertBalanceToEBTVoid once per instrument and keeps
''' only the positive serial numbers. Each saved void gets one EBTVoidTransaction whose serial
''' number comes from the GetNextSerialNumber callback given to the constructor.
''' </summary>
Public Class VoidRemainingEBTBenefitsWorkflow
    Inherits EBTAdjustBenefitsWorkflow
    Public Sub New(ByVal svc As IDataService, AdjustBenefitsCallback As Func(Of EBTAdjustBenefitsRequest, EBTResponseMessage), DisconnectedServerID As Integer, GetNextSerialNumberCallback As Func(Of Integer, Integer, Decimal))
        MyBase.New(svc, AdjustBenefitsCallback, DisconnectedServerID, GetNextSerialNumberCallback)
    End Sub

    ''' <summary>
    ''' Returns Nothing if the instrument is missing, the clinic ID is missing or not positive,
    ''' either use date is unset, no detail has a positive quantity, or no void was saved. A Nothing
    ''' ClinicID makes the comparison Nothing, which the If treats as False.
    ''' </summary>
    Private Function ConvertBalanceToEBTVoid(ClinicID As Integer?, FamilyID As Integer?, IndividualID As Integer?, FoodInstrument As FoodInstrument) As Decimal?
        Dim VoidSerialNumber As Decimal? = Nothing
        If FoodInstrument IsNot Nothing AndAlso ClinicID > 0 AndAlso FoodInstrument.FirstUseDate.HasValue AndAlso FoodInstrument.LastUseDate.HasValue Then
            Dim FoodInstrumentDetails As List(Of FoodInstrumentDetail) = If(FoodInstrument.FoodInstrumentDetails, New List(Of FoodInstrumentDetail))
            ' Drops details with zero or negative quantity, then sums the rest per subcategory and
            ' rounds to two decimals away from zero; for example, 0.125 and 0.5 in one subcategory
            ' give 0.625, which rounds to 0.63.
            Dim FoodSubcategoryAggregations As List(Of FoodIssuanceAggregation) = (From fid As FoodInstrumentDetail In FoodInstrumentDetails
                                                                                   Where fid.Quantity > 0
                                                                                   Group By fid.FoodSubcategoryID Into Group
                                                                                   Select New FoodIssuanceAggregation(FoodSubcategory.GetFoodSubcategory(FoodSubcategoryID), System.Math.Round(Group.Sum(Function(g As FoodInstrumentDetail) g.Quantity), 2, System.MidpointRounding.AwayFromZero))).ToList()
            If FoodSubcategoryAggregations.Count > 0 Then
                ' The participation month is chosen from the last use date, not the first.
                Dim ParticipationMonthID As Integer = ParticipationMonth.GetParticipationMonth(FoodInstrument.LastUseDate.Value).ID
                Dim EBTVoid As EBTVoid = Nothing
                ' A positive IndividualID wins even when FamilyID is also set, and it creates a
                ' foster-child void. If both IDs are Nothing or not positive, EBTVoid stays
                ' Nothing.
                If IndividualID > 0 Then
                    EBTVoid = EBTVoid.CreateEBTVoidForFosterChild(IndividualID.Value, ClinicID.Value, FoodInstrument.FirstUseDate.Value, FoodInstrument.LastUseDate.Value, ParticipationMonthID, FoodSubcategoryAggregations)
                    EBTVoid.AddOrUpdate()
                ElseIf FamilyID > 0 Then
                    EBTVoid = EBTVoid.CreateEBTVoid(FamilyID.Value, ClinicID.Value, FoodInstrument.FirstUseDate.Value, FoodInstrument.LastUseDate.Value, ParticipationMonthID, FoodSubcategoryAggregations)
                    EBTVoid.AddOrUpdate()
                End If
                ' Only a saved void (ID > 0) gets a transaction; with neither ID none was made.
                If EBTVoid IsNot Nothing AndAlso EBTVoid.ID > 0 Then
                    ' The transaction starts as not yet communicated and carries the success error
                    ' code.
                    Dim Transaction As New EBTVoidTransaction() With {
                        .ctEBTErrorCodeID = EBTConfiguration.GetSuccessfulErrorCodeId(),
                        .IsSuccessfullyCommunicated = False,
                        .ErrorDateTime = TormevoDateTime.Now(),
                        .EBTVoidID = EBTVoid.ID,
                        .SerialNumber = GetNextSerialNumber(1)
                    }
                    ' The transaction is saved before its serial number is returned, so every
                    ' serial number handed on has a stored transaction behind it.
                    Using db = New FoodContext(Me.DataService)
                        db.EBTVoidTransactions.InsertOrUpdate(Transaction)
                        db.SaveChanges()
                    End Using
                    VoidSerialNumber = Transaction.SerialNumber
                End If
            End If
        End If
        Return VoidSerialNumber
    End Function

    Private Function ConvertBalancesToEBTVoids(ClinicID As Integer?, FamilyID As Integer?, IndividualID As Integer?, FoodInstruments As List(Of FoodInstrument)) As List(Of Decimal)
        Dim VoidSerialNumbers As New List(Of Decimal)
        If FoodInstruments IsNot Nothing AndAlso FoodInstruments.Count > 0 Then
            For Each fi In FoodInstruments
                Dim VoidSerialNumber As Decimal? = ConvertBalanceToEBTVoid(ClinicID, FamilyID, IndividualID, fi)
                ' A Nothing result compares as not greater than zero, so instruments that produced
                ' no void are skipped.
                If VoidSerialNumber > 0 Then
                    VoidSerialNumbers.Add(VoidSerialNumber.Value)
                End If
            Next
        End If
        Return VoidSerialNumbers
    End Function

    Public Function VoidEBTBalances(ClinicID As Integer?, FamilyID As Integer?, IndividualID As Integer?, FoodInstruments As List(Of FoodInstrument)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        Dim VoidSerialNumbers As List(Of Decimal) = ConvertBalancesToEBTVoids(ClinicID, FamilyID, IndividualID, FoodInstruments)
        ' The list is empty when no instrument was voided.
        Return MyBase.ProcessEBTAdjustBenefitsRequests(VoidSerialNumbers)
    End Function

End Class
