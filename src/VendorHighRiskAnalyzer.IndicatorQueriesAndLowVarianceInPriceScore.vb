' Builds per-vendor risk indicator rows and applies the low-variance-in-price score to vendors.
' Each query method first normalizes the date range with FixStartDate/FixEndDate and the
' instrument type list with FixFITypes. It then fills the {n} placeholders of a multi-line SQL
' batch with String.Format and runs the batch through dbo.ExecuteSQLQuery. Each query returns
' FoodInstrumentSummary rows keyed by VendorID, carrying a Part amount, a Weight count, or both.
' GetRandomlySelectedVendors works only in memory, and CalculateLowVarianceInPriceScore writes
' scores back onto the vendor objects it is given.
Imports Tormevo.Utilities.Extensions
Imports Tormevo.Utilities.Functions
Imports System.Xml.Linq

Partial Public NotInheritable Class VendorHighRiskAnalyzer


    Private Shared Function GetRedeemedPriceHigherThanListPrice(
        dbo As FoodContext,
        StartDate As Date?,
        EndDate As Date?,
        FITypes As List(Of Integer)
        ) As IEnumerable(Of FoodInstrumentSummary)
        Dim sd As Date = FixStartDate(StartDate, False)
        Dim ed As Date = FixEndDate(EndDate, False)
        Dim FITypesString = FixFITypes(FITypes)

        ' For each instrument, the survey used is the highest-ID survey of its vendor whose
        ' effective/expiration window covers the paid date. Each subcategory is priced at its
        ' highest UPC survey price, times quantity, with quantity divided by
        ' ReconstitutedFluidOunces when that is positive. Example: price 3.00, quantity 24, 12
        ' ounces gives 6.00; a paid amount of 7.50 then adds 1.50 to Part and 1 to Weight.
        ' Instruments paid at or below the survey cost are excluded, not counted as zero.
        Dim query As String = New XCData(
                    "
			DECLARE	@D1A TABLE
			(
				ID INT, FoodInstrumentTypeID INT, PSID INT
				PRIMARY KEY (ID, FoodInstrumentTypeID, PSID)
			)
	
			INSERT	@D1A
					(ID, PSID, FoodInstrumentTypeID)
			SELECT	FI.ID, PSID = MAX(PS.ID), MIN(FI.FoodInstrumentTypeID)
			FROM	FoodInstrument FI
					JOIN PriceSurvey PS ON PS.VendorID = FI.VendorID 
			WHERE	'{0}' <= FI.PaidDate
			AND		FI.PaidDate <= '{1}' 
			AND		FI.VendorID IS NOT NULL
			AND		FI.FoodInstrumentTypeID IN ({2})
			AND		(PS.EffectiveDate IS NULL OR PS.EffectiveDate <= FI.PaidDate) 
			AND		(PS.ExpirationDate IS NULL OR FI.PaidDate <= PS.ExpirationDate)
			AND		FI.ManualTemplateID IS NULL
			GROUP BY FI.ID	
			OPTION (OPTIMIZE FOR UNKNOWN)
	
			DECLARE @D1B TABLE
			(
				ID INT
				PRIMARY KEY (ID)
			)
	
			INSERT	@D1B 
			SELECT	DISTINCT 
					PSID
			FROM	@D1A
	
			DECLARE @D1C TABLE
			(	
				ID INT, FoodInstrumentTypeID INT, PriceSurveyAmount NUMERIC(10, 2),
				PRIMARY KEY (ID, FoodInstrumentTypeID, PriceSurveyAmount)
			)
	
			INSERT	@D1C
			SELECT	PS.ID, 
					FITD.FoodInstrumentTypeID,
					SUM(PS.SurveyPrice * CASE WHEN FSC.ReconstitutedFluidOunces > 0 THEN FITD.Quantity / FSC.ReconstitutedFluidOunces ELSE FITD.Quantity END)
			FROM	(
						SELECT	PS.ID, 
								UPC.FoodSubCategoryID, 
								SurveyPrice = MAX(PSUPC.SurveyPrice)
						FROM	@D1B PS
								JOIN PriceSurveyUPC PSUPC ON PSUPC.PriceSurveyID = PS.ID
								JOIN UPC ON UPC.ID = PSUPC.UPCID
						GROUP BY PS.ID, UPC.FoodSubCategoryID
					) PS
					JOIN FoodInstrumentTypeDetail FITD ON FITD.FoodSubCategoryID = PS.FoodSubCategoryID
					JOIN FoodSubCategory FSC ON FSC.ID = PS.FoodSubCategoryID
			GROUP BY PS.ID, FITD.FoodInstrumentTypeID
			OPTION (OPTIMIZE FOR UNKNOWN)

			DECLARE @D1D TABLE
			(
				VendorID INT, Part FLOAT, Weight FLOAT
			)

			INSERT	@D1D
			SELECT	VendorID = CAST(FI.VendorID AS INT), 
					Part = SUM(CAST(FI.PaidAmount AS NUMERIC(10, 2)) - CAST(PS.PriceSurveyAmount AS NUMERIC(10, 2))),
					Weight = CAST(COUNT(*) AS FLOAT)
			FROM	@D1A FIPS
					JOIN FOODINSTRUMENT FI ON FI.ID = FIPS.ID
					JOIN @D1C PS ON PS.ID = FIPS.PSID AND PS.FoodInstrumentTypeID = FIPS.FoodInstrumentTypeID
			WHERE	FI.PaidAmount > PS.PriceSurveyAmount 
			GROUP BY FI.VendorID
			ORDER BY FI.VendorID
			OPTION (OPTIMIZE FOR UNKNOWN)

			DECLARE	@D1E TABLE
			(
				ID INT, PSID INT
				PRIMARY KEY (ID, PSID)
			)
			
			INSERT	@D1E
					(ID, PSID)
			SELECT	FI.ID, PSID = MAX(PS.ID)
			FROM	FoodInstrument FI
					JOIN PriceSurvey PS ON PS.VendorID = FI.VendorID 
			WHERE	'{0}' <= FI.PaidDate
			AND		FI.PaidDate <= '{1}' 
			AND		FI.VendorID IS NOT NULL
			AND		FI.FoodInstrumentTypeID IN ({2})
			AND		(PS.EffectiveDate IS NULL OR PS.EffectiveDate <= FI.PaidDate) 
			AND		(PS.ExpirationDate IS NULL OR FI.PaidDate <= PS.ExpirationDate)
			AND		FI.ManualTemplateID IS NOT NULL
			GROUP BY FI.ID	
			OPTION (OPTIMIZE FOR UNKNOWN)
	
			DECLARE @D1F TABLE
			(	
				ID INT, PriceSurveyAmount NUMERIC(10, 2),
				PRIMARY KEY (ID, PriceSurveyAmount)
			)
	
			INSERT	@D1F
			SELECT	PS.ID, 
					SUM(PS.SurveyPrice * CASE WHEN FSC.ReconstitutedFluidOunces > 0 THEN FITD.Quantity / FSC.ReconstitutedFluidOunces ELSE FITD.Quantity END)
			FROM	(
						SELECT	PS.ID, 
								UPC.FoodSubCategoryID, 
								SurveyPrice = MAX(PSUPC.SurveyPrice)
						FROM	@D1E PS
								JOIN PriceSurveyUPC PSUPC ON PSUPC.PriceSurveyID = PS.PSID
								JOIN UPC ON UPC.ID = PSUPC.UPCID
						GROUP BY PS.ID, UPC.FoodSubCategoryID
					) PS
					JOIN FoodInstrumentDetail FITD ON FITD.FoodSubCategoryID = PS.FoodSubCategoryID AND FITD.FoodInstrumentID = PS.ID
					JOIN FoodSubCategory FSC ON FSC.ID = PS.FoodSubCategoryID
			GROUP BY PS.ID
			OPTION (OPTIMIZE FOR UNKNOWN)

			INSERT	@D1D
			SELECT	VendorID = CAST(FI.VendorID AS INT), 
					Part = SUM(CAST(FI.PaidAmount AS NUMERIC(10, 2)) - CAST(FIPS.PriceSurveyAmount AS NUMERIC(10, 2))),
					Weight = CAST(COUNT(*) AS FLOAT)
			FROM	@D1F FIPS
					JOIN FOODINSTRUMENT FI ON FI.ID = FIPS.ID
			WHERE	FI.PaidAmount > FIPS.PriceSurveyAmount 
			GROUP BY FI.VendorID
			ORDER BY FI.VendorID
			OPTION (OPTIMIZE FOR UNKNOWN)
			
			SELECT	FI.VendorID, Part = SUM(FI.Part), Weight = SUM(FI.Weight)
			FROM	@D1D FI
			GROUP BY FI.VendorID
			ORDER BY FI.VendorID
			").Value

        ' {0} and {1} are the formatted start and end dates and {2} is the comma-ready type list;
        ' the values are spliced straight into the SQL text, not passed as parameters.
        query = String.Format(query, sd.ToString(DateInputFormat), ed.ToString(DateInputFormat), FITypesString)

        ' The selected column names VendorID, Part and Weight match the FoodInstrumentSummary
        ' members used elsewhere in this file.
        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(query, Nothing)

    End Function

    ''' <summary>
    ''' Sums paid amounts per vendor for instruments whose family's most urgent active certification
    ''' has priority level 1. Only Part is selected, so Weight is not set by this query.
    ''' </summary>
    Private Shared Function GetHealthHighRiskRedemption(
        dbo As FoodContext,
        StartDate As Date?,
        EndDate As Date?,
        FITypes As List(Of Integer)
        ) As IEnumerable(Of FoodInstrumentSummary)
        Dim sd As Date = FixStartDate(StartDate, False)
        Dim ed As Date = FixEndDate(EndDate, False)
        Dim FITypesString = FixFITypes(FITypes)

        ' The inner query takes, per instrument, the lowest ctPriorityLevelID among certifications
        ' of any family member that span the paid date. Instruments with no such certification
        ' drop out through the inner joins.
        Dim query As String = New XCData(
                    "
			SELECT	VendorID = CAST(FI.VendorID AS INT), 
					Part = CAST(SUM(FI.PaidAmount) AS FLOAT)
			FROM	(
						SELECT	FI.ID, ctPriorityLevelID = MIN(C.ctPriorityLevelID)
						FROM	FoodInstrument FI
								JOIN Individual I 
									ON I.FamilyID = FI.FamilyID
								JOIN Certification C 
									ON	C.IndividualID = I.ID
									AND C.StartDate <= FI.PaidDate
									AND FI.PaidDate <= C.EndDate
						WHERE	'{0}' <= FI.PaidDate
						AND		FI.PaidDate <= '{1}'
						AND		FI.VendorID IS NOT NULL
						AND		FI.FoodInstrumentTypeID IN ({2})
						GROUP BY FI.ID
					) FIT
					INNER JOIN FoodInstrument FI ON FI.ID = FIT.ID
			WHERE	ctPriorityLevelID = {3}
			GROUP BY FI.VendorID
			").Value

        ' The fourth argument, 1, fills {3} as the priority level that qualifies an instrument.
        query = String.Format(query, sd.ToString(DateInputFormat), ed.ToString(DateInputFormat), FITypesString, 1)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(query, Nothing)

    End Function

    ''' <summary>
    ''' Counts, per vendor, instruments that start a run of three whose next two IDs also have
    ''' serial numbers one and two higher and the same vendor. Runs overlap, so serials 100-103 on
    ''' consecutive IDs count 2. Only the first instrument is filtered by date and type. Null
    ''' vendors never match the equality tests.
    ''' </summary>
    Private Shared Function GetConsecutiveCheckCounts(
        dbo As FoodContext,
        StartDate As Date?,
        EndDate As Date?,
        FITypes As List(Of Integer)
        ) As IEnumerable(Of FoodInstrumentSummary)
        Dim sd As Date = FixStartDate(StartDate, False)
        Dim ed As Date = FixEndDate(EndDate, False)
        Dim FITypesString = FixFITypes(FITypes)

        Dim query As String = New XCData(
                    "
			SELECT	VendorID = CAST(FI.VendorID AS INT), Weight = CAST(COUNT(*) AS FLOAT)
			FROM	FOODINSTRUMENT FI
					JOIN FOODINSTRUMENT FI2 ON FI2.ID = FI.ID+1
					JOIN FOODINSTRUMENT FI3 ON FI3.ID = FI.ID+2
			WHERE	'{0}' <= FI.PaidDate
			AND		FI.PaidDate <= '{1}'
			AND		FI.SerialNumber+1=FI2.SerialNumber
			AND		FI.SerialNumber+2=FI3.SerialNumber
			AND		FI.VendorID = FI2.VendorID
			AND		FI.VendorID = FI3.VendorID
			AND		FI.FoodInstrumentTypeID IN ({2})
			GROUP BY FI.VendorID
			").Value

        query = String.Format(query, sd.ToString(DateInputFormat), ed.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(query, Nothing)

    End Function

    ''' <summary>
    ''' Gives every vendor not under investigation a summary row with Part 0, then randomly raises
    ''' Parts until enough vendors reach the threshold fraction. Vendors already under investigation
    ''' count toward that target.
    ''' </summary>
    Private Shared Function GetRandomlySelectedVendors(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?) As IEnumerable(Of FoodInstrumentSummary)

        Dim result As New List(Of FoodInstrumentSummary)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            result = (From v In Vendors Where Not v.UnderInvestigation Select New FoodInstrumentSummary With {.VendorID = v.VendorID, .Part = 0.0}).ToList
        End If

        ' Threshold is a percentage, so 30 becomes t = 0.3. At 100 or more, the Else branch marks
        ' every candidate with Part 1.0.
        Dim t As Decimal = Threshold.GetValueOrDefault(Zero) / 100.0

        If result IsNot Nothing AndAlso result.Count > 0 Then
            If t < 1 Then
                Dim notChanged = 0
                Dim alreadyChangedCount = (From m In Vendors Where m.UnderInvestigation).Count
                ' The target counts all vendors, including those under investigation. Example: 10
                ' vendors with threshold 30 gives Ceiling(3.0) = 3; with 2 already investigated,
                ' the loop stops once 1 candidate reaches t.
                Dim thresholdCount = CInt(Math.Ceiling((Threshold.GetValueOrDefault(Zero) / 100D) * Vendors.Count))
                If thresholdCount < 0 Then
                    thresholdCount = 0
                ElseIf thresholdCount > Vendors.Count Then
                    thresholdCount = Vendors.Count
                End If
                Dim i = 0

                Dim rng As New Random

                While (notChanged + alreadyChangedCount) < thresholdCount

                    ' NextDouble is below 1, so i falls in 0 to Count-1.
                    i = CInt(Math.Floor(rng.NextDouble() * result.Count))

                    If 0 <= i AndAlso i < result.Count Then
                        ' Only candidates still below t are redrawn, so a vendor that has reached
                        ' t keeps its value and is never counted twice. A redraw that stays below
                        ' t just leaves the vendor eligible for a later pick.
                        If result(i).Part < t Then
                            result(i).Part = rng.NextDouble()
                            If result(i).Part >= t Then
                                notChanged += 1
                            End If
                        End If
                    End If

                End While
            Else
                result.ForEach(Sub(m) m.Part = 1.0)
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' Counts, per vendor, required training events in the date range that were not attended; a
    ''' null Attended counts as missed and a null AttendanceRequired as not required.
    ''' </summary>
    Public Shared Function GetVendorsWithMissedTraining(
        dbo As FoodContext,
        StartDate As Date?,
        EndDate As Date?
        ) As IEnumerable(Of FoodInstrumentSummary)
        Dim sd As Date = FixStartDate(StartDate, False)
        Dim ed As Date = FixEndDate(EndDate, False)

        ' Pulling the end date back to yesterday keeps events scheduled today or later from being
        ' counted as missed.
        If ed >= TormevoDate.Today Then
            ed = TormevoDate.Today.AddDays(-1)
        End If

        Dim query As String = New XCData(
                    "
			SELECT	VendorID = CAST(VT.VendorID AS INT), 
					Weight=CAST(COUNT(*) AS FLOAT)
			FROM	StaffEvent SE
					INNER JOIN VendorTrainingEventHistory VT ON VT.StaffEventID = SE.ID
			WHERE	'{0}' <= SE.ScheduledDate
			AND		SE.Scheduleddate <= '{1}'
			AND		COALESCE(VT.Attended, 0) = 0
			AND		COALESCE(VT.AttendanceRequired, 0) = 1
			GROUP BY VT.VendorID
			").Value

        query = String.Format(query, sd.ToString(DateInputFormat), ed.ToString(DateInputFormat))

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(query, Nothing)

    End Function

    ''' <summary>
    ''' Vendors with no matching key in the summary-derived pairs are left unchanged. Matching
    ''' vendors get a score, and only those that pass ThresholdTest are weighted. The same list is
    ''' returned, with its objects modified in place; a null or empty list is returned as is.
    ''' </summary>
    Public Shared Function CalculateLowVarianceInPriceScore(
        Vendors As List(Of VendorToVendorRiskAnalysis),
        Threshold As Decimal?,
        Weight As Decimal?,
        FoodInstrumentVendorSummary As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            Dim allSelectedVendorsByPart = CalculateLowVarianceInPriceScore(FoodInstrumentVendorSummary)

            'Next assign that original flag value to the weighted original flag...
            Dim result = (From v In Vendors
                          Join d In allSelectedVendorsByPart On v.VendorID Equals d.Key
                          Select Vendor = v, d.Value).ToList

            ' The pair value is scaled to a percentage before rounding, so 0.25 becomes a score of
            ' 25.
            result.ForEach(Sub(m)
                               m.Vendor.LowVarianceInPriceScore = SafeRound(100D * m.Value)
                           End Sub)

            ' ThresholdTest sees both Threshold and Weight, and ApplyWeight runs only on vendors
            ' that pass it.
            Dim selectedVendors = (From v In result Where ThresholdTest(v, Threshold, Weight)).ToList
            selectedVendors.ForEach(Sub(m) ApplyWeight(m.Vendor, Weight))

        End If

        Return Vendors

    End Function

End Class
