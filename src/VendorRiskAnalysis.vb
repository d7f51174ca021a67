Imports Tormevo.Framework
Imports System.Collections.Specialized
Imports System.Runtime.Serialization
Imports System.Globalization

''' <summary>
''' Analysis header saved as a data contract. The setting and FI-setting navigation properties
''' stay in step with their ID properties, and the vendor-result and investigation collections
''' stay linked back to this analysis, through the fixup methods below.
''' </summary>
<DataContract()>
Public Class VendorRiskAnalysis
    Inherits ModelBase

#Region "Properties"

    <DataMember()> Public Overridable Property AnalysisDate As Date
    <DataMember()> Public Overridable Property StartDate As Date
    <DataMember()> Public Overridable Property EndDate As Date
    <DataMember()> Public Overridable Property VendorRiskAnalysisSettingsID As Integer

    Private _VendorRiskAnalysisFISettingsID As Integer
    <DataMember()> Public Overridable Property VendorRiskAnalysisFISettingsID As Integer
        Get
            Return _VendorRiskAnalysisFISettingsID
        End Get
        Set(ByVal value As Integer)
            If Not Equals(_VendorRiskAnalysisFISettingsID, value) Then
                ' A new ID that no longer matches the loaded FI setting drops that object.
                ' This keeps the ID and the navigation property from naming different rows.
                If Me.VendorRiskAnalysisFISetting IsNot Nothing AndAlso Not Equals(Me.VendorRiskAnalysisFISetting.ID, value) Then
                    Me.VendorRiskAnalysisFISetting = Nothing
                End If
                _VendorRiskAnalysisFISettingsID = value
            End If
        End Set
    End Property

    Private _VendorRiskAnalysisSetting As VendorRiskAnalysisSetting
    <DataMember()> Public Overridable Property VendorRiskAnalysisSetting As VendorRiskAnalysisSetting
        Get
            Return _VendorRiskAnalysisSetting
        End Get
        Set(ByVal value As VendorRiskAnalysisSetting)
            If Not _VendorRiskAnalysisSetting Is value Then
                Dim previousValue As VendorRiskAnalysisSetting = _VendorRiskAnalysisSetting
                _VendorRiskAnalysisSetting = value
                FixupVendorRiskAnalysisSetting(previousValue)
            End If
        End Set
    End Property

    Private _VendorToVendorRiskAnalysis As ICollection(Of VendorToVendorRiskAnalysis)
    <DataMember()> Public Overridable Property VendorToVendorRiskAnalysis As ICollection(Of VendorToVendorRiskAnalysis)
        Get
            If _VendorToVendorRiskAnalysis Is Nothing Then
                ' The collection is created on first read with the handler attached, so items
                ' added through it link back to this analysis.
                Dim newCollection As New FixupCollection(Of VendorToVendorRiskAnalysis)
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
                _VendorToVendorRiskAnalysis = newCollection
            End If
            Return _VendorToVendorRiskAnalysis
        End Get
        Set(ByVal value As ICollection(Of VendorToVendorRiskAnalysis))
            If Not _VendorToVendorRiskAnalysis Is value Then
                ' The fixup handler moves with the collection. A plain ICollection that is not
                ' a FixupCollection gets no handler, so adding to it sets no back-reference.
                Dim previousValue As FixupCollection(Of VendorToVendorRiskAnalysis) = TryCast(_VendorToVendorRiskAnalysis, FixupCollection(Of VendorToVendorRiskAnalysis))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
                End If
                _VendorToVendorRiskAnalysis = value
                Dim newValue As FixupCollection(Of VendorToVendorRiskAnalysis) = TryCast(value, FixupCollection(Of VendorToVendorRiskAnalysis))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
                End If
            End If
        End Set
    End Property

    'Added this FI Type properties 2014.20.02
    Private _VendorRiskAnalysisFISetting As VendorRiskAnalysisFISetting
    <DataMember()> Public Overridable Property VendorRiskAnalysisFISetting As VendorRiskAnalysisFISetting
        Get
            Return _VendorRiskAnalysisFISetting
        End Get
        Set(ByVal value As VendorRiskAnalysisFISetting)
            If Not _VendorRiskAnalysisFISetting Is value Then
                Dim previousValue As VendorRiskAnalysisFISetting = _VendorRiskAnalysisFISetting
                _VendorRiskAnalysisFISetting = value
                FixupVendorRiskAnalysisFISetting(previousValue)
            End If
        End Set
    End Property

    'Related Investigations
    Private _Investigations As ICollection(Of Investigation)
    <DataMember()> Public Overridable Property Investigations As ICollection(Of Investigation)
        Get
            If _Investigations Is Nothing Then
                Dim newCollection As New FixupCollection(Of Investigation)
                AddHandler newCollection.CollectionChanged, AddressOf FixupInvestigations
                _Investigations = newCollection
            End If
            Return _Investigations
        End Get
        Set(ByVal value As ICollection(Of Investigation))
            If Not _Investigations Is value Then
                Dim previousValue As FixupCollection(Of Investigation) = TryCast(_Investigations, FixupCollection(Of Investigation))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupInvestigations
                End If
                _Investigations = value
                Dim newValue As FixupCollection(Of Investigation) = TryCast(value, FixupCollection(Of Investigation))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupInvestigations
                End If
            End If
        End Set
    End Property

#End Region

#Region "Association Fixup"

    Private Sub FixupVendorRiskAnalysisSetting(ByVal previousValue As VendorRiskAnalysisSetting)
        ' Leave the previous setting's collection before joining the new one, so this analysis
        ' sits in only one setting's list.
        If previousValue IsNot Nothing AndAlso previousValue.VendorRiskAnalysis.Contains(Me) Then
            previousValue.VendorRiskAnalysis.Remove(Me)
        End If

        If Me.VendorRiskAnalysisSetting IsNot Nothing Then
            If Not Me.VendorRiskAnalysisSetting.VendorRiskAnalysis.Contains(Me) Then
                Me.VendorRiskAnalysisSetting.VendorRiskAnalysis.Add(Me)
            End If
            ' The ID follows the assigned setting object, keeping the saved key equal to the
            ' linked row.
            If Not Equals(VendorRiskAnalysisSettingsID, Me.VendorRiskAnalysisSetting.ID) Then
                VendorRiskAnalysisSettingsID = Me.VendorRiskAnalysisSetting.ID
            End If
        End If
    End Sub

    Private Sub FixupVendorToVendorRiskAnalysis(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorToVendorRiskAnalysis In e.NewItems
                item.VendorRiskAnalysis = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorToVendorRiskAnalysis In e.OldItems
                ' An item is cleared only if it still points here. This avoids detaching an
                ' item that has already been moved to another analysis.
                If item.VendorRiskAnalysis Is Me Then
                    item.VendorRiskAnalysis = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorRiskAnalysisFISetting(ByVal previousValue As VendorRiskAnalysisFISetting)
        If previousValue IsNot Nothing AndAlso previousValue.VendorRiskAnalysis.Contains(Me) Then
            previousValue.VendorRiskAnalysis.Remove(Me)
        End If

        If Me.VendorRiskAnalysisFISetting IsNot Nothing Then
            If Not Me.VendorRiskAnalysisFISetting.VendorRiskAnalysis.Contains(Me) Then
                Me.VendorRiskAnalysisFISetting.VendorRiskAnalysis.Add(Me)
            End If
            ' The object is assigned before its ID is copied here. So when the ID setter runs,
            ' its check sees matching IDs and keeps the object rather than clearing it.
            If Not Equals(VendorRiskAnalysisFISettingsID, Me.VendorRiskAnalysisFISetting.ID) Then
                VendorRiskAnalysisFISettingsID = Me.VendorRiskAnalysisFISetting.ID
            End If
        End If
    End Sub

    Private Sub FixupInvestigations(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Investigation In e.NewItems
                ' Investigations get the ID held at the moment they are added. Items added
                ' before SaveRiskAnalysis sets ID are not updated later.
                item.VendorRiskAnalysisID = ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Investigation In e.OldItems
                item.VendorRiskAnalysisID = Nothing
            Next
        End If
    End Sub

#End Region

#Region "Overrides"

    Public Shared Function GetCurrentFITypeSettings() As VendorRiskAnalysisFISetting
        Return DataServicesFactory.GetVendorDataservice.GetCurrentFITypeSettings
    End Function

    Public Shared Function GetCurrentRiskSettings() As VendorRiskAnalysisSetting
        Return DataServicesFactory.GetVendorDataservice.GetCurrentRiskAnalysisSetting
    End Function

    Public Shared Function GetFIs(ByVal StartDate As Date, ByVal EndDate As Date) As List(Of FoodInstrument)
        Return DataServicesFactory.GetVendorDataservice.GetFIs(StartDate, EndDate)
    End Function

    Public Shared Function GetVendorFIs(ByVal VendorID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As List(Of FoodInstrument)
        Return DataServicesFactory.GetVendorDataservice.GetVendorFIs(VendorID, StartDate, EndDate)
    End Function

    Public Shared Function RunAnalysis(ByVal Filter As VendorHighRiskAnalysisFilter) As List(Of VendorToVendorRiskAnalysis)
        Return DataServicesFactory.GetVendorDataservice.RunAnalysis(Filter)
    End Function

    ''' <summary>
    ''' The returned key is stored in ID. CreateInvestigations passes Me.ID, so it depends on
    ''' this having run first.
    ''' </summary>
    Public Sub SaveRiskAnalysis()
        ID = DataServicesFactory.GetVendorDataservice.SaveRiskAnalysis(Me)
    End Sub

    Public Sub CreateInvestigations(ByVal VendorIDs As List(Of Integer))
        DataServicesFactory.GetVendorDataservice.CreateNewInvestigationsFromRiskAnalysis(VendorIDs, Me.ID)
    End Sub

    Public Shared Function GetVendorRiskAnalysisByID(ByVal VendorRiskAnalysisID As Integer) As VendorRiskAnalysis
        Return DataServicesFactory.GetVendorDataservice.GetVendorRiskAnalysisByID(VendorRiskAnalysisID)
    End Function

    Public Shared Function GetVendorToVendorRiskAnalysisByRiskAnalysisID(ByVal RiskAnalysisID As Integer, ByVal VendorID As Integer) As VendorToVendorRiskAnalysis
        Return DataServicesFactory.GetVendorDataservice.GetVendorToVendorRiskAnalysisByRiskAnalysisID(RiskAnalysisID, VendorID)
    End Function

    Public Shared Function GetRiskSettings(ByVal VendorRiskAnalysisSettingsID As Integer?, Optional ByVal RiskCodeFormat As String = Nothing) As VendorRiskAnalysisSetting
        Dim _VendorRiskAnalysisSetting As VendorRiskAnalysisSetting = Nothing

        If VendorRiskAnalysisSettingsID.GetValueOrDefault(0) = 0 Then
            ' A null or zero ID means the current settings.
            _VendorRiskAnalysisSetting = GetCurrentRiskSettings()
        Else
            _VendorRiskAnalysisSetting = DataServicesFactory.GetVendorDataservice.GetRiskAnalysisSettingByID(VendorRiskAnalysisSettingsID.GetValueOrDefault(0))
        End If

        ' When no settings are found, defaults are built. Loaded settings have their column
        ' order fixed before column fields are filled.
        If _VendorRiskAnalysisSetting Is Nothing Then
            _VendorRiskAnalysisSetting = New VendorRiskAnalysisSetting
            _VendorRiskAnalysisSetting.PopulateDefaultValues()
            _VendorRiskAnalysisSetting.PopulateColumnFields(RiskCodeFormat)
        Else
            _VendorRiskAnalysisSetting.FixColumnOrder()
            _VendorRiskAnalysisSetting.PopulateColumnFields(RiskCodeFormat)
        End If

        Return _VendorRiskAnalysisSetting

    End Function

#End Region

#Region "Private functions"

    ''' <summary>
    ''' Returns 0 rather than dividing by zero. A zero numerator gives 0 either way.
    ''' </summary>
    Private Function SafeDivide(ByVal numerator As Double, ByVal denominator As Double) As Double
        If (numerator = 0 Or denominator = 0) Then
            Return 0
        Else
            Return numerator / denominator
        End If
    End Function

    ''' <summary>
    ''' An empty array returns 0. {2, 4, 9} gives 15 / 3 = 5.
    ''' </summary>
    Private Function Average(ByVal dblData() As Double) As Double
        Dim total As Double = 0
        For i As Integer = 0 To dblData.Length - 1
            total = total + dblData(i)
        Next

        Return SafeDivide(total, dblData.Length)
    End Function

#End Region

#Region "Adds investigation count to vendor risk analysis"
    ''' <summary>
    ''' Calculate the standard deviation
    ''' </summary>
    ''' <remarks>This was done as a function since it will get used again in determining the Outliers in the next risk analysis setting.</remarks>
    ''' <param name="dblData"></param>
    ''' <returns></returns>
    Public Function CalculateStandardDeviation(ByVal dblData() As Double) As Double
        ' Hold the total of the (Data Element - Average)^2 
        Dim dblSumOfDifferencesSquared As Double = 0
        ' Hold the mean/average
        Dim dblAverage As Double = 0


        ' Do not divide by zero
        If dblData.Length = 0 Then Return 0

        ' Calc the Average
        dblAverage = Average(dblData)

        ' Calc the total of the (Data Element - Average)^2 
        For i As Integer = 0 To dblData.Length - 1
            ' CDec rounds each running sum to Decimal. A sum beyond Decimal's range raises
            ' OverflowException. Population example: {2,4,4,4,5,5,7,9} has mean 5 and squared
            ' differences summing to 32, and 32 / 8 = 4 gives a deviation of 2.
            dblSumOfDifferencesSquared = CDec(dblSumOfDifferencesSquared + ((dblData(i) - dblAverage) ^ 2))
        Next

        ' Calc the standard deviation (using the population formula) 
        Return Math.Sqrt(SafeDivide(dblSumOfDifferencesSquared, dblData.Length))

    End Function

    ' Calc the Relative Standard Deviation of the vendor's price for similar fi types against the FI Type's NTE amount. 
    ' This will help identify abnormalities in the vendor signing prices.  
    Private Function CalcLowVarianceCompareToNTE(ByVal VendorFIs As List(Of FoodInstrument), ByVal FITypes As List(Of Integer?), ByVal PeerGroupID As Integer, ByVal StartDate As Date) As Double
        Dim dblAverage As Double
        ' i indexes dblFITypeNTEs in the same order as FITypes.
        Dim i As Integer

        ' Loop though each food instrument type
        Dim dblFITypeNTEs(FITypes.Count - 1) As Double

        ' A Nothing entry in FITypes fails the conversion to Integer.
        For Each FIType As Integer In FITypes

            ' Get the NTE for the FI Type
            'In some instances, .03415 is returned from the below call.
            Dim dblFITypeNTE As Decimal
            dblFITypeNTE = NTEFoodInstrumentType.GetNteAmount(FIType, PeerGroupID, StartDate)

            ' Get a list of the fi's with the current fi type
            Dim FIsPerFIType As IOrderedEnumerable(Of FoodInstrument) = From f As FoodInstrument In VendorFIs Where f.FoodInstrumentTypeID = FIType Order By f.PaidAmount

            ' Store all the prices paid for FIs of the same FI type in an array
            Dim dblFITypePrices As Double() = FIsPerFIType.Select(Function(f) Convert.ToDouble(f.PaidAmount.Value)).ToArray()

            dblAverage = Average(dblFITypePrices)

            If dblFITypeNTE > 0 Then
                ' Calc how different the average price paid for a fi type is from the NTE of that same fi type                           
                dblFITypeNTEs(i) = (Math.Abs((dblAverage / dblFITypeNTE) - 1)) * 100
            End If
            ' i moves on even when a type has no NTE above zero. That type leaves 0 in its
            ' slot but still counts in the average below.
            i = i + 1
        Next

        ' Return the average of the relative standard deviations
        Dim dblAllFITypeNTEs As Double = Average(dblFITypeNTEs)

        ' This is the mean percent distance of average paid price from NTE, per FI type. For
        ' example, averages of 45 and 55 against an NTE of 50 give 10 each, and a third type
        ' with no NTE adds 0, so the result is 20 / 3, about 6.67. A type with an NTE but no
        ' checks averages 0 and scores 100.
        Return dblAllFITypeNTEs
    End Function

    ' Calc the Average FI Price Compared to FI Type NTE.  If a vendor's average price is 90% or more of the NTE, then increase the risk score.
    Private Function CalcAveragePriceComparedToNTE(ByVal VendorFIs As List(Of FoodInstrument), ByVal PeerGroupID As Integer, ByVal StartDate As Date) As Double
        ' The result is the share of checks at or above 90% of their NTE: 9 of 20 gives 45. An
        ' empty VendorFIs gives 0 / 0 as Double, which is NaN rather than an exception.
        Dim dblVendorFIsHigherThanNTE90 As Integer = 0

        For Each fi As FoodInstrument In VendorFIs

            ' Get NTE amounts
            Dim NTE90 As Decimal = NTEFoodInstrumentType.GetNteAmount(fi.FoodInstrumentTypeID, PeerGroupID, StartDate)

            ' A missing PresentmentAmount makes this Nothing, and the If below then treats the
            ' check as under 90. An NTE of 0 gives Infinity, which is counted, or NaN for a
            ' zero amount, which is not.
            Dim PercentOfNTE As Double? = ((CType(fi.PresentmentAmount, Double?) / CDbl(NTE90)) * 100)

            'decrease the PercentOfNTE from 100 to 90.
            If (PercentOfNTE >= 90) Then
                dblVendorFIsHigherThanNTE90 = dblVendorFIsHigherThanNTE90 + 1
            End If

        Next
        'Function is changed, so it return the percentage of the Vendor FIs that are more than 90% of their NTE.
        'Percentage of all vendor FIs
        Return CDbl(dblVendorFIsHigherThanNTE90) / CDbl(VendorFIs.Count) * 100

    End Function

    ' Calc the Percent of High Priced Checks.  If a 50% of the vendor's checks are paid more than $50 (regardless of FI Type), then increase the risk score.
    Private Function CalcPercentOfHighPricedChecks(ByVal VendorFIs As List(Of FoodInstrument)) As Decimal
        ' Only amounts strictly above 50 count: 12 of 40 gives 30. An empty VendorFIs gives
        ' 0.
        Dim intHighPriceChecks As Integer = 0
        For Each fi As FoodInstrument In VendorFIs
            If (fi.PresentmentAmount > 50) Then intHighPriceChecks = intHighPriceChecks + 1
        Next

        'changed dbl to decimal
        Return CDec(SafeDivide(CDbl(intHighPriceChecks), CDbl(VendorFIs.Count)) * 100)

    End Function

    'Added New Function CalcHighPercentAtSamePrice
    ' Calc the High Percent At The Same Price.  The vendor's checks with the same OR slightly differing values 
    '  MUST sum up to be 30% or higher of that vendor's total payments for that fi type.
    '
    'e.g. A vendor has 100 WIC checks. Twenty six checks of type "Infant Formula" are paid @ Something like $10. Eventhough the values did not
    '       match, but since they are very close to each other (within .25) their total sum is 30% or higher than all other "Infant Formula" paid @ $10.
    Private Function CalcHighPercentAtSamePrice(ByVal VendorFIs As List(Of FoodInstrument), ByVal FITypes As List(Of Integer?)) As Decimal
        Dim bandPercent As Double
        Dim intHighPercentAtSamePrice As Decimal
        Dim price As Double
        Dim lastCountedPrice As Double
        Dim cents As Double


        For Each FIType As Integer In FITypes
            'Get a list of the fi's with the current fi type ("Voucher Checks", "Payment Authorization Checks", "Food Instrument Replacement Checks", "Reimbursement Checks".)
            Dim FIsPerFIType As IOrderedEnumerable(Of FoodInstrument) = From f As FoodInstrument In VendorFIs Where f.FoodInstrumentTypeID = FIType Order By f.PaidAmount

            ' Store all the prices paid for FIs of the same FI type in an array
            Dim FIPrice As Double() = FIsPerFIType.Select(Function(f) Convert.ToDouble(f.PaidAmount.Value)).ToArray()


            Dim dblVendorFIsWithSamePrice As Double() = New Double(0) {}
            lastCountedPrice = 0
            For Each f As Double In FIPrice

                price = f
                If (price + 0.25 > lastCountedPrice) Then
                    lastCountedPrice = price
                    'get the cents portion of the price
                    cents = price - Fix(price)

                    ' The cents part picks a quarter-dollar band within the same whole dollar,
                    ' and every price of this type in that band is counted. For example, 12.40
                    ' picks the band above 12.25 and below 12.51, which takes 12.30, 12.40,
                    ' 12.45 and 12.50.
                    Select Case cents
                        Case Is <= 0.25
                            'add all 0 values found together
                            dblVendorFIsWithSamePrice = FIPrice.Where(Function(c) c >= Fix(price) And c < Fix(price) + 0.26).ToArray()
                        Case Is <= 0.5
                            'add all .25 values found together
                            dblVendorFIsWithSamePrice = FIPrice.Where(Function(c) c > Fix(price) + 0.25 And c < Fix(price) + 0.51).ToArray()
                        Case Is <= 0.75
                            'add all .5 values found together
                            dblVendorFIsWithSamePrice = FIPrice.Where(Function(c) c > Fix(price) + 0.5 And c < Fix(price) + 0.76).ToArray()
                        Case Else
                            'add all .75 values found together
                            dblVendorFIsWithSamePrice = FIPrice.Where(Function(c) c > Fix(price) + 0.75 And c < Fix(price) + 1).ToArray()
                    End Select

                    ' This is the band's share of this FI type's checks, as a percent: 4 of 10
                    ' checks gives 40. Only the highest share over every price and every FI
                    ' type is kept.
                    bandPercent = dblVendorFIsWithSamePrice.Count / FIPrice.Count * 100
                    'get the sums of all 0 values together, .25 together, .5 together, and .75 together and compare the sum as a percentage of total
                    'Checks paid that pay type fi. Return the sum that matches the highest percentage as a percentage value
                    If bandPercent > intHighPercentAtSamePrice Then
                        intHighPercentAtSamePrice = bandPercent
                    End If
                End If
            Next
        Next
        ' Returns 0 when FITypes is empty or no type has checks.
        Return intHighPercentAtSamePrice

    End Function

    Private Function GetQuartlyWICSales(ByVal VendorID As Integer, ByVal Quarter As Integer, ByVal Year As String) As Decimal
        Dim result As Decimal
        Dim fis As New List(Of FoodInstrument)


        ' Make sure they selected something valid 
        Select Case Quarter
            ' A Quarter outside 1 to 4 matches no case. fis stays empty and the method returns
            ' 0.
            Case 1
                ' These strings become Dates under the invariant culture, so they read as
                ' month/day/year whatever the current culture is.
                fis = GetVendorFIs(VendorID, Date.Parse("1/1/" & Year, CultureInfo.InvariantCulture), Date.Parse("3/31/" & Year, CultureInfo.InvariantCulture))
            Case 2
                fis = GetVendorFIs(VendorID, Date.Parse("4/1/" & Year, CultureInfo.InvariantCulture), Date.Parse("6/30/" & Year, CultureInfo.InvariantCulture))
            Case 3
                fis = GetVendorFIs(VendorID, Date.Parse("7/1/" & Year, CultureInfo.InvariantCulture), Date.Parse("9/30/" & Year, CultureInfo.InvariantCulture))
            Case 4
                fis = GetVendorFIs(VendorID, Date.Parse("10/1/" & Year, CultureInfo.InvariantCulture), Date.Parse("12/31/" & Year, CultureInfo.InvariantCulture))
        End Select

        'Totals the dollar amounts of the selected quarter
        If fis.Count > 0 Then
            For Each f As FoodInstrument In fis
                result = result + f.PaidAmount
            Next
        End If

        Return result

    End Function

    ' Calc the Number of Runs of 3 or More Consecutively Numbered checks.  Ie, if check numbers 3490 - 3500 are from the same vendor, count it as one occurance.
    Private Function CountSeriesOfConsecutiveCheckNumbers(ByVal VendorFIs As List(Of FoodInstrument)) As Integer

        Dim intCountOfConsecutiveChecks As Integer = 0, intCheckNumberCount As Integer = 0
        ' The previous number starts at 0, so the first check always starts a count of 1. A
        ' repeated serial has a difference of 0 and extends the current run.
        Dim decCurrentCheckNumber As Decimal = 0, decPreviousCheckNumber As Decimal = 0

        ' Order the fi's by serial number        
        Dim FIsOrderedBySerialNum As List(Of FoodInstrument) = (From _FI As FoodInstrument In VendorFIs Order By _FI.SerialNumber).ToList

        ' Loop through the fis and see if multiple checks b/n the fis are in the same vendor are consecutively numbered.          
        For Each f As FoodInstrument In FIsOrderedBySerialNum

            decCurrentCheckNumber = f.SerialNumber

            ' Check if this check number + previous check are close together. If so, mark it down and the next time it happens, increase it once more.    
            ' This is so we'll not increase the count if only two fi's are consecutively numbered.
            If ((decCurrentCheckNumber - decPreviousCheckNumber) > 1) Then
                ' A run is counted only when a gap of more than 1 closes it and it held 3 or
                ' more checks. The last run is checked after the loop. For example, serials
                ' 100, 101, 200, 201, 202 give one run, and 3490 to 3500 also give one.
                If (intCheckNumberCount > 2) Then intCountOfConsecutiveChecks = intCountOfConsecutiveChecks + 1
                intCheckNumberCount = 1
            Else
                intCheckNumberCount = intCheckNumberCount + 1
            End If

            ' Make note of the last check number.
            decPreviousCheckNumber = decCurrentCheckNumber
        Next
        ' Picks up on counts in a series of 3 or more still being calculated before all fis are processed.
        If (intCheckNumberCount > 2) Then intCountOfConsecutiveChecks = intCountOfConsecutiveChecks + 1

        Return intCountOfConsecutiveChecks
    End Function
#End Region

End Class
