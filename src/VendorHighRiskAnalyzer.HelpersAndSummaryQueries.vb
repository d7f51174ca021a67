Imports System.Text
Imports System.Xml.Serialization

Imports Tormevo.Framework
Imports Tormevo.Logging

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    ''' <summary>
    ''' Supports the vendor high-risk analysis with trace timing, date-range normalization and
    ''' queries over food instrument payments. LogStart records the time in the shared StartTime
    ''' field, and LogEnd reads that field unless it is given an override, so a second LogStart
    ''' before the matching LogEnd replaces the start it measures from. Each query first passes its
    ''' dates through FixStartDate and FixEndDate, so a null start has no lower bound and a null end
    ''' has no upper bound. The raw-SQL methods also turn the type list into a comma list with
    ''' FixFITypes. They then fill the {0}, {1} and {2} slots with String.Format and run the text
    ''' through ExecuteSQLQuery as FoodInstrumentSummary rows. GetHighRiskFlags works differently:
    ''' it sets flags on the caller's vendor list in place.
    ''' </summary>
    Private Shared Sub LogStart(logger As ILogger, Waypoint As LogStep)
        Try
            ' Any exception, including one thrown by the logger, is swallowed, so a logging
            ' failure never stops the analysis.
            StartTime = TormevoDateTime.Now
            Dim Message As String = Waypoint.StringValue
            Dim Description As String = Message & ": " & StartTime.ToString(DateInputFormat)
            logger.Log(
                New LogMessage With {.Level = LogLevel.trace, .MethodName = Message, .Context = Message, .Description = Description})
        Catch
            'Do Nothing.
        End Try
    End Sub

    ''' <summary>
    ''' Elapsed time is the tick difference divided by 10,000 ticks per millisecond, so a gap of
    ''' 25,000,000 ticks is reported as 2500 ms. StartTimeOverride lets a caller time a span that
    ''' began before the most recent LogStart.
    ''' </summary>
    Private Shared Sub LogEnd(logger As ILogger, Waypoint As LogStep, Optional StartTimeOverride As Date? = Nothing)
        Try
            ' The two-argument If takes the override when it has a value and otherwise falls back
            ' to the shared StartTime.
            Dim ST As Date = If(StartTimeOverride, StartTime)
            Dim ET As Date = TormevoDateTime.Now
            Dim Message As String = Waypoint.StringValue
            ' 10000R is a Double literal, so the division keeps fractional milliseconds instead of
            ' truncating.
            Dim Description As String = Message & ": " & ET.ToString(DateInputFormat) &
                                        " Elapsed: " & ((ET.Ticks - ST.Ticks) / 10000R).ToString & " ms"
            logger.Log(
                New LogMessage With {.Level = LogLevel.trace, .MethodName = Message, .Context = Message, .Description = Description})
        Catch
            'Do Nothing.
        End Try
    End Sub

    Private Shared Function SafeRound(Value As Decimal?) As Decimal?
        Try
            ' A null input makes .Value throw, which turns into Nothing. Math.Round with no mode
            ' rounds half to even, so 12.345 gives 12.34.
            Return Math.Round(Value.Value, 2)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A null start becomes Date.MinValue, which is the same as having no lower bound; for example,
    ''' 2023-05-10 14:30 becomes 2023-05-10 00:00.
    ''' </summary>
    Private Shared Function FixStartDate(StartDate As Date?, Optional IsYearly As Boolean = False) As Date
        If Not IsYearly Then
            Dim Value As Date = StartDate.GetValueOrDefault(Date.MinValue)
            ' Date.MaxValue as a start is treated like no start. Any time of day is dropped.
            Value = If(Value < Date.MaxValue, Value, Date.MinValue)
            Return Value.Subtract(Value.TimeOfDay)
        Else
            Dim Value As Date = StartDate.GetValueOrDefault(Date.MinValue)
            Value = If(Value < Date.MaxValue, Value, Date.MinValue)
            ' In yearly mode the start moves to January 1 of the previous year. For example,
            ' 2023-05-10 becomes 2022-01-01.
            If Value.Year > Date.MinValue.Year Then
                Value = New Date(Value.Year - 1, 1, 1)
            Else
                ' Year 1 has no previous year, so it stays at 0001-01-01.
                Value = New Date(Value.Year, 1, 1)
            End If
            Return Value.Subtract(Value.TimeOfDay)
        End If
    End Function

    ''' <summary>
    ''' Date.MaxValue.TimeOfDay is 23:59:59.9999999, so 2023-05-10 08:00 becomes 2023-05-10
    ''' 23:59:59.9999999 and a &lt;= comparison takes in the whole day. Unlike yearly mode in
    ''' FixStartDate, the yearly end does not move to another year.
    ''' </summary>
    Private Shared Function FixEndDate(EndDate As Date?, Optional IsYearly As Boolean = False) As Date
        If Not IsYearly Then
            Dim Value As Date = EndDate.GetValueOrDefault(Date.MaxValue)
            ' A null or Date.MinValue end means no end. The result is the last tick of that day.
            Value = If(Value > Date.MinValue, Value, Date.MaxValue)
            Return Value.Subtract(Value.TimeOfDay).Add(Date.MaxValue.TimeOfDay)
        Else
            Dim Value As Date = EndDate.GetValueOrDefault(Date.MaxValue)
            Value = If(Value > Date.MinValue, Value, Date.MaxValue)
            ' In yearly mode the end becomes the last tick of December 31 of the end date's year.
            Return (New Date(Value.Year, 12, 31)).Add(Date.MaxValue.TimeOfDay)
        End If
    End Function

    Private Shared Function FixFITypes(FITypes As List(Of Integer)) As String
        Dim Result As StringBuilder = New StringBuilder
        ' The list [1, 5, 9] becomes "1,5,9" for the SQL IN clause.
        For Each Item In FITypes
            ' The length check puts a comma only between items, so there is never a leading or
            ' trailing comma.
            If Result.Length > 0 Then Result.Append(",")
            Result.Append(Item)
        Next
        Return Result.ToString
    End Function

    ''' <summary>
    ''' A high-risk record counts when it overlaps the range. Its EffectiveDate must be on or before
    ''' the range end, and its ExpirationDate, with null treated as open-ended, must be on or after
    ''' the range start. It also must not have been resolved before the range end. For a range of
    ''' 2023-01-01 to 2023-12-31, a record effective 2022-06-01 with no expiration but resolved
    ''' 2023-03-01 is left out.
    ''' </summary>
    Private Shared Function GetHighRiskFlags(Vendors As List(Of VendorToVendorRiskAnalysis), DataService As IDataService, StartDate As Date?, EndDate As Date?) As List(Of VendorToVendorRiskAnalysis)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            ' ToList runs the query before the context is disposed, so the later Contains check
            ' works on this in-memory ID list.
            Dim VendorIDs As List(Of Integer) =
                (From h In db.VendorHighRisks
                 Where h.EffectiveDate <= MaxDate AndAlso MinDate <= If(h.ExpirationDate, Date.MaxValue) AndAlso (Not h.ResolveDate.HasValue OrElse MaxDate <= h.ResolveDate)
                 Select h.VendorID).Distinct.ToList
            ' Vendors are flagged in place, and the same list is returned. Vendors without a match
            ' keep their current flag.
            Vendors.Where(Function(v) VendorIDs.Contains(v.VendorID)).ToList.ForEach(Sub(v) v.HighRiskFlag = True)
        End Using
        ' The same list instance that was passed in is returned.
        Return Vendors
    End Function

    ''' <summary>
    ''' Both ends of the paid-date range are inclusive, and rows without a vendor are excluded.
    ''' </summary>
    Private Shared Function GetFoodInstruments(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IQueryable(Of FoodInstrument)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        ' The query is deferred, so dbo must still be open when the result is enumerated.
        Return (From fi In dbo.FoodInstruments
                Where MinDate <= fi.PaidDate AndAlso fi.PaidDate <= MaxDate AndAlso
                    fi.VendorID IsNot Nothing AndAlso
                    FITypes.Contains(fi.FoodInstrumentTypeID)
                )
    End Function


    '**************************************************************************************************
    '** Below are SQL API Get Methods for Vendor Analysis **
    '**************************************************************************************************

    Private Shared Function GetFoodInstrumentsVendorSummary(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        ' For each peer group and vendor, Part is the total paid and PartAverage the mean.
        ' PartStDevP is the population standard deviation of the paid amounts, and Weight is the
        ' row count, all cast to FLOAT.
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Dim FITypesString As String = FixFITypes(FITypes)

        ' The {0} and {1} slots sit inside quotes, so the formatted dates reach the server as
        ' string literals and are converted there for the comparison with PaidDate.
        Dim sql As String = <![CDATA[
			SELECT	PeerGroupID = CAST(FI.PeerGroupID AS INT), 
					VendorID = CAST(FI.VendorID AS INT), 
					Part = CAST(SUM(FI.PaidAmount) AS FLOAT),
					PartAverage = CAST(AVG(FI.PaidAmount) AS FLOAT),
					PartStDevP = CAST(STDEVP(FI.PaidAmount) AS FLOAT), 
					Weight = CAST(COUNT(*) AS FLOAT)
			FROM	FoodInstrument FI
			WHERE	'{0}' <= FI.PaidDate
			AND		FI.PaidDate <= '{1}'
			AND		FI.VendorID IS NOT NULL
			AND		FI.FoodInstrumentTypeID IN ({2})
			GROUP BY FI.PeerGroupID, FI.VendorID
			]]>.Value

        ' String.Format treats every brace pair as a slot, so any literal brace added to the SQL
        ' text would have to be doubled.
        sql = String.Format(
            sql, MinDate.ToString(DateInputFormat), MaxDate.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(sql, Nothing)
    End Function

    ''' <summary>
    ''' The filter is the same as in the vendor summary, but VendorID is not selected and rows are
    ''' grouped only by peer group, so the statistics cover all vendors in each peer group.
    ''' </summary>
    Private Shared Function GetFoodInstrumentsPeerGroupSummary(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Dim FITypesString As String = FixFITypes(FITypes)

        Dim sql As String = <![CDATA[
			SELECT	PeerGroupID = CAST(FI.PeerGroupID AS INT), 
					Part = CAST(SUM(FI.PaidAmount) AS FLOAT),
					PartAverage = CAST(AVG(FI.PaidAmount) AS FLOAT),
					PartStDevP = CAST(STDEVP(FI.PaidAmount) AS FLOAT), 
					Weight = CAST(COUNT(*) AS FLOAT)
			FROM	FoodInstrument FI
			WHERE	'{0}' <= FI.PaidDate
			AND		FI.PaidDate <= '{1}'
			AND		FI.VendorID IS NOT NULL
			AND		FI.FoodInstrumentTypeID IN ({2})
			GROUP BY FI.PeerGroupID
			]]>.Value

        sql = String.Format(
            sql, MinDate.ToString(DateInputFormat), MaxDate.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(sql, Nothing)
    End Function

    ''' <summary>
    ''' For each instrument, the inner query picks the NTE row with the highest ID among those
    ''' matching its type and peer group with EffectiveDate on or before PaidDate. Instruments with
    ''' no such row are dropped by the inner join. Part is the vendor's average fraction below that
    ''' NTE: an NTE of 50 with a payment of 45 gives 0.1, and a payment of 50 gives 0. The NTE &gt;
    ''' 0 filter keeps the division away from zero.
    ''' </summary>
    Private Shared Function GetLowVarianceComparedToMaxPrice(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Dim FITypesString As String = FixFITypes(FITypes)

        Dim sql As String = <![CDATA[
			SELECT	VendorID = CAST(FI.VendorID AS INT), 
					Part = AVG((CAST(NTE.NTE AS FLOAT)-CAST(FI.PaidAmount AS FLOAT))/CAST(NTE.NTE AS FLOAT))
			FROM	(
						SELECT	FI.ID, NTEID = MAX(NTE.ID)
						FROM	NTEFoodInstrumentType NTE
								INNER JOIN FoodInstrument FI 
								ON NTE.FoodInstrumentTypeID = FI.FoodInstrumentTypeID
								AND	NTE.PeerGroupID = FI.PeerGroupID
								AND	NTE.EffectiveDate <= FI.PaidDate
						WHERE	'{0}' <= FI.PaidDate
						AND		FI.PaidDate <= '{1}'
						AND		FI.VendorID IS NOT NULL
						AND		FI.FoodInstrumentTypeID IN ({2})
						GROUP BY FI.ID
					) T
					JOIN FoodInstrument FI ON FI.ID = T.ID
					JOIN NTEFoodInstrumentType NTE ON NTE.ID = T.NTEID
			WHERE	NTE.NTE > 0
			GROUP BY FI.VendorID
			]]>.Value

        sql = String.Format(
            sql, MinDate.ToString(DateInputFormat), MaxDate.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(sql, Nothing)
    End Function

    Private Shared Function GetFoodInstrumentYears(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Dim FITypesString As String = FixFITypes(FITypes)
        ' This reaches back one extra year so the grouping includes the year before the range.
        ' Year 1 is left alone because AddYears(-1) would throw there.
        If MinDate.Year > 1 Then MinDate = MinDate.AddYears(-1)
        ' Adding three months before taking YEAR shifts the year boundary, so a payment on
        ' 2022-10-15 counts toward 2023 and one on 2023-09-30 also counts toward 2023.
        Dim sql As String = <![CDATA[
			SELECT	Year = CAST(YEAR(DATEADD(mm, 3, FI.PaidDate)) AS FLOAT),
					PeerGroupID = CAST(FI.PeerGroupID AS INT), 
					VendorID = CAST(FI.VendorID AS INT),
					Part = CAST(SUM(FI.PaidAmount) AS FLOAT),
					Weight = CAST(COUNT(*) AS FLOAT)
			FROM	FoodInstrument FI
			WHERE	'{0}' <= FI.PaidDate
			AND		FI.PaidDate <= '{1}'
			AND		FI.VendorID IS NOT NULL
			AND		FI.FoodInstrumentTypeID IN ({2})
			GROUP BY YEAR(DATEADD(mm, 3, FI.PaidDate)), FI.PeerGroupID, FI.VendorID
			]]>.Value

        sql = String.Format(
            sql, MinDate.ToString(DateInputFormat), MaxDate.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(sql, Nothing)
    End Function

    ''' <summary>
    ''' Each instrument is tied to the vendor physical address with the highest ID that took effect
    ''' on or before PaidDate. Instruments with no such address are dropped, and totals and counts
    ''' are grouped by vendor and that address's county.
    ''' </summary>
    Private Shared Function GetFoodInstrumentGeographicSales(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Dim FITypesString As String = FixFITypes(FITypes)

        Dim sql As String = <![CDATA[
			SELECT	VendorID = CAST(FI.VendorID AS INT), 
					CountyID = CAST(VA.CountyID AS INT),
					Part = CAST(SUM(FI.PaidAmount) AS FLOAT), 
					Weight=CAST(Count(*) AS FLOAT)
			FROM	
				(
					SELECT	FI.ID, VTPAID = MAX(VTPA.ID)
					FROM	FoodInstrument FI
							JOIN VendorToPhysicalAddress VTPA 
								ON VTPA.VendorID = FI.VendorID 
								AND VTPA.EffectiveDate <= FI.PaidDate
					WHERE	'{0}' <= FI.PaidDate
					AND		FI.PaidDate <= '{1}'
					AND		FI.VendorID IS NOT NULL
					AND		FI.FoodInstrumentTypeID IN ({2})
					GROUP BY FI.ID
				) FITMP
				JOIN FoodInstrument FI ON FI.ID = FITMP.ID
				JOIN VendorToPhysicalAddress VTPA ON VTPA.ID = FITMP.VTPAID
				JOIN Address VA ON VA.ID = VTPA.AddressID
			GROUP BY FI.VendorID, VA.CountyID
			]]>.Value

        sql = String.Format(
            sql, MinDate.ToString(DateInputFormat), MaxDate.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(sql, Nothing)
    End Function

    ''' <summary>
    ''' The clinic address must be in effect on PaidDate. A null ExpiryDate is replaced with the
    ''' range end, which always passes because PaidDate is already capped there. Only payments whose
    ''' clinic county differs from the vendor county are kept, grouped by the three-month-shifted
    ''' year, peer group, vendor and clinic county. Unlike GetFoodInstrumentYears, the start is not
    ''' pushed back a year.
    ''' </summary>
    Private Shared Function GetFoodInstrumentOutOfAreaSales(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Dim FITypesString As String = FixFITypes(FITypes)

        Dim sql As String = <![CDATA[
			SELECT	Year = CAST(YEAR(DATEADD(mm, 3, FI.PaidDate)) AS FLOAT), 
					PeerGroupID = CAST(FI.PeerGroupID AS INT), 
					VendorID = CAST(FI.VendorID AS INT), 
					CountyID = CAST(CA.CountyID AS INT),
					Part = CAST(SUM(FI.PaidAmount) AS FLOAT), 
					Weight=CAST(Count(*) AS FLOAT)
			FROM	(
						SELECT	FI.ID, CTAID = MAX(CTA.ID), VTPAID = MAX(VTPA.ID)
						FROM	FoodInstrument FI
								JOIN ClinicToAddress CTA 
									ON CTA.ClinicID = FI.ClinicID 
									AND CTA.EffectiveDate <= FI.PaidDate 
									AND FI.PaidDate <= COALESCE(CTA.ExpiryDate, '{1}')
								JOIN VendorToPhysicalAddress VTPA 
									ON VTPA.VendorID = FI.VendorID 
									AND VTPA.EffectiveDate <= FI.PaidDate
						WHERE	'{0}' <= FI.PaidDate
						AND		FI.PaidDate <= '{1}'
						AND		FI.VendorID IS NOT NULL
						AND		FI.FoodInstrumentTypeID IN ({2})
						GROUP BY FI.ID
					) FITMP
					JOIN FoodInstrument FI ON FI.ID = FITMP.ID
					JOIN ClinicToAddress CTA ON CTA.ID = FITMP.CTAID
					JOIN Address CA ON CA.ID = CTA.AddressID
					JOIN VendorToPhysicalAddress VTPA ON VTPA.ID = FITMP.VTPAID
					JOIN Address VA ON VA.ID = VTPA.AddressID
			WHERE	CA.CountyID <> VA.CountyID
			GROUP BY YEAR(DATEADD(mm, 3, FI.PaidDate)), FI.PeerGroupID, FI.VendorID, CA.CountyID
		]]>.Value

        sql = String.Format(
            sql, MinDate.ToString(DateInputFormat), MaxDate.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(sql, Nothing)
    End Function

    ''' <summary>
    ''' This counts, per vendor, the instruments paid above 90 percent of their applicable NTE,
    ''' which is chosen the same way as in GetLowVarianceComparedToMaxPrice. With an NTE of 40, a
    ''' payment of 37 is counted because it is above 36, while a payment of exactly 36 is not. Only
    ''' VendorID and Weight are returned.
    ''' </summary>
    Private Shared Function GetHighAverageComparedToMAR(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Dim FITypesString As String = FixFITypes(FITypes)

        Dim sql As String = <![CDATA[
			SELECT	VendorID = CAST(FI.VendorID AS INT), 
					Weight=CAST(COUNT(*) AS FLOAT)
			FROM	(
						SELECT	FI.ID, NTEID = MAX(NTE.ID)
						FROM	NTEFoodInstrumentType NTE
								INNER JOIN FoodInstrument FI 
								ON NTE.FoodInstrumentTypeID = FI.FoodInstrumentTypeID
								AND	NTE.PeerGroupID = FI.PeerGroupID
								AND	NTE.EffectiveDate <= FI.PaidDate
						WHERE	'{0}' <= FI.PaidDate
						AND		FI.PaidDate <= '{1}'
						AND		FI.VendorID IS NOT NULL
						AND		FI.FoodInstrumentTypeID IN ({2})
						GROUP BY FI.ID
					) T
					JOIN FoodInstrument FI ON FI.ID = T.ID
					JOIN NTEFoodInstrumentType NTE ON NTE.ID = T.NTEID
			WHERE	FI.PaidAmount > 0.9 * NTE.NTE
			GROUP BY FI.VendorID
			]]>.Value

        sql = String.Format(
            sql, MinDate.ToString(DateInputFormat), MaxDate.ToString(DateInputFormat), FITypesString)

        Return dbo.ExecuteSQLQuery(Of FoodInstrumentSummary)(sql, Nothing)
    End Function

End Class
