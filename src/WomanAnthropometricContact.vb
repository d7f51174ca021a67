' Represents a woman's weight and height contact during pregnancy, built on AnthropometricContact,
' and derives pregnancy measures from it. The linked Pregnancy is found lazily: from the cache
' when its ID is known, otherwise through the certification data service by WomanID and
' MeasurementDate, and the ID is stored after the first hit. Most calculated properties start from
' CurrentWeeksGestation (measurement date against the latest EDD) and WeightGroup (taken from the
' pregnancy). They feed the reference weight-gain lines, the gain checks, and an LMS-style
' percentile built from cached weight-to-gestation statistics. Several members read the
' m_Pregnancy field instead of the Pregnancy property, so they see a pregnancy only after that
' property has been read or set.
Imports System.Runtime.Serialization
Imports Tormevo.Framework
Imports Tormevo.WebServices.ClientProxies
Imports Tormevo.Model.Utility
Imports Tormevo.Common.Extensions

<DataContract()>
Partial Public Class WomanAnthropometricContact
    Inherits AnthropometricContact


    ''' <summary>
    ''' Zero means no woman is linked; the Woman getter uses the cache only when this is above zero.
    ''' </summary>
    Private _WomanID As Integer
    ''' <summary>
    ''' Needs a woman for each of these contacts
    ''' </summary>
    ''' <remarks>This is mandatory</remarks>
    <DataMember()>
    Public Property WomanID() As Integer
        Get
            Return Me._WomanID
        End Get
        Set(ByVal value As Integer)
            Me._WomanID = value
        End Set
    End Property

#Region "Constructor"
    Private m_NormalWeeksOfGestation As Integer
    ''' <summary>
    ''' Leaves every contact field at the base defaults; only the normal term of 40 weeks is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_NormalWeeksOfGestation = 40
    End Sub

    ''' <summary>
    ''' Prepares a new contact for entry: today's dates, height and weight not entered, and audit
    ''' fields from the logged-in user. AppUser.LoggedInUser must not be Nothing, because its ID is
    ''' read directly.
    ''' </summary>
    Public Sub New(ByVal WomanID As Integer)

        MyBase.New()
        m_NormalWeeksOfGestation = 40
        Me.WomanID = WomanID

        MyBase.IsMeasurementStandard = True

        'default values
        Me.ContactDate = TormevoDate.Today
        Me.MeasurementDate = TormevoDate.Today
        ' Zero-valued NotEntered measures keep Height and Weight non-Nothing, so later
        ' calculations that dereference Weight can run on a fresh contact.
        Me.Height = New Length(MeasurementType.NotEntered, 0)
        Me.Weight = New Weight(MeasurementType.NotEntered, 0)
        Me.MeasurementCollectedByAppUserID = AppUser.LoggedInUser.ID
        Me.CreatedDate = TormevoDateTime.Now
        Me.CreatedByAppUserID = AppUser.LoggedInUser.ID
        Me.CreatedByAppUser = AppUser.LoggedInUser
        Me.LastModifiedByAppUserID = AppUser.LoggedInUser.ID
        Me.LastModifiedByAppUser = AppUser.LoggedInUser
        Me.LastModifiedDate = TormevoDateTime.Now
        ' With no deferred reason, AgeAtMeasurement uses MeasurementDate rather than ContactDate.
        Me.lkHeightWeightDeferredReasonID = Nothing
        Me.HeightWeightDeferredReason = Nothing
    End Sub
#End Region


    ''' <summary>
    ''' An ID of zero means the pregnancy is still unresolved, and the getter then queries the data
    ''' service on every read until one is found.
    ''' </summary>
    Private m_PregnancyID As Integer
    Private m_Pregnancy As Pregnancy
    ''' <summary>
    ''' Whilst there should only be one Pregnancy related to this Woman, use the pregnancy ID just as a reference, 
    ''' but use WomanID to find all Preg data 
    ''' </summary>
    <DataMember()>
    Public Property Pregnancy() As Pregnancy
        Get

            ' Each read with a known ID fetches from the cache again, so m_Pregnancy is replaced
            ' by the cached instance even after the setter stored a different object.
            If (m_PregnancyID <> 0) Then
                'we know the pregnancyID, resolve it against the cache
                m_Pregnancy = Cache.Retrieve(Of Pregnancy)(m_PregnancyID)

            Else
                'we have to attempt a DB call to see if we get a hit
                m_Pregnancy = DataServicesFactory.GetCertificationDataService().GetPregnancyByWomanIdAndMeasurementDate(Me.WomanID, MeasurementDate)

                If (Not m_Pregnancy Is Nothing) Then
                    'store the PregnancyId
                    m_PregnancyID = m_Pregnancy.ID
                End If
            End If

            Return m_Pregnancy
        End Get

        Set(ByVal value As Pregnancy)
            ' Assigning Nothing clears only the object and keeps the old ID, so the next read
            ' reloads that pregnancy from the cache.
            m_Pregnancy = value
            If (Not value Is Nothing) Then
                m_PregnancyID = value.ID
            End If
        End Set
    End Property



    Private m_Woman As Woman
    Public Property Woman() As Woman
        Get
            ' Whenever WomanID is positive, the cached woman replaces any object given to the
            ' setter; the setter's object is returned only while WomanID is zero or negative.
            If (WomanID > 0) Then
                m_Woman = Cache.Retrieve(Of Woman)(WomanID)
            End If
            Return m_Woman
        End Get
        Set(ByVal value As Woman)
            ' Setting a woman also sets WomanID, so later reads resolve through the cache.
            m_Woman = value
            If (Not value Is Nothing) Then
                WomanID = value.ID
            End If
        End Set
    End Property


    'Calculated fields
    Public ReadOnly Property ExpectedWeightGain() As Weight
        Get
            ' Reads the m_Pregnancy field, so the result is zero unless the pregnancy was read or
            ' set beforehand.
            Dim WomanAverageWeightGainInOunces As Decimal = 0

            If (Not m_Pregnancy Is Nothing) Then
                ' A missing fetus count is written back as 1 on the pregnancy object itself, so
                ' the change stays on that shared instance.
                m_Pregnancy.InfantFetusCount = If(m_Pregnancy.InfantFetusCount, 1)
                WomanAverageWeightGainInOunces = GetWomanAverageWeightGainInOunces(m_Pregnancy.InfantFetusCount)
            End If
            ' Convert.ToInt32 rounds the decimal ounces to the nearest integer, with ties going to
            ' the even value.
            Return New Weight(MeasurementType.Standard, 0, Convert.ToInt32(WomanAverageWeightGainInOunces))
        End Get
    End Property

    ''' <summary>
    ''' Counts back from a 40-week term: weeks from the measurement to the latest EDD are subtracted
    ''' from 40. Example: a span of 12 weeks gives 28. A measurement after the EDD, or more than 40
    ''' weeks before it, gives 0.
    ''' </summary>
    Public ReadOnly Property CurrentWeeksGestation As Integer
        Get
            If (Me.Pregnancy IsNot Nothing AndAlso Me.Pregnancy.LatestEDD.HasValue) Then
                Dim weeksGestation As Integer
                'If EDD is greater then the measurement date then calculate the weeksGestation otherwise return 0 by default
                If (MeasurementDate <= Pregnancy.LatestEDD) Then
                    Dim pAgeAtMeasurement As New Age(MeasurementDate, Pregnancy.LatestEDD)
                    weeksGestation = (40 - pAgeAtMeasurement.AgeInWeeks)
                End If
                If weeksGestation > 0 Then
                    Return weeksGestation
                End If
            End If
            Return 0
        End Get
    End Property


    Public ReadOnly Property IsExpectedWeightGainBelowLowSlope As Boolean
        Get
            Dim ResultValue As Boolean = False
            ' Calling CurrentWeeksGestation reads Me.Pregnancy, which loads m_Pregnancy before
            ' IsTotalWeightGainNegative reads that field below.
            Dim RefLowWeight As Weight = GetRefrenceLowWeightGain(Me.CurrentWeeksGestation)

            'TotalWeightGain
            If IsTotalWeightGainNegative = False Then
                ' TotalWeightGain is an absolute difference, so the guard above keeps a weight
                ' loss from being compared as if it were a gain.
                If TotalWeightGain.TotalWeightInGrams < RefLowWeight.TotalWeightInGrams Then
                    ResultValue = True
                End If
            End If

            Return ResultValue
        End Get
    End Property

    Public ReadOnly Property IsExpectedWeightGainAboveTopSlope As Boolean
        Get
            Dim ResultValue As Boolean = False
            ' Despite its name, RefLowWeight holds the high reference line here.
            Dim RefLowWeight As Weight = GetRefrenceHighWeightGain(Me.CurrentWeeksGestation)

            'TotalWeightGain
            If IsTotalWeightGainNegative = False Then
                If TotalWeightGain.TotalWeightInGrams > RefLowWeight.TotalWeightInGrams Then
                    ResultValue = True
                End If
            End If

            Return ResultValue
        End Get
    End Property


    Public ReadOnly Property WeightToGestationPercentile() As Decimal
        Get
            Dim weightGestationpercentile As Decimal
            If Me.Weight IsNot Nothing Then
                Dim _WeightToGestationList As List(Of WeightToGestation)
                ' CurrentWeeksGestation is a non-negative integer, so the narrower window below
                ' applies only when gestation is 0.
                Dim _indexMasterValue As Decimal = CurrentWeeksGestation

                'Applying conditions for getting List values
                If _indexMasterValue < 0.5 Then
                    ' Takes rows of the same weight group up to the window limit, sorted with the
                    ' latest week first. Index 0 becomes the upper bracket and index 1 the lower.
                    ' Example: with weekly rows and 20 weeks, the list starts 21 then 20.
                    _WeightToGestationList = (From i As WeightToGestation In GetWeightToGestationStatistics
                                              Where i.GestationInWeeks <= (_indexMasterValue + 0.5) AndAlso i.Type = WeightGroup
                                              Select i Order By i.GestationInWeeks Descending).ToList
                Else
                    _WeightToGestationList = (From i As WeightToGestation In GetWeightToGestationStatistics
                                              Where i.GestationInWeeks <= _indexMasterValue + 1 AndAlso i.Type = WeightGroup
                                              Select i Order By i.GestationInWeeks Descending).ToList
                End If

                Try
                    If Not _WeightToGestationList Is Nothing AndAlso _WeightToGestationList.Count > 1 Then
                        ' Grams are divided by 1000 to give kilograms. Fewer than two rows leaves
                        ' the percentile at 0, and the result is rounded to a whole number with
                        ' halves going away from zero.
                        weightGestationpercentile = Math.Round(GetWeightToGestationPercentile(_WeightToGestationList(1), _WeightToGestationList(0), _indexMasterValue, (Me.Weight.TotalWeightInGrams / 1000)), 0, MidpointRounding.AwayFromZero)
                    End If
                Catch ex As Exception
                    ' Any arithmetic failure in the LMS maths, such as L of zero or a decimal
                    ' overflow, is reported as percentile 0.
                    weightGestationpercentile = 0
                End Try
            Else
                weightGestationpercentile = 0
            End If

            Return weightGestationpercentile
        End Get
    End Property

    Private Function GetWeightToGestationPercentile(_low As WeightToGestation, _high As WeightToGestation, _GestationInWeeks As Decimal, Measurement As Decimal) As Decimal
        Dim Mprocess As Decimal
        Dim SProcess As Decimal
        Dim Lprocess As Decimal
        Dim Zprocess As Decimal
        Dim Zp As Decimal
        Dim _return As Decimal
        Dim _Lprocess As Decimal
        Dim _Sprocess As Decimal
        Dim _Mprocess As Decimal

        ' The /100 and *100 cancel, so each parameter is low + (high − low) × (weeks past the low
        ' row). With rows one week apart, this is linear interpolation between the two rows.
        _Mprocess = ((_high.M - _low.M) / 100) * ((_GestationInWeeks - _low.GestationInWeeks) * 100) + _low.M
        _Sprocess = ((_high.S - _low.S) / 100) * ((_GestationInWeeks - _low.GestationInWeeks) * 100) + _low.S
        _Lprocess = ((_high.L - _low.L) / 100) * ((_GestationInWeeks - _low.GestationInWeeks) * 100) + _low.L

        Mprocess = _Mprocess
        Lprocess = _Lprocess
        SProcess = _Sprocess
        ' LMS z-score: ((X/M)^L − 1)/(L×S). The ^ operator works in Double, and CDec converts the
        ' result back.
        Zprocess = (CDec((Measurement / Mprocess) ^ Lprocess) - 1) / (Lprocess * SProcess)
        ' Together with the next line this gives 100 × ConvertZtoP(z). Example: z = 0 gives P =
        ' 0.5, which is the 50th percentile.
        Zp = 100.0 * (1 - ConvertZtoP(Zprocess))
        Zp = 100 - Zp

        _return = Zp

        Return _return
    End Function

    ''' <summary>
    ''' Approximates the standard normal cumulative probability with a polynomial in t, computed on
    ''' |z| and mirrored for negative z. Example: z = 0 gives t = 1, the polynomial sums to about
    ''' 1.2533, and c = 1 − 0.39894 × 1.2533 ≈ 0.5.
    ''' </summary>
    Private Function ConvertZtoP(Z As Decimal) As Decimal

        Dim Zabs As Decimal = 0
        Dim t As Decimal = 0
        Dim c As Decimal = 0
        Zabs = Math.Abs(Z)
        t = 1 / (1 + 0.2316419D * Zabs)
        c = 1 - (1 / CDec(Math.Sqrt(2 * CDec(Math.PI.ToString())))) * CDec(Math.Exp(-Zabs * Zabs / 2)) * (0.31938153D * t + -0.356563782D * t * t + 1.781477937D * CDec(t ^ 3) + -1.821255978D * CDec(t ^ 4) + 1.330274429D * CDec(t ^ 5))

        If Z < 0 Then
            Return 1 - c
        End If

        Return c
    End Function

    ''' <summary>
    ''' Returns the lower reference gain as a piecewise straight line in pounds, multiplied by 16
    ''' and passed as ounces. It applies only to a singleton pregnancy; with no pregnancy, a null
    ''' count, or two or more fetuses, the slope and intercept stay 0 and the result is 0.
    ''' </summary>
    Public Function GetRefrenceLowWeightGain(ByVal WeeksGestation As Integer) As Weight
        Dim ResultValue As Decimal = 0
        Dim slope As Decimal = 0
        Dim Yintercept As Decimal = 0
        ' A null InfantFetusCount makes the lifted comparison Nothing, which the If below treats
        ' as False.
        Dim NumberOfFetal = Me.Pregnancy IsNot Nothing AndAlso Me.Pregnancy.InfantFetusCount < 2
        If NumberOfFetal Then

            Select Case WeeksGestation
                ' After week 13 the line runs from (13, rate) to (40, MasterValue). Example for
                ' group 2: slope = 22.8/27 ≈ 0.844 and intercept ≈ −8.78, so week 20 gives about
                ' 8.11 lb, or about 129.8 oz.
                Case Is > 13
                    Dim RefRateOfWeightGainLBS As Decimal = 0
                    Dim MasterValue As Decimal = 0
                    Dim X1 As Decimal = 13
                    Dim X2 As Decimal = 40
                    ' A WeightGroup outside 1–4 leaves both values at 0, which makes the line flat
                    ' at zero.
                    Select Case WeightGroup
                        Case 1
                            MasterValue = 28
                            RefRateOfWeightGainLBS = 2.2D
                        Case 2
                            MasterValue = 25
                            RefRateOfWeightGainLBS = 2.2D
                        Case 3
                            MasterValue = 15
                            RefRateOfWeightGainLBS = 2.2D
                        Case 4
                            MasterValue = 11
                            RefRateOfWeightGainLBS = 1.1D
                    End Select
                    slope = (MasterValue - RefRateOfWeightGainLBS) / (X2 - X1)
                    Yintercept = MasterValue - (slope * X2)
                ' Weeks 3 to 13 use the line from (2, 0) to (13, rate). Example for group 1: slope
                ' 0.2 and intercept −0.4, which give 2.2 lb at week 13 and 0 at week 2.
                Case Is > 2
                    Dim RefRateOfWeightGainLBS As Decimal = 0
                    Dim MasterValue As Decimal = 0
                    Dim X1 As Decimal = 2
                    Dim X2 As Decimal = 13
                    Select Case WeightGroup
                        Case 1
                            RefRateOfWeightGainLBS = 2.2D
                            MasterValue = 0
                        Case 2
                            RefRateOfWeightGainLBS = 2.2D
                            MasterValue = 0
                        Case 3
                            RefRateOfWeightGainLBS = 2.2D
                            MasterValue = 0
                        Case 4
                            RefRateOfWeightGainLBS = 1.1D
                            MasterValue = 0
                    End Select
                    slope = (RefRateOfWeightGainLBS - MasterValue) / (X2 - X1)
                    Yintercept = RefRateOfWeightGainLBS - (slope * X2)
                ' Weeks 1 and 2, like zero or negative weeks, produce no gain.
                Case Is > 0
                    slope = 0
                    Yintercept = 0
            End Select
        End If
        Dim ResultValueInOunces As Decimal = ((slope * WeeksGestation) + Yintercept) * 16
        Return New Weight(MeasurementType.Standard, ResultValueInOunces)
    End Function
    ''' <summary>
    ''' Mirrors the low reference with higher end points. Example for group 2: week 40 gives 35 lb
    ''' (560 oz) and week 13 gives 6.6 lb.
    ''' </summary>
    Private Function GetRefrenceHighWeightGain(ByVal WeeksGestation As Integer) As Weight
        Dim ResultValue As Decimal = 0
        Dim slope As Decimal = 0
        Dim Yintercept As Decimal = 0
        Dim NumberOfFetal = Me.Pregnancy IsNot Nothing AndAlso Me.Pregnancy.InfantFetusCount < 2
        If NumberOfFetal Then
            Select Case WeeksGestation
                Case Is > 13
                    Dim RefRateOfWeightGainLBS As Decimal = 0
                    Dim MasterValue As Decimal = 0
                    Dim X1 As Decimal = 13
                    Dim X2 As Decimal = 40
                    Select Case WeightGroup
                        Case 1
                            MasterValue = 40
                            RefRateOfWeightGainLBS = 6.6D
                        Case 2
                            MasterValue = 35
                            RefRateOfWeightGainLBS = 6.6D
                        Case 3
                            MasterValue = 25
                            RefRateOfWeightGainLBS = 6.6D
                        Case 4
                            MasterValue = 20
                            RefRateOfWeightGainLBS = 4.4D
                    End Select
                    slope = (MasterValue - RefRateOfWeightGainLBS) / (X2 - X1)
                    Yintercept = MasterValue - (slope * X2)
                Case Is > 2
                    Dim RefRateOfWeightGainLBS As Decimal = 0
                    Dim MasterValue As Decimal = 0
                    Dim X1 As Decimal = 2
                    Dim X2 As Decimal = 13
                    Select Case WeightGroup
                        Case 1
                            RefRateOfWeightGainLBS = 6.6D
                            MasterValue = 0
                        Case 2
                            RefRateOfWeightGainLBS = 6.6D
                            MasterValue = 0
                        Case 3
                            RefRateOfWeightGainLBS = 6.6D
                            MasterValue = 0
                        Case 4
                            RefRateOfWeightGainLBS = 4.4D
                            MasterValue = 0
                    End Select
                    slope = (RefRateOfWeightGainLBS - MasterValue) / (X2 - X1)
                    Yintercept = RefRateOfWeightGainLBS - (slope * X2)
                Case Is > 0
                    slope = 0
                    Yintercept = 0
            End Select
        End If
        Dim ResultValueInOunces As Decimal = ((slope * WeeksGestation) + Yintercept) * 16
        Return New Weight(MeasurementType.Standard, ResultValueInOunces)
    End Function

    'Calculated fields
    Public ReadOnly Property GestationPeriod As Integer
        Get
            ' Groups weeks into trimesters: 1–13 gives 1, 14–28 gives 2, 29 and above gives 3, and
            ' 0 gives 0. Example: 28 weeks gives 2.
            Dim currentweeksgestaion = CurrentWeeksGestation

            Select Case currentweeksgestaion
                Case Is > 28
                    Return 3
                Case Is > 13
                    Return 2
                Case Is > 0
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Once set to True, this flag is never reset, even if Weight or the pregnancy changes later on
    ''' the same instance.
    ''' </summary>
    Private m_IsTotalWeightGainNegative As Boolean
    Public ReadOnly Property IsTotalWeightGainNegative() As Boolean
        Get
            ' Reads the m_Pregnancy field, so this stays False until the pregnancy has been
            ' resolved through the property. PrePregnancyWeight must not be Nothing.
            If m_Pregnancy IsNot Nothing AndAlso Me.Weight.TotalWeightInGrams < m_Pregnancy.PrePregnancyWeight.TotalWeightInGrams Then
                m_IsTotalWeightGainNegative = True
            End If
            Return m_IsTotalWeightGainNegative
        End Get
    End Property

    Public ReadOnly Property TotalWeightGain() As Weight
        Get
            Dim WomenWeightGain = New Weight(MeasurementType.NotEntered, 0)

            ' The Pregnancy read here loads m_Pregnancy, which the next line uses. With no
            ' recorded pre-pregnancy weight, the gain stays zero.
            If Me.Pregnancy IsNot Nothing AndAlso Me.Pregnancy.PrePregnancyWeight.TotalWeightInGrams > 0 Then
                ' The absolute value reports a loss as a positive amount, so callers check
                ' IsTotalWeightGainNegative separately.
                Dim getWeightGain = Math.Abs(Me.Weight.TotalWeightInGrams - m_Pregnancy.PrePregnancyWeight.TotalWeightInGrams)
                WomenWeightGain = New Weight(MeasurementType.NotEntered, getWeightGain)
            End If
            Return WomenWeightGain
        End Get
    End Property
    Public ReadOnly Property TotalWeightLoss As Decimal
        Get
            Dim weightLoss As Decimal

            If Me.Pregnancy IsNot Nothing Then
                ' Positive means below pre-pregnancy weight, negative means above. Example: 70000
                ' g before and 68500 g now gives 1.5 kg.
                weightLoss = (Me.Pregnancy.PrePregnancyWeight.TotalWeightInGrams - Me.Weight.TotalWeightInGrams)

                weightLoss = (Math.Round(weightLoss, 3)) / 1000
                Return weightLoss
            Else
                weightLoss = 0
            End If

            Return weightLoss
        End Get
    End Property

    ''' <summary>
    ''' Maps WeightGroup 1–4 to a label; group 0, which occurs when no pregnancy is found, gives an
    ''' empty string.
    ''' </summary>
    Public ReadOnly Property Status As String
        Get
            Select Case WeightGroup
                Case 4
                    Return "Obese"
                Case 3
                    Return "Overweight"
                Case 2
                    Return "Normal"
                Case 1
                    Return "Underweight"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Without a pregnancy the group is 0, which the reference lines and the statistics filter
    ''' treat as no group.
    ''' </summary>
    Public ReadOnly Property WeightGroup As Integer
        Get
            If (Me.Pregnancy IsNot Nothing) Then
                Return Me.Pregnancy.GetWeightGroup
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property PerWeekWeightGain() As Weight
        Get
            Dim weeklyGain As Decimal
            If Me.Pregnancy IsNot Nothing Then
                ' A rate is computed only when weight is above the pre-pregnancy weight, today
                ' differs from the LMP date, and gestation is above zero. Otherwise the rate stays
                ' 0. Example: 160 oz gained at 20 weeks gives 8 oz per week.
                If Me.Weight.TotalWeightInGrams > (m_Pregnancy.PrePregnancyWeight.TotalWeightInGrams) AndAlso Math.Abs(DateDiff("d", TormevoDate.Today.Date, m_Pregnancy.LMP)) > 0 AndAlso CurrentWeeksGestation > 0 Then
                    weeklyGain = (((Me.Weight.TotalWeightInOunces) - (m_Pregnancy.PrePregnancyWeight.TotalWeightInOunces)) / (CurrentWeeksGestation))
                End If
            End If

            Return New Weight(MeasurementType.Standard, weeklyGain)
        End Get
    End Property

    ''' <summary>
    ''' Computes the weekly gain from the woman's contact history. The baseline is a qualifying
    ''' contact from week 13 on; when there is none, the pre-pregnancy weight since the LMP is used.
    ''' It returns Nothing when the history is empty, or when the fallback lacks an LMP or a
    ''' pre-pregnancy weight, and returns a zero weight when there is no pregnancy.
    ''' </summary>
    Public ReadOnly Property PerWeekWeightGain1() As Weight
        Get
            Dim PerWeekWeightGain As Decimal
            If Me.Pregnancy IsNot Nothing Then

                ' Me.Woman must resolve, since its history is read without a check.
                Dim listOfHistoryItems As List(Of WomanAnthropometricContactHistoryItem) = Me.Woman.GetAnthropometricContactHistoryForWoman()
                Dim listAnthropometricHistoryItems = listOfHistoryItems.OrderBy(Function(his) his.Contact.MeasurementDate).ToList

                If Not listAnthropometricHistoryItems Is Nothing Then
                    If listAnthropometricHistoryItems.Count >= 1 Then


                        'get contact closest to the 14 th week
                        Dim fourteenWeekItem As WomanAnthropometricContactHistoryItem = Nothing
                        If Me.Pregnancy.LMP IsNot Nothing Then
                            For Each historyItem As WomanAnthropometricContactHistoryItem In listAnthropometricHistoryItems
                                ' The list is in ascending date order, so the first match wins:
                                ' the earliest contact from LMP on, at 13 or more weeks, and at
                                ' least 7 days before this measurement.
                                If ((historyItem.Contact.MeasurementDate >= Me.Pregnancy.LMP.Value) And (historyItem.Contact.MeasurementDate < (DateAdd(DateInterval.Day, -6, Me.MeasurementDate)))) And (historyItem.Contact.CurrentWeeksGestation >= 13) Then
                                    fourteenWeekItem = historyItem
                                    Exit For
                                End If
                            Next
                        End If

                        'GET "PER WEEK WEIGHT GAIN" FROM WEEK 14 THRU THE END OF PREGNANCY
                        If fourteenWeekItem IsNot Nothing Then 'this Means pregnancy in 14th week (gestation ofwomen is after 13 weeks).
                            ' Days divided by 7 are rounded to whole weeks. Example: 17 days gives
                            ' 2.43, which becomes 2, so a 60 oz gain gives 30 oz per week. For
                            ' whole-day dates, the 7-day filter above keeps this at least 1.
                            Dim weekscompleted As Integer = Math.Round(DateDiff(DateInterval.Day, fourteenWeekItem.Contact.MeasurementDate, Me.MeasurementDate) / 7)

                            If Me.Weight.TotalWeightInOunces > fourteenWeekItem.Contact.Weight.TotalWeightInOunces AndAlso Math.Abs(DateDiff("d", TormevoDate.Today.Date, m_Pregnancy.LMP)) > 0 Then
                                PerWeekWeightGain = ((Me.Weight.TotalWeightInOunces - fourteenWeekItem.Contact.Weight.TotalWeightInOunces) / weekscompleted)
                            End If

                        Else
                            'PREGNANCY GESTATION IS <14 WEEKS.
                            If (Me.Pregnancy.LMP IsNot Nothing) And (Me.Pregnancy.PrePregnancyWeight IsNot Nothing) Then
                                ' Weeks are counted from the LMP. Example: 3 days rounds to 0 and
                                ' is then raised to 1, so the division below never uses zero.
                                Dim weekscompleted As Integer = Math.Round(DateDiff(DateInterval.Day, Me.Pregnancy.LMP.Value, Me.MeasurementDate) / 7)
                                If weekscompleted = 0 Then
                                    weekscompleted = 1
                                End If

                                If Me.Weight.TotalWeightInOunces > Me.Pregnancy.PrePregnancyWeight.TotalWeightInOunces AndAlso Math.Abs(DateDiff("d", TormevoDate.Today.Date, m_Pregnancy.LMP)) > 0 Then
                                    PerWeekWeightGain = ((Me.Weight.TotalWeightInOunces - Me.Pregnancy.PrePregnancyWeight.TotalWeightInOunces) / weekscompleted)
                                End If
                            Else
                                Return Nothing
                            End If
                        End If


                    Else
                        Return Nothing
                    End If
                Else

                    Return Nothing
                End If
            End If

            Return New Weight(MeasurementType.Standard, PerWeekWeightGain)
        End Get
    End Property

    ''' <summary>
    ''' Same baseline search as PerWeekWeightGain1 but with no fallback: when no contact from week
    ''' 13 on qualifies, it returns Nothing.
    ''' </summary>
    Public ReadOnly Property PerWeekWeightGain133() As Weight
        Get
            Dim PerWeekWeightGain As Decimal
            If Me.Pregnancy IsNot Nothing Then

                Dim listOfHistoryItems As List(Of WomanAnthropometricContactHistoryItem) = Me.Woman.GetAnthropometricContactHistoryForWoman()
                Dim listAnthropometricHistoryItems = listOfHistoryItems.OrderBy(Function(his) his.Contact.MeasurementDate).ToList

                If Not listAnthropometricHistoryItems Is Nothing Then
                    If listAnthropometricHistoryItems.Count >= 1 Then


                        'get contact closest to the 14 th week
                        Dim fourteenWeekItem As WomanAnthropometricContactHistoryItem = Nothing
                        If Me.Pregnancy.LMP IsNot Nothing Then
                            For Each historyItem As WomanAnthropometricContactHistoryItem In listAnthropometricHistoryItems
                                If ((historyItem.Contact.MeasurementDate >= Me.Pregnancy.LMP.Value) And (historyItem.Contact.MeasurementDate < (DateAdd(DateInterval.Day, -6, Me.MeasurementDate)))) And (historyItem.Contact.CurrentWeeksGestation >= 13) Then
                                    fourteenWeekItem = historyItem
                                    Exit For
                                End If
                            Next
                        End If

                        'GET "PER WEEK WEIGHT GAIN" FROM WEEK 14 THRU THE END OF PREGNANCY
                        If fourteenWeekItem IsNot Nothing Then 'this Means pregnancy in 14th week (gestation ofwomen is after 13 weeks).
                            Dim weekscompleted As Integer = Math.Round(DateDiff(DateInterval.Day, fourteenWeekItem.Contact.MeasurementDate, Me.MeasurementDate) / 7)

                            If Me.Weight.TotalWeightInOunces > fourteenWeekItem.Contact.Weight.TotalWeightInOunces AndAlso Math.Abs(DateDiff("d", TormevoDate.Today.Date, m_Pregnancy.LMP)) > 0 Then
                                PerWeekWeightGain = ((Me.Weight.TotalWeightInOunces - fourteenWeekItem.Contact.Weight.TotalWeightInOunces) / weekscompleted)
                            End If

                        Else

                            Return Nothing

                        End If
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End If

            Return New Weight(MeasurementType.Standard, PerWeekWeightGain)
        End Get
    End Property

#Region "Age at measurement"
    Public ReadOnly Property AgeAtMeasurement As Age
        Get
            Dim ageDate As Date = Me.MeasurementDate
            ' A deferred measurement dates the age from ContactDate; with no deferred reason,
            ' whether Nothing or 0, the comparison fails and MeasurementDate is used.
            If (Me.lkHeightWeightDeferredReasonID > 0) Then
                ageDate = Me.ContactDate
            End If
            Return New Age(Me.Woman.DateOfBirth, ageDate)
        End Get
    End Property

    Public ReadOnly Property AgeAtMeasurementDisplay As String
        Get
            ' Me.Woman must resolve, because the category and the date of birth are read directly.
            Dim pAgeAtMeasurement As Age = Me.AgeAtMeasurement

            If Me.Woman.WicCategory = WicCategory.N OrElse Me.Woman.WicCategory = WicCategory.B Then
                'Per old 608 screen and data  for new/breastffed women the age is years.  For everyone else months.
                Return pAgeAtMeasurement.AgeInYears.ToString()
            End If
            Return pAgeAtMeasurement.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Gives the base class the woman's birth date, so WomanID must point to a cached woman.
    ''' </summary>
    Protected Overrides Function GetDateOfBirth() As Date
        Return Me.Woman.DateOfBirth
    End Function
#End Region
    ''' <summary>
    '''method to get the Average WeightGain of women  for  single pregnancy.
    ''' </summary>
    Private Function GetWomanAverageWeightGainInOunces(ByVal NumberOfFetus As Integer) As Decimal
        ' For a single fetus in groups 1–4, every case returns the low reference line at the
        ' current gestation. Any other fetus count or group gives 0.
        Dim WomanAverageWeightGainInOunces As Decimal = 0
        If NumberOfFetus = 1 Then
            Select Case WeightGroup
                Case 1
                    WomanAverageWeightGainInOunces = GetRefrenceLowWeightGain(CurrentWeeksGestation).TotalWeightInOunces
                Case 2
                    WomanAverageWeightGainInOunces = GetRefrenceLowWeightGain(CurrentWeeksGestation).TotalWeightInOunces
                Case 3
                    WomanAverageWeightGainInOunces = GetRefrenceLowWeightGain(CurrentWeeksGestation).TotalWeightInOunces
                Case 4
                    WomanAverageWeightGainInOunces = GetRefrenceLowWeightGain(CurrentWeeksGestation).TotalWeightInOunces
            End Select
        End If
        Return WomanAverageWeightGainInOunces
    End Function

    Public Function GetWomanAnthropometricAuditFields() As Tuple(Of Date, String)
        ' Only a saved contact (ID above zero) calls the data service for its audit date and text;
        ' an unsaved one returns Nothing.
        Return If(ID > 0, DataServicesFactory.GetCertificationDataService().GetWomanAnthropometricAuditDetails(ID), Nothing)
    End Function
#Region "Add calculation to determine percentile for Weight to Gestation"


    Public Shared ReadOnly Property GetWeightToGestationStatistics() As List(Of WeightToGestation)
        Get

            ' Every read fetches the list again from the cache under key 0, and all instances
            ' share the same data; the percentile filters it by gestation and weight group.
            Return Cache.RetrieveList(Of WeightToGestation)(0)
        End Get
    End Property

#End Region
End Class
