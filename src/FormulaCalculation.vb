' Spreads an infant's prescribed formula quantity over the months of a food age category and turns
' it into a can count for each month. Both constructors go through Initialize, which runs
' Calculate once a certification is available, and Update reruns it when the quantity changes.
' Calculate narrows the age range to the part left open by the certification, today's date and any
' change in the subcategory's can size. It then fills FormulaDistributions, TotalNumberOfCans,
' NumberOfMonths and CalculationSummary, which stay at their defaults when no certification is
' found.
Imports Tormevo.Model.Lookup

Partial Public Class FormulaCalculation
    Inherits Object

#Region " Fields "
    Dim m_FormulaDistributions As IList(Of MonthFormula)
    Dim m_PrescribedQuantity As Decimal
    Dim m_CalculationSummary As String
    Dim m_TotalCans As Integer
    Dim m_NumberOfMonths As Integer
    Dim m_FormulaGivenAmount As FormulaGivenAmountEnum
    Dim m_AgeInMonths As Integer
    Dim m_ForGivenAgeCategory As Tormevo.Model.Lookup.FoodAgeCategory
    Dim m_Infant As Child
    Dim m_FoodSubCategory As FoodSubcategory
    Dim m_Certification As Certification
#End Region

    Public Sub New(Infant As Child, InfantsCertification As Certification, FoodSubCategory As FoodSubcategory, PrescribedQuantity As Decimal, FormulaGivenAmount As FormulaGivenAmountEnum, AgeInMonths As Integer)
        Initialize(Infant, InfantsCertification, FoodSubCategory, PrescribedQuantity, FormulaGivenAmount, AgeInMonths)
    End Sub

    ''' <summary>
    ''' The age category is stored before Initialize because Calculate reads it. The other
    ''' constructor leaves it Nothing, so the infant's own category is used.
    ''' </summary>
    Public Sub New(Infant As Child, InfantsCertification As Certification, FoodSubCategory As FoodSubcategory, PrescribedQuantity As Decimal, FormulaGivenAmount As FormulaGivenAmountEnum, AgeInMonths As Integer, ForFoodAgeCategory As Tormevo.Model.Lookup.FoodAgeCategory)
        m_ForGivenAgeCategory = ForFoodAgeCategory
        Initialize(Infant, InfantsCertification, FoodSubCategory, PrescribedQuantity, FormulaGivenAmount, AgeInMonths)
    End Sub

#Region " Properties "
    Public ReadOnly Property CalculationSummary As String
        Get
            Return m_CalculationSummary
        End Get
    End Property
    Public ReadOnly Property FormulaDistributions As IList(Of MonthFormula)
        Get
            Return m_FormulaDistributions
        End Get
    End Property

    Public ReadOnly Property TotalNumberOfCans As Integer
        Get
            Return m_TotalCans
        End Get
    End Property
    Public ReadOnly Property NumberOfMonths As Integer
        Get
            Return m_NumberOfMonths
        End Get
    End Property
#End Region

    Private Sub Initialize(Infant As Child, InfantsCertification As Certification, FoodSubCategory As FoodSubcategory, PrescribedQuantity As Decimal, FormulaGivenAmount As FormulaGivenAmountEnum, AgeInMonths As Integer)
        m_Infant = Infant
        m_FoodSubCategory = FoodSubCategory
        m_PrescribedQuantity = PrescribedQuantity
        m_FormulaGivenAmount = FormulaGivenAmount
        m_AgeInMonths = AgeInMonths
        m_Certification = InfantsCertification
        ' Without a passed or recent certification, Calculate never runs and FormulaDistributions
        ' stays Nothing.
        If m_Certification Is Nothing Then m_Certification = m_Infant.GetRecentCertification
        If Not m_Certification Is Nothing Then
            Calculate()
        End If
    End Sub

    Private Sub Calculate()
        Dim lForFoodAgeCategory As Tormevo.Model.Lookup.FoodAgeCategory
        If m_ForGivenAgeCategory Is Nothing Then
            'Infant's Food Category is being used to calculate the child's monthly calculation to visualize messages
            lForFoodAgeCategory = m_Infant.FoodAgeCategory
        Else
            lForFoodAgeCategory = m_ForGivenAgeCategory
        End If

        Dim lLowValue As Integer = lForFoodAgeCategory.LowValue
        Dim lHighValue As Integer = lForFoodAgeCategory.HighValue

        ' The range covers whole months of age: low value 0 and high value 5 span from birth to
        ' the day before the six-month birthday.
        Dim startCalendarDate As DateTime = m_Infant.DateOfBirth.AddMonths(lForFoodAgeCategory.LowValue)
        Dim lastCalendarDate As DateTime = m_Infant.DateOfBirth.AddMonths(lForFoodAgeCategory.HighValue + 1).AddDays(-1)

        ' The subcategory's default property gives the quantity one can holds on a date, and it is
        ' the divisor for every can count below.
        Dim startQuantity As Decimal = m_FoodSubCategory(startCalendarDate, startCalendarDate)
        Dim lastQuantity As Decimal = m_FoodSubCategory(lastCalendarDate, lastCalendarDate)
        ' A nonzero quantity that differs between the range's two ends means the can size changes
        ' inside the range, so the range is cut where the later quantity starts to apply.
        If (startQuantity <> lastQuantity) And (startQuantity <> 0D) Then
            Dim lTimeFrame As FoodSubcategoryAuthorization = m_FoodSubCategory.GetCurrentOrFutureTimeframeAndIncludePast6Months(startCalendarDate)
            Dim firstValidQuantityDate As Date
            ' A timeframe already running at the range start gives the day after it ends, or the
            ' range end if it has no end date. A timeframe that starts later gives its own start
            ' date.
            If lTimeFrame.StartDate < startCalendarDate Then
                If lTimeFrame.EndDate.HasValue Then
                    firstValidQuantityDate = lTimeFrame.EndDate.Value.AddDays(1)
                Else
                    firstValidQuantityDate = lastCalendarDate
                End If
            Else
                firstValidQuantityDate = lTimeFrame.StartDate
            End If

            ' Steps month by month from the last day of the first month, stopping at the
            ' certification start, at the high value or at the valid-quantity date. Example: low
            ' 0, high 5, stopping at bound 2; age 4 keeps months 3 to 5, while age 1 keeps months
            ' 0 to 2.
            Dim lCriticalDate As Date = m_Infant.DateOfBirth.AddMonths(lLowValue).AddMonths(1).AddDays(-1)
            Dim lLowValueBound As Integer = lLowValue
            While lCriticalDate < m_Certification.StartDate And lLowValueBound < lHighValue And lCriticalDate < firstValidQuantityDate
                'ensures not passed first valid quantity date
                lLowValueBound += 1
                lCriticalDate = lCriticalDate.AddMonths(1)
            End While

            'ensure the age in months is not less than the low value
            If m_AgeInMonths > lLowValueBound Then
                lLowValue = lLowValueBound + 1
                If lLowValue > lHighValue Then lHighValue = lLowValue
                startCalendarDate = m_Infant.DateOfBirth.AddMonths(lLowValue)
            Else
                lHighValue = lLowValueBound
            End If

        End If
        Dim lMonthIndex As Integer = lLowValue

        Dim lTodaysDateLimit As DateTime = TormevoDate.Today
        ' For a certification that has already started, lMonthIndex becomes the first month of age
        ' whose last day is on or after the certification start, capped at the high value. Earlier
        ' months are listed with zero cans.
        If m_Certification.StartDate <= TormevoDate.Today.Date Then
            Dim lCriticalDate As Date = m_Infant.DateOfBirth.AddMonths(lLowValue).AddMonths(1).AddDays(-1)

            While lCriticalDate < m_Certification.StartDate And lMonthIndex < lHighValue
                lMonthIndex += 1
                lCriticalDate = lCriticalDate.AddMonths(1)
            End While
            lTodaysDateLimit = lCriticalDate
        End If

        'Determine Start Date and Time Limit
        If startCalendarDate < TormevoDate.Today.Date Then
            startCalendarDate = TormevoDate.Today
        ElseIf lMonthIndex <> lLowValue Then
            startCalendarDate = startCalendarDate.AddMonths(lMonthIndex - lLowValue)
        End If
        'time limit where we will start showing quantities
        If m_FoodSubCategory(startCalendarDate, startCalendarDate) = 0 Then
            startCalendarDate = m_Infant.DateOfBirth.AddMonths(lForFoodAgeCategory.HighValue + 1).AddDays(-1)
        End If

        'Get maximum amount of time the child would be included in formula decision
        Dim monthLimit As Integer = Math.Max(lHighValue - lMonthIndex + 1, 1)

        'Determine the prescribed quantity for the child
        Dim totalCans As Integer = 0
        Dim cansToInclude As Integer = 0 'how many cans to get
        Dim leftOver As Integer = 0
        ' Front-loaded subcategories size the cans on the whole period's quantity and spread the
        ' remainder over the earliest months. Example with truncation: 30 per month, can size 8
        ' and 3 months give 90 / 8 = 11 cans, which is 3 each with 2 left over, so the months get
        ' 4, 4 and 3. A zero can size gives zero cans.
        If m_FoodSubCategory.IsExcessFrontLoaded Then
            Dim monthlyQuantity As Decimal = m_PrescribedQuantity * monthLimit
            'we want know how many cans we would need given our distribution of allotted quanties.
            Dim totalSubCategoryQuantity As String
            If m_FoodSubCategory.CanRoundUp Then
                totalCans = If(m_FoodSubCategory(startCalendarDate, startCalendarDate) > 0, FoodSubcategory.RoundUp(monthlyQuantity / m_FoodSubCategory(startCalendarDate, startCalendarDate)), 0)
                totalSubCategoryQuantity = String.Format("{0} / {1}", FoodSubcategory.ConvertToString(False, monthlyQuantity), FoodSubcategory.ConvertToString(False, m_FoodSubCategory(startCalendarDate, startCalendarDate)))
            Else
                totalCans = If(m_FoodSubCategory(startCalendarDate, startCalendarDate) > 0, Convert.ToInt32(Math.Truncate(monthlyQuantity / m_FoodSubCategory(startCalendarDate, startCalendarDate))), 0)
                totalSubCategoryQuantity = String.Format("{0} / {1}", FoodSubcategory.ConvertToString(False, monthlyQuantity), FoodSubcategory.ConvertToString(False, m_FoodSubCategory(startCalendarDate, startCalendarDate)))
            End If
            cansToInclude = totalCans \ monthLimit
            leftOver = totalCans Mod monthLimit
            m_CalculationSummary = totalSubCategoryQuantity
        Else
            ' Otherwise every issued month gets the same count, worked out from one month's
            ' quantity, with no remainder.
            If m_FoodSubCategory.CanRoundUp Then
                cansToInclude = If(m_FoodSubCategory(startCalendarDate, startCalendarDate) > 0, FoodSubcategory.RoundUp(m_PrescribedQuantity / m_FoodSubCategory(startCalendarDate, startCalendarDate)), 0)
                m_CalculationSummary = String.Format("{0} / {1}", FoodSubcategory.ConvertToString(False, m_PrescribedQuantity), FoodSubcategory.ConvertToString(False, m_FoodSubCategory(startCalendarDate, startCalendarDate)))
            Else
                cansToInclude = If(m_FoodSubCategory(startCalendarDate, startCalendarDate) > 0, Convert.ToInt32(Math.Truncate(m_PrescribedQuantity / m_FoodSubCategory(startCalendarDate, startCalendarDate))), 0)
                m_CalculationSummary = String.Format("{0} / {1}", FoodSubcategory.ConvertToString(False, m_PrescribedQuantity), FoodSubcategory.ConvertToString(False, m_FoodSubCategory(startCalendarDate, startCalendarDate)))
            End If
        End If

        m_FormulaDistributions = New List(Of MonthFormula)

        m_TotalCans = 0
        m_NumberOfMonths = 0
        For imonth As Integer = lLowValue To lHighValue
            ' Months before lMonthIndex are kept with zero quantity and zero cans and are left out
            ' of the totals.
            If imonth < lMonthIndex Then
                m_FormulaDistributions.Add(New MonthFormula(imonth, 0, 0))
            Else
                Dim lcans As Integer = cansToInclude
                ' Adds one can to each of the first leftOver issued months, counting from
                ' lMonthIndex.
                If leftOver > imonth - lMonthIndex Then
                    lcans = cansToInclude + 1
                End If
                m_FormulaDistributions.Add(New MonthFormula(imonth, m_PrescribedQuantity, lcans))
                m_TotalCans += lcans
                m_NumberOfMonths += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recalculates only when the quantity differs and a certification exists. Otherwise it returns
    ''' the previous distributions, which may be Nothing.
    ''' </summary>
    Public Function Update(Quantity As Decimal) As IList(Of MonthFormula)
        If m_PrescribedQuantity <> Quantity Then
            m_PrescribedQuantity = Quantity
            If Not m_Certification Is Nothing Then
                Calculate()
            End If
        End If
        Return m_FormulaDistributions
    End Function


End Class
