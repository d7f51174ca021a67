' Holds one vendor's food basket price analysis and computes it against peer vendors, from either
' price survey or redemption data. Analyze clears earlier results, loads the basket and its
' details, and fetches a pair of summary lists from the vendor data service. It passes them to
' GetAnalysisResults, which filters the sub-category rows, builds per-vendor basket totals with
' percentiles and ranks, and builds per-sub-category statistics. The results land in the
' non-serialized list properties and in TotalFoodBasketPrice, PeerGroupPercentile and
' PeerGroupAverageFoodBasketPrice, which the HasVendorData family of methods then inspects. Submit
' saves the record and marks the vendor authorization's food basket step, while the FoodBasket and
' PriceSurvey setters keep each navigation object and its ID field in step.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization
Imports Tormevo.Model.ComparisonExtensions

<DataContract()>
Partial Public Class FoodBasketAnalysis
    Inherits ModelBase

#Region "Scalar Properties"
    <DataMember()>
    Public Overridable Property PriceSurveyID() As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property PeerGroupID() As Integer
    <DataMember()>
    Public Overridable Property ctFoodBasketAnalysisOutcomeID() As Integer
    <DataMember()>
    Public Overridable Property lkPriceAnalysisExceptionID() As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property AnalysisByAppUserID() As Integer
    <DataMember()>
    Public Overridable Property AnalysisDate() As Date
    <DataMember()>
    Public Overridable Property Comment() As String
    <DataMember()>
    Public Overridable Property FoodBasketID() As Integer
        Get
            Return m_FoodBasketID
        End Get
        Set(value As Integer)
            ' Changing the ID to one that differs from the loaded FoodBasket's ID drops that
            ' navigation object, so the two never disagree. An equal value is a no-op, which also
            ' stops the write from FixupFoodBasket from clearing the basket it came from.
            If Not Object.Equals(m_FoodBasketID, value) Then
                If Me.FoodBasket IsNot Nothing AndAlso Not Object.Equals(Me.FoodBasket.ID, value) Then
                    Me.FoodBasket = Nothing
                End If
                m_FoodBasketID = value
            End If
        End Set
    End Property
    Private m_FoodBasketID As Integer
    <DataMember()>
    Public Overridable Property TotalFoodBasketPrice() As Decimal
    <DataMember()>
    Public Overridable Property PeerGroupAverageFoodBasketPrice() As Decimal
    <DataMember()>
    Public Overridable Property PeerGroupPercentile() As Short
    <DataMember()>
    Public Overridable Property PriceAnalysisExceptionComment() As String
    <DataMember()>
    Public Overridable Property RankPosition() As Integer
    <DataMember()>
    Public Overridable Property VendorID() As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property DaysAnalyzed() As Nullable(Of Integer)
#End Region

#Region "Navigation Properties"

    Public Overridable Property PriceSurvey() As PriceSurvey
        Get
            Return m_PriceSurvey
        End Get
        Set(value As PriceSurvey)
            ' Reference comparison means assigning the same object again does nothing. A new
            ' non-null survey copies its ID into PriceSurveyID through FixupPriceSurvey, while
            ' assigning Nothing leaves PriceSurveyID as it was.
            If Not (m_PriceSurvey Is value) Then
                Dim previousValue As PriceSurvey = m_PriceSurvey
                m_PriceSurvey = value
                FixupPriceSurvey(previousValue)
            End If
        End Set
    End Property
    Private m_PriceSurvey As PriceSurvey

    Public Overridable Property FoodBasket() As FoodBasket
        Get
            Return m_FoodBasket
        End Get
        Set(value As FoodBasket)
            If Not (m_FoodBasket Is value) Then
                Dim previousValue As FoodBasket = m_FoodBasket
                ' m_FoodBasket is stored before the fixup runs, so when FixupFoodBasket writes
                ' FoodBasketID the ID setter compares against the new basket and keeps it.
                m_FoodBasket = value
                FixupFoodBasket(previousValue)
            End If
        End Set
    End Property
    Private m_FoodBasket As FoodBasket


    ''' <summary>
    ''' These result properties carry no DataMember attribute, so data contract serialization skips
    ''' them; they are filled in memory by Analyze.
    ''' </summary>
    Public Property PeerFoodBasketTotals() As List(Of PeerFoodBasketTotal)
    ''' <summary>
    ''' A copy of this vendor's own row from the ranked totals, or Nothing when the vendor has no
    ''' total.
    ''' </summary>
    Public Property PeerFoodBasketTotalsMe() As PeerFoodBasketTotal
    Public Property FoodBasketItemStatistics() As List(Of FoodBasketItemStatistic)
    Public Property FoodSubCategorySummary() As List(Of FoodAnalysisSummaryItem)
    Public Property RedemptionDatesSummary() As List(Of FoodAnalysisSummaryItem)

    Private Sub FixupFoodBasket(previousValue As FoodBasket)
        ' This is the principal end in an association that is being set from the dependent side.
        If Me.FoodBasket IsNot Nothing Then
            If Not Object.Equals(FoodBasketID,
                                 Me.FoodBasket.ID) Then
                FoodBasketID =
                    Me.FoodBasket.ID
            End If
        End If
    End Sub

    Private Sub FixupPriceSurvey(previousValue As PriceSurvey)
        If (Me.PriceSurvey IsNot Nothing) Then
            If Not Object.Equals(PriceSurveyID, Me.PriceSurvey.ID) Then
                PriceSurveyID = New Nullable(Of Integer)(Me.PriceSurvey.ID)
            End If
        End If
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Reads the configured minimum and maximum day counts, treating an unset value as 0, and
    ''' forwards them with the vendor and basket to the data service. Item1 of the result is used as
    ''' the sub-category summary and Item2 as the redemption dates summary.
    ''' </summary>
    Public Shared Function GetPriceSurveyFoodBasketAnalysisStatistics(VendorId As Integer, FoodBasketID As Integer) As Tuple(Of List(Of FoodAnalysisSummaryItem), List(Of FoodAnalysisSummaryItem))
        Dim MinimumAnalysisDays As Integer = SystemConfiguration.Current.FoodBasketAnalysisMinimumDaysRequired.GetValueOrDefault(0)
        Dim MaximumAnalysisDays As Integer = SystemConfiguration.Current.FoodBasketAnalysisMaximumDaysToAnalyze.GetValueOrDefault(0)
        Dim services = DataServicesFactory.GetVendorDataservice()
        Return services.GetPriceSurveyFoodBasketAnalysisStatistics(VendorId, FoodBasketID, MinimumAnalysisDays, MaximumAnalysisDays)
    End Function
    ''' <summary>
    ''' Same configuration lookup as the price survey variant, but asks the service for the peer
    ''' statistics used by redemption analysis.
    ''' </summary>
    Public Shared Function GetPeerFoodBasketAnalysisStatistics(VendorId As Integer, FoodBasketID As Integer) As Tuple(Of List(Of FoodAnalysisSummaryItem), List(Of FoodAnalysisSummaryItem))
        Dim MinimumAnalysisDays As Integer = SystemConfiguration.Current.FoodBasketAnalysisMinimumDaysRequired.GetValueOrDefault(0)
        Dim MaximumAnalysisDays As Integer = SystemConfiguration.Current.FoodBasketAnalysisMaximumDaysToAnalyze.GetValueOrDefault(0)
        Dim services = DataServicesFactory.GetVendorDataservice()
        Return services.GetPeerFoodBasketAnalysisStatistics(VendorId, FoodBasketID, MinimumAnalysisDays, MaximumAnalysisDays)
    End Function

    Public Shared Function GetFoodBasketAnalyses(VendorID As Integer) As List(Of FoodBasketAnalyses)
        Dim services = DataServicesFactory.GetVendorDataservice()
        Return services.GetFoodBasketAnalyses(VendorID)
    End Function


    Public Shared Function GetFoodBasketAnalysis(FoodBasketAnalysisId As Integer) As FoodBasketAnalysis
        Dim services = DataServicesFactory.GetVendorDataservice()
        Return services.GetFoodBasketAnalysis(FoodBasketAnalysisId)
    End Function

    Public Shared Function GetLatestFoodBasketAnalysisByPriceSurveyId(PriceSurveyId As Integer) As FoodBasketAnalysis
        Dim services = DataServicesFactory.GetVendorDataservice()
        Return services.GetLatestFoodBasketAnalysisByPriceSurveyId(PriceSurveyId)
    End Function


    ''' <summary>
    ''' The record is saved first and the service's ID is returned. The vendor is then reloaded by
    ''' VendorID (0 when unset), and the food basket analyses step is updated on the reauthorization
    ''' record if the vendor is reauthorizing, otherwise on the current authorization.
    ''' </summary>
    Public Function Submit() As Integer
        Dim FoodBasketAnalysisId As Integer
        FoodBasketAnalysisId = DataServicesFactory.GetVendorDataservice().InsertOrUpdateFoodBasketAnalysis(Me)

        Dim ThisVendor As Vendor = DataServicesFactory.GetVendorDataservice().GetVendor(Me.VendorID.GetValueOrDefault())
        Dim VendorAuthorizationToUpdate As VendorAuthorization = Nothing
        If ThisVendor.IsReAuthorizing Then
            VendorAuthorizationToUpdate = ThisVendor.ReauthorizationVendorAuthorization
        Else
            VendorAuthorizationToUpdate = ThisVendor.CurrentVendorAuthorization
        End If
        VendorAuthorization.UpdateVendorAuthorizationStep(VendorAuthorizationToUpdate.ID, VendorAuthorization.SystemVendorAuthorizationSteps.FoodBasketAnalyses, Nothing)

        Return FoodBasketAnalysisId
    End Function

    ''' <summary>
    ''' Every result field is reset first. A data source with no rows, or a DataSourceID outside the
    ''' two handled cases, then leaves zeros and Nothing rather than results from an earlier run.
    ''' </summary>
    Public Sub Analyze(FoodBasketId As Integer, DataSourceID As Integer)


        PeerFoodBasketTotals = Nothing
        PeerFoodBasketTotalsMe = Nothing
        FoodBasketItemStatistics = Nothing
        FoodSubCategorySummary = Nothing
        RedemptionDatesSummary = Nothing

        TotalFoodBasketPrice = 0
        PeerGroupPercentile = 0
        PeerGroupAverageFoodBasketPrice = 0
        DaysAnalyzed = Nothing

        Me.FoodBasket = DataServicesFactory.GetVendorDataservice().GetFoodBasket(FoodBasketId)
        Me.FoodBasket.FoodBasketDetails = Nothing
        ' The basket details must be loaded before the switch, because the sub-category filter
        ' joins on them and the totals scale prices by their Quantity and Size.
        Me.FoodBasket.FoodBasketDetails.MergeRange(DataServicesFactory.GetVendorDataservice().GetAllFoodBasketDetailsByFoodBasket(FoodBasketId))


        Select Case DataSourceID
            Case FoodBasketAnalysis.DataSourceEnum.PriceSurvey
                GetAnalysisResults(False, GetPriceSurveyFoodBasketAnalysisStatistics(VendorID.GetValueOrDefault(), FoodBasketId))
            Case FoodBasketAnalysis.DataSourceEnum.Redemption
                ' Redemption analysis records the configured maximum day window in DaysAnalyzed (0
                ' when unset); price survey analysis leaves it Nothing.
                DaysAnalyzed = SystemConfiguration.Current.FoodBasketAnalysisMaximumDaysToAnalyze.GetValueOrDefault(0)
                GetAnalysisResults(True, GetPeerFoodBasketAnalysisStatistics(VendorID.GetValueOrDefault(), FoodBasketId))
        End Select


    End Sub

    ''' <summary>
    ''' When Data is Nothing the summaries stay as Analyze reset them, and both compute steps return
    ''' empty lists. Order matters: ComputeTotalsByVendor scales PartAverage in place, so
    ''' ComputeSubTotalsByFoodSubCategory sees basket-quantity prices. It also sets
    ''' PeerFoodBasketTotalsMe, which the copy below depends on.
    ''' </summary>
    Private Sub GetAnalysisResults(IsRedemptionSummary As Boolean, Data As Tuple(Of List(Of FoodAnalysisSummaryItem), List(Of FoodAnalysisSummaryItem)))
        If Data IsNot Nothing Then
            FoodSubCategorySummary = GetFoodSubCategorySummary(IsRedemptionSummary, Data.Item1)
            RedemptionDatesSummary = Data.Item2
        End If

        PeerFoodBasketTotals = ComputeTotalsByVendor(FoodSubCategorySummary)
        FoodBasketItemStatistics = ComputeSubTotalsByFoodSubCategory(FoodSubCategorySummary)

        ' Without a row for this vendor the headline figures stay at the zeros set by Analyze;
        ' PeerGroupAverageFoodBasketPrice was already set inside the totals pass.
        If PeerFoodBasketTotalsMe IsNot Nothing Then
            TotalFoodBasketPrice = (PeerFoodBasketTotalsMe.TotalFoodBasketPrice)
            PeerGroupPercentile = (PeerFoodBasketTotalsMe.Percentile)
            PeerGroupAverageFoodBasketPrice = PeerGroupAverageFoodBasketPrice
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty list for Nothing or empty input.
    ''' </summary>
    Private Function GetFoodSubCategorySummary(IsRedemptionSummary As Boolean, Items As List(Of FoodAnalysisSummaryItem)) As List(Of FoodAnalysisSummaryItem)
        Dim Results As New List(Of FoodAnalysisSummaryItem)
        If Items IsNot Nothing AndAlso Items.Any Then
            ' In redemption mode this vendor's own rows are always kept, even when it would fail
            ' the completeness test below.
            If IsRedemptionSummary Then
                Dim MyVendorID As Integer = Me.VendorID.GetValueOrDefault()
                Results.MergeRange((From m In Items
                                    Where m.VendorID.GetValueOrDefault() = MyVendorID).ToList())
            End If

            Dim DetailCount As Integer = Me.FoodBasket.FoodBasketDetails.Count
            ' A vendor qualifies when its joined rows number at least the basket's detail count;
            ' each row must have a vendor and match a basket detail by sub-category. In redemption
            ' mode a row also needs Weight of at least RequiredRedemptionCount times Quantity
            ' times Size: with 5 required, quantity 1 and size 16, a weight of 64 is below 80 and
            ' does not count. With three details, a vendor matching only two is dropped.
            Dim VendorsWithAllDetails = (From d In Items
                                         Join fbd In Me.FoodBasket.FoodBasketDetails On d.FoodSubCategoryID Equals fbd.FoodSubcategoryID
                                         Where d.VendorID IsNot Nothing AndAlso
                                               (Not IsRedemptionSummary OrElse Not ((fbd.RequiredRedemptionCount * fbd.Quantity * fbd.Size) > d.Weight.GetValueOrDefault()))
                                         Group By d.VendorID Into Count()
                                         Where Count >= DetailCount
                                         Select VendorID).ToList()

            ' Every row of each qualifying vendor is kept, including rows for sub-categories
            ' outside the basket.
            Results.MergeRange((From m In Items
                                Where VendorsWithAllDetails.Contains(m.VendorID.GetValueOrDefault())).ToList())

        End If

        Return Results
    End Function

    ''' <summary>
    ''' Builds one PeerFoodBasketTotal per vendor and hands the list to the overload that ranks it.
    ''' </summary>
    Private Function ComputeTotalsByVendor(Items As List(Of FoodAnalysisSummaryItem)) As List(Of PeerFoodBasketTotal)
        Dim Results As New List(Of PeerFoodBasketTotal)
        If Items IsNot Nothing AndAlso Items.Any Then
            ' Rows with no vendor or vendor 0 are left out of the totals.
            Dim ActiveVendors = (From m In Items
                              Where m.VendorID.GetValueOrDefault() > 0
                              Select m.VendorID.GetValueOrDefault()).Distinct.ToList()

            ' Only vendors that the vendor search also returns are kept, and the join below drops
            ' the total of any vendor missing there.
            Dim AllVendors As List(Of VendorSearchResult) = Vendor.GetAllVendorsFromSearch(True, False, False).Where(Function(m) ActiveVendors.Contains(m.ID)).ToList()


            If Me.FoodBasket IsNot Nothing AndAlso Me.FoodBasket.FoodBasketDetails IsNot Nothing Then
                For Each fbd In Me.FoodBasket.FoodBasketDetails
                    Dim SubCategoryId As Integer = fbd.FoodSubcategoryID
                    Dim fbdQty As Decimal = fbd.Quantity * fbd.Size
                    Dim ItemsByFoodSubCategoryID = (From m In Items
                                            Where m.FoodSubCategoryID.GetValueOrDefault() = SubCategoryId).ToList()

                    ' PartAverage is overwritten on the shared items with the price for the basket
                    ' quantity: a unit price of 0.25 with Quantity 2 and Size 16 becomes 8.00.
                    ' Rows whose sub-category has no basket detail keep their unit price.
                    ItemsByFoodSubCategoryID.ForEach(Sub(d As FoodAnalysisSummaryItem)
                                                         d.PartAverage = d.PartAverage.GetValueOrDefault() * fbdQty
                                                     End Sub)

                Next

            End If


            ' Rows are averaged within each vendor and sub-category, and the averages are summed
            ' per vendor: rows of 8 and 10 in one sub-category and 5 in another give a basket
            ' total of 9 + 5 = 14.
            Dim ItemAverageByVendor = (From m In Items
                                       Where m.VendorID.GetValueOrDefault() > 0
                                       Group m By VendorID = m.VendorID.GetValueOrDefault, FoodSubCategoryID = m.FoodSubCategoryID.GetValueOrDefault
                                       Into PartAverage = Average(m.PartAverage.GetValueOrDefault)).ToList()


            Dim TotalByVendor = (From m In ItemAverageByVendor
                                 Group m By m.VendorID Into TotalFoodBasketPrice = Sum(m.PartAverage))

            Dim VendorTotals = (From m In TotalByVendor
                                Join s In AllVendors On m.VendorID Equals s.ID
                                Select New PeerFoodBasketTotal With {
                                          .VendorId = m.VendorID,
                                          .VendorName = s.Name,
                                          .VendorWicId = s.WicID,
                                          .TotalFoodBasketPrice = m.TotalFoodBasketPrice}
                                )

            Results.MergeRange(VendorTotals)

        End If
        ' Calls the PeerFoodBasketTotal overload, not itself, to add percentiles and positions; an
        ' empty list comes back empty.
        Return ComputeTotalsByVendor(Results)
    End Function

    ''' <summary>
    ''' Ranks the totals cheapest first, stores the ranked copies in PeerFoodBasketTotals, and sets
    ''' PeerFoodBasketTotalsMe and PeerGroupAverageFoodBasketPrice for this vendor. A Nothing or
    ''' empty list returns an empty list and changes none of them.
    ''' </summary>
    Private Function ComputeTotalsByVendor(Items As List(Of PeerFoodBasketTotal)) As List(Of PeerFoodBasketTotal)
        Dim ItemsOrdered As List(Of PeerFoodBasketTotal) = Items
        Dim Results As New List(Of PeerFoodBasketTotal)
        If ItemsOrdered IsNot Nothing AndAlso ItemsOrdered.Any Then

            'PASS 2: USE ALL VENDOR TOTAL PRICES TO COMPUTE PERCENTILES (SEE ALGORITHM BELOW)
            'SAMPLE DATA DISTRIBUTION:  [14] {2,3,3,4,4,4,5,5,6,6,8,9,11,15} IN ASCENDING ORDER OF TOTAL FOOD BASKET COSTS
            'WE USE THE PERCENTILE EQUATION FOR MEDIAN TO ASSIGN A PERCENTILE VALUE TO EACH VENDOR IN THE VENDOR SET.
            'F = PERCENTILE SCORE
            'X = TARGET SCORE
            'F = {(Count(X < Xi) + 0.5 * Count(X = Xi)) / N} * 100

            'CalculatePercentile({2,3,3,4,4,4,5,5,6,6,8,9,11,15},2) = [.000   (count of values less than {2}) = 0;   (count of values equal to {2} = 1)]
            '[((0 + .5(1)) / 14)*100] = 3.57

            'PASS 2A: ASSIGN PERCENTILE VALUES
            Dim SortedTotals = (From _PeerFoodBasketTotal In ItemsOrdered
                                                Order By _PeerFoodBasketTotal.TotalFoodBasketPrice)


            ' SortedTotals is a deferred query that is re-evaluated on each access. Its elements
            ' are the same objects as in Items, so percentiles and positions written through it
            ' stick. Samples holds the prices in ascending order.
            Dim Samples = New Decimal(SortedTotals.Count - 1) {}

            For i = 0 To SortedTotals.Count - 1
                Samples(i) = SortedTotals.ElementAtOrDefault(i).TotalFoodBasketPrice
            Next

            'PASS 2B: RANK VENDORS BY POSITION (PERCENTILE)
            Dim LastPeerGroupPercentile As Integer = 0
            Dim RankPosition As Integer = 0

            For i = 0 To SortedTotals.Count - 1
                ' Equal prices always share a percentile. Convert.ToInt32 rounds halves to even:
                ' prices {2,3,3,4} give 12.5, 50, 50 and 87.5, which are stored as 12, 50, 50 and
                ' 88.
                SortedTotals.ElementAtOrDefault(i).Percentile = Convert.ToInt32(CalculatePercentile(Samples, SortedTotals.ElementAtOrDefault(i).TotalFoodBasketPrice)) '-1.5 goes to -2 instead of -1
                ' The position grows only when the percentile changes, so the example above ranks
                ' 1, 2, 2, 3. Distinct prices that round to the same percentile also share a
                ' position.
                If SortedTotals.ElementAtOrDefault(i).Percentile <> LastPeerGroupPercentile OrElse RankPosition = 0 Then
                    RankPosition = RankPosition + 1 'INCREMENT RANK POSITION UNLESS THERE IS A TIE (IF TIE, LEAVE POSITION AT CURRENT VALUE)
                End If
                SortedTotals.ElementAtOrDefault(i).Position = RankPosition
                LastPeerGroupPercentile = SortedTotals.ElementAtOrDefault(i).Percentile
            Next


            ' The peer average leaves out this vendor's own total and is 0 when no other vendor
            ' has one. With totals 10, 14 and 18, where 14 is this vendor, it is (10 + 18) / 2 =
            ' 14.
            If Me.VendorID.GetValueOrDefault > 0 Then
                Dim SortedTotalsNoMe = (From t In SortedTotals
                                               Where t.VendorId <> Me.VendorID.GetValueOrDefault).Select(Function(t) t.TotalFoodBasketPrice)

                PeerGroupAverageFoodBasketPrice = If(SortedTotalsNoMe.Any(), SortedTotalsNoMe.Average(), 0)
            End If

            If Me.VendorID.GetValueOrDefault > 0 Then
                ' A fresh copy of this vendor's ranked row, or Nothing if the vendor is absent.
                PeerFoodBasketTotalsMe = (From _PeerFoodBasketTotal In SortedTotals
                           Where _PeerFoodBasketTotal.VendorId = Me.VendorID.GetValueOrDefault
                                Select New PeerFoodBasketTotal With {
                                              .Position = _PeerFoodBasketTotal.Position,
                                              .Percentile = _PeerFoodBasketTotal.Percentile,
                                              .VendorId = _PeerFoodBasketTotal.VendorId,
                                              .VendorName = _PeerFoodBasketTotal.VendorName,
                                              .VendorWicId = _PeerFoodBasketTotal.VendorWicId,
                                              .PriceSurveyId = _PeerFoodBasketTotal.PriceSurveyId,
                                              .TotalFoodBasketPrice = _PeerFoodBasketTotal.TotalFoodBasketPrice}).FirstOrDefault
            End If


            ' Results are new objects copied from the ranked rows and kept in ascending price
            ' order.
            For i = 0 To SortedTotals.Count - 1
                Dim p As New PeerFoodBasketTotal
                p.Position = SortedTotals.ElementAtOrDefault(i).Position
                p.Percentile = SortedTotals.ElementAtOrDefault(i).Percentile
                p.VendorId = SortedTotals.ElementAtOrDefault(i).VendorId
                p.VendorName = SortedTotals.ElementAtOrDefault(i).VendorName
                p.VendorWicId = SortedTotals.ElementAtOrDefault(i).VendorWicId
                p.PriceSurveyId = SortedTotals.ElementAtOrDefault(i).PriceSurveyId
                p.TotalFoodBasketPrice = SortedTotals.ElementAtOrDefault(i).TotalFoodBasketPrice
                Results.Add(p)
            Next

            Me.PeerFoodBasketTotals = Results

        End If

        Return Results
    End Function

    ''' <summary>
    ''' Produces one statistic for each sub-category that appears in the items and is known to
    ''' GetAllFoodSubCategories. The PartAverage values here have already been scaled by
    ''' ComputeTotalsByVendor.
    ''' </summary>
    Private Function ComputeSubTotalsByFoodSubCategory(Items As List(Of FoodAnalysisSummaryItem)) As List(Of FoodBasketItemStatistic)
        Dim Results As New List(Of FoodBasketItemStatistic)
        If Items IsNot Nothing AndAlso Items.Any Then
            Dim MyVendorID As Integer = VendorID.GetValueOrDefault()
            Dim ActiveSubcategories = (From m In Items
                              Select m.FoodSubCategoryID.GetValueOrDefault()).Distinct.ToList()

            Dim AllSubcategories As IEnumerable(Of FoodSubcategory) = FoodSubcategory.GetAllFoodSubCategories().Where(Function(m) ActiveSubcategories.Contains(m.ID))

            For Each Subcategory In AllSubcategories
                Dim Statistic As New FoodBasketItemStatistic
                Dim subcategoryId As Integer = Subcategory.ID
                Statistic.FoodSubcategoryId = subcategoryId
                Statistic.FoodSubcategoryDescription = Subcategory.Description
                ' Average over an empty sequence throws, so when this vendor has no row for the
                ' sub-category the catch leaves VendorItemAveragePrice at its default.
                Try
                    Dim VendorAverage As Decimal = (From m In Items
                                 Where m.VendorID.GetValueOrDefault() = MyVendorID AndAlso
                                           m.FoodSubCategoryID.GetValueOrDefault() = subcategoryId
                                 Select m.PartAverage.GetValueOrDefault).Average
                    Statistic.VendorItemAveragePrice = VendorAverage
                Catch

                End Try
                Dim ItemsByFoodSubCategoryID = (From m In Items
                                        Where m.FoodSubCategoryID.GetValueOrDefault() = subcategoryId)
                If ItemsByFoodSubCategoryID.Any Then
                    ' VendorItemCount sums Weight over every vendor's rows for the sub-category,
                    ' and the peer average price likewise includes this vendor's rows.
                    Statistic.VendorItemCount = ItemsByFoodSubCategoryID.Sum(Function(m) m.Weight.GetValueOrDefault)
                    Statistic.PeerGroupItemAveragePrice = ItemsByFoodSubCategoryID.Average(Function(m) m.PartAverage.GetValueOrDefault)
                    ' This counts distinct other vendors across the whole item list rather than
                    ' within the sub-category; a missing vendor ID counts as vendor 0.
                    Statistic.PeerCountWithSurveyItem = (From v In Items
                                                   Where v.VendorID.GetValueOrDefault() <> MyVendorID).Select(Function(v) v.VendorID.GetValueOrDefault()).Distinct.Count()

                End If

                Results.Add(Statistic)

            Next

        End If

        Return Results
    End Function


    ''' <summary>
    ''' Applies the median-style percentile from the comment above. For samples {10,20,20,30} and
    ''' target 20, one value is below and two are equal, giving (1 + 1) / 4 * 100 = 50. The caller
    ''' passes a non-empty array, since an empty one would divide by zero.
    ''' </summary>
    Private Function CalculatePercentile(Samples As Decimal(), TargetScore As Decimal) As Decimal
        Dim SampleCount As Integer = Samples.Count()
        Dim CountEqual As Integer
        Dim CountBelow As Integer

        CountEqual = Samples.Where(Function(_Sample) _Sample = TargetScore).Count()
        CountBelow = Samples.Where(Function(_Sample) _Sample < TargetScore).Count()

        Return CDec((CountBelow + 0.5 * CountEqual) / SampleCount) * 100
    End Function

    ''' <summary>
    ''' For price surveys the vendor has data only when it received a ranked total; for redemptions,
    ''' only when a kept sub-category row carries its vendor ID. Any other source gives False.
    ''' </summary>
    Public Function HasVendorData(DataSourceID As Integer) As Boolean
        Select Case DataSourceID
            Case FoodBasketAnalysis.DataSourceEnum.PriceSurvey
                Return Me.PeerFoodBasketTotalsMe IsNot Nothing
            Case FoodBasketAnalysis.DataSourceEnum.Redemption
                Return Me.FoodSubCategorySummary IsNot Nothing AndAlso Me.FoodSubCategorySummary.Any(Function(m) m.VendorID.GetValueOrDefault() = Me.VendorID.GetValueOrDefault)
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Peer data means at least one ranked total, or kept row, that belongs to a vendor other than
    ''' this one.
    ''' </summary>
    Public Function HasPeerGroupData(DataSourceID As Integer) As Boolean
        Select Case DataSourceID
            Case FoodBasketAnalysis.DataSourceEnum.PriceSurvey
                Return Me.PeerFoodBasketTotals IsNot Nothing AndAlso Me.PeerFoodBasketTotals.Any(Function(m) m.VendorId <> Me.VendorID.GetValueOrDefault)
            Case FoodBasketAnalysis.DataSourceEnum.Redemption
                Return Me.FoodSubCategorySummary IsNot Nothing AndAlso Me.FoodSubCategorySummary.Any(Function(m) m.VendorID.GetValueOrDefault() <> Me.VendorID.GetValueOrDefault)
        End Select

        Return False
    End Function

    ''' <summary>
    ''' The VendorID parameter shadows the property. When it is given, the check looks for that
    ''' vendor's redemption date rows; otherwise it looks for any row of a vendor other than
    ''' Me.VendorID. Price surveys always report True.
    ''' </summary>
    Public Function HasRedemptionData(DataSourceID As Integer, Optional VendorID As Integer? = Nothing) As Boolean
        Select Case DataSourceID
            Case FoodBasketAnalysis.DataSourceEnum.PriceSurvey
                Return True
            Case FoodBasketAnalysis.DataSourceEnum.Redemption
                If VendorID.HasValue Then
                    Return Me.RedemptionDatesSummary IsNot Nothing AndAlso Me.RedemptionDatesSummary.Any(Function(m) m.VendorID.GetValueOrDefault() = VendorID.GetValueOrDefault)
                Else
                    Return Me.RedemptionDatesSummary IsNot Nothing AndAlso Me.RedemptionDatesSummary.Any(Function(m) m.VendorID.GetValueOrDefault() <> Me.VendorID.GetValueOrDefault)
                End If
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Returns whether the redemption count meets the requirement, together with the computed count
    ''' and the required count.
    ''' </summary>
    Public Function HasFoodSubCategoryData(DataSourceID As Integer, FoodSubCategoryID As Integer, Optional VendorID As Integer? = Nothing) As Tuple(Of Boolean, Decimal?, Decimal?)
        ' GET NUMBERS OF REDEMPTIONS FOR THIS VENDOR + FOOD SUBCATEGORY
        'a. Get the total weight for that food subcategory per vendor.
        '   Divide by detail quantity and size
        'b. Divide total weight/(detail quantity * size) to see how many redemptions took place.
        'c. If this is < the required # of redemptions,
        'Hide (N/A) 1. VendorUnitMeasurePriceAverage
        '2. FoodSubcategoryPercentPeerItemsPriced
        Select Case DataSourceID
            Case FoodBasketAnalysis.DataSourceEnum.PriceSurvey
                Return New Tuple(Of Boolean, Decimal?, Decimal?)(True, Nothing, Nothing)
            Case FoodBasketAnalysis.DataSourceEnum.Redemption
                Dim DetailItem As FoodBasketDetail = Nothing
                If Me.FoodBasket IsNot Nothing Then
                    DetailItem = Me.FoodBasket.FoodBasketDetails.FirstOrDefault(Function(m) m.FoodSubcategoryID = FoodSubCategoryID)
                End If

                Dim WeightTotal As Decimal? = Nothing
                ' Rows for the sub-category are summed by Weight, for one vendor when VendorID is
                ' given or for all kept vendors otherwise; missing data gives 0.
                If Me.FoodSubCategorySummary IsNot Nothing Then
                    If VendorID.HasValue Then
                        WeightTotal = Me.FoodSubCategorySummary.Where(Function(m) m.FoodSubCategoryID = FoodSubCategoryID AndAlso m.VendorID.GetValueOrDefault() = VendorID.GetValueOrDefault()).Sum(Function(m) m.Weight)
                    Else
                        WeightTotal = Me.FoodSubCategorySummary.Where(Function(m) m.FoodSubCategoryID = FoodSubCategoryID).Sum(Function(m) m.Weight)
                    End If
                End If
                WeightTotal = If(WeightTotal, 0)
                Dim RequiredTotal As Decimal? = Nothing
                ' With a detail, weight is turned into redemptions by dividing by Quantity and
                ' then by Size: a weight of 160 with quantity 2 and size 16 gives 5, which passes
                ' a requirement of 5. Without a detail, the raw weight is returned and checked
                ' against a required count of 0.
                If DetailItem IsNot Nothing Then
                    RequiredTotal = DetailItem.RequiredRedemptionCount
                    Dim RedemptionCount = WeightTotal / DetailItem.Quantity
                    WeightTotal = RedemptionCount / DetailItem.Size
                End If
                Return New Tuple(Of Boolean, Decimal?, Decimal?)(WeightTotal.GetValueOrDefault() >= RequiredTotal.GetValueOrDefault(), WeightTotal, RequiredTotal)
        End Select

        ' Any other data source is treated as satisfied, with no counts.
        Return New Tuple(Of Boolean, Decimal?, Decimal?)(True, Nothing, Nothing)
    End Function

#End Region


End Class
