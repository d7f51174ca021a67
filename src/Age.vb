' Computes an age between a birth date and a reference date as days, weeks, whole months, years
' and a separate food month count, all fixed in the constructor and only read afterwards. Years
' divide the overridable whole-month count and the food count starts from it, so a subclass
' override changes all three. ToString builds its readable text separately from calendar parts.
Imports System.Runtime.Serialization
<DataContract>
Public Class Age
    Protected m_DateOfBirth As Date
    Public ReadOnly Property DateOfBirth As Date
        Get
            Return m_DateOfBirth
        End Get
    End Property

    Protected m_DateAgeCalculatedAt As Date
    Public ReadOnly Property DateAgeCalculatedAt As Date
        Get
            Return m_DateAgeCalculatedAt
        End Get
    End Property

    Private m_AgeInYears As Int32
    Public ReadOnly Property AgeInYears As Integer
        Get
            Return m_AgeInYears
        End Get

    End Property

    Private m_AgeInMonths As Int32
    Public ReadOnly Property AgeInMonths As Integer
        Get
            Return m_AgeInMonths
        End Get
    End Property

    Private m_AgeInWeeks As Int32
    Public ReadOnly Property AgeInWeeks As Integer
        Get
            Return m_AgeInWeeks
        End Get
    End Property

    Private m_AgeInDays As Int32
    Public ReadOnly Property AgeInDays As Integer
        Get
            Return m_AgeInDays
        End Get
    End Property

    Private m_FoodAgeInMonths As Int32
    Public ReadOnly Property FoodAgeInMonths As Integer
        Get
            Return m_FoodAgeInMonths
        End Get
    End Property

    Public Sub New(ByVal dateOfBirth As Date)
        Me.New(dateOfBirth, TormevoDate.Today.Date)
    End Sub

    ''' <summary>
    ''' A birth date after the reference date leaves Date.MinValue dates and zero ages, so ToString
    ''' returns an empty string; equal dates give zero for every age.
    ''' </summary>
    Public Sub New(ByVal dateOfBirth As Date, ByVal dateToCalculateAgeOn As Date)
        If dateOfBirth > dateToCalculateAgeOn Then
            'Silently return an Age object that represents an object created by calling New() 
        Else
            m_DateOfBirth = dateOfBirth
            m_DateAgeCalculatedAt = dateToCalculateAgeOn
            CalculateAges()
        End If
    End Sub

    Public Overrides Function ToString() As String
        Dim ageInYears As Int32
        Dim ageInMonths As Int32
        Dim ageInDays As Int32
        If m_DateOfBirth = Date.MinValue Then
            Return String.Empty
        Else
            ' The guard keeps the subtraction at year 1 or later, since AddYears below year 1
            ' throws; the resulting Year is the year difference.
            If m_DateAgeCalculatedAt.Year > m_DateOfBirth.Year Then
                ageInYears = (m_DateAgeCalculatedAt.AddYears(-m_DateOfBirth.Year)).Year
            End If
            ' Going back by the birth month gives the month difference wrapped into 1 to 12, so
            ' March against May gives 10 and equal months give 12; a month not past the birth
            ' month costs a year.
            ageInMonths = (m_DateAgeCalculatedAt.AddMonths(-m_DateOfBirth.Month)).Month
            If Not (m_DateAgeCalculatedAt.Month > m_DateOfBirth.Month) Then
                If ageInYears > 0 Then ageInYears -= 1
            End If
            ' All months have at least 28 days so this is safe.
            ' Months may also be negative but it is safe to add negative number to DateTime
            ageInDays = (m_DateAgeCalculatedAt.AddDays(-m_DateOfBirth.Day)).Day
            ' A reference day after the birth day makes ageInDays the plain difference, so the
            ' 20th against the 5th gives 15; otherwise a month is borrowed.
            If Not (m_DateAgeCalculatedAt.Day > m_DateOfBirth.Day) Then
                If ageInMonths > 0 Then ageInMonths -= 1
            End If
            ' Trace: birth 2020-03-10 and reference 2024-03-10 reach years 3 and months 11 after
            ' the borrows, equal days lift months to 12, and the next step turns that into "4
            ' years".
            If m_DateOfBirth.Day = m_DateAgeCalculatedAt.Day Then
                ageInDays = 0
                ageInMonths += 1
            End If

            If ageInMonths = 12 Then
                ageInMonths = 0
                ageInYears += 1
            End If
            If m_DateOfBirth.Year = m_DateAgeCalculatedAt.Year AndAlso m_DateOfBirth.Month = m_DateOfBirth.Month Then
                ageInYears = 0
            End If
            If ageInYears <> 0 AndAlso ageInMonths = 0 Then
                Return String.Format("{0} year{1}", ageInYears, If(ageInYears = 1, String.Empty, "s"))
            ElseIf ageInYears = 0 AndAlso ageInMonths <> 0 Then
                Return String.Format("{0} month{1}", ageInMonths, If(ageInMonths = 1, String.Empty, "s"))
            ElseIf ageInYears = 0 AndAlso ageInMonths = 0 Then
                Return String.Format("{0} day{1}", ageInDays, If(ageInDays = 1, String.Empty, "s"))
            Else
                Return _
                    String.Format("{0} year{1} and {2} month{3}", ageInYears, If(ageInYears = 1, String.Empty, "s"), ageInMonths,
                              If(ageInMonths = 1, String.Empty, "s"))
            End If
        End If
    End Function

    Private Sub CalculateAges()
        ' The week arguments do not affect a Day interval; weeks are whole days divided by 7, so
        ' 20 days give 2.
        m_AgeInDays = CInt(DateDiff(DateInterval.Day, m_DateOfBirth, m_DateAgeCalculatedAt, FirstDayOfWeek.Sunday,
                               FirstWeekOfYear.Jan1))
        m_AgeInWeeks = m_AgeInDays \ 7


        ' Both later steps need the month count first: years divide it and the food count reads
        ' AgeInMonths.
        m_AgeInMonths = CalculateAgeInMonths()
        m_AgeInYears = m_AgeInMonths \ 12
        m_FoodAgeInMonths = CalculateAgeInMonthsForFood()
    End Sub

    ''' <summary>
    ''' Corrected Age In Months logic to ignore days when determining month of age. Floor function to round down to lowest month 
    ''' </summary>
    Protected Overridable Function CalculateAgeInMonths() As Integer
        Dim baseDate As Date
        Dim yearDiff As Integer
        Dim monthDiff As Integer
        Dim ageInMonths As Integer
        baseDate = Date.MinValue
        Dim span As TimeSpan = m_DateAgeCalculatedAt.Subtract(m_DateOfBirth)

        ' The elapsed span is laid onto the calendar from 1 January of year 1, so 400 days land on
        ' 5 February of year 2 and give 13 months.
        Dim date1 As Date = baseDate.Add(span)
        yearDiff = date1.Year - 1
        monthDiff = date1.Month - 1
        ageInMonths = monthDiff + (yearDiff * 12)
        Return ageInMonths
    End Function

    Private Function CalculateAgeInMonthsForFood() As Integer
        Dim ageInMonths As Integer
        ' The count moves by at most one month to match AddMonths anniversaries. Birth 31 January
        ' 2020 and reference 1 March 2020 give AgeInMonths 0, but 1 March falls between 29
        ' February and 31 March, so the food count is 1.
        ageInMonths = Me.AgeInMonths
        'this is all necessary due to an update to the VB language in 10/2008 that calculates things slightly differently than c#
        If m_DateAgeCalculatedAt < m_DateOfBirth.AddMonths(ageInMonths) Then
            ageInMonths -= 1
        Else
            If m_DateAgeCalculatedAt >= m_DateOfBirth.AddMonths(ageInMonths + 1) Then
                If m_DateAgeCalculatedAt < m_DateOfBirth.AddMonths(ageInMonths + 2) Then
                    ageInMonths += 1
                End If
            End If
        End If
        Return ageInMonths
    End Function

    ''' <summary>
    ''' Calculate the number of days that have elapsed in a babies first year of life.  This is used for calculating proper income test
    ''' </summary>
    Public Shared Function GetDaysInYearToDetermineInfantWicCategory(ByVal DateOfBirth As Date) As Integer
        Dim days As Integer
        ' Birth dates before TormevoDate.AddYears(-1) give 0; otherwise the count runs to the
        ' first birthday, so 1 March 2023 gives 366 and 29 February 2024 gives 365.
        If DateOfBirth >= TormevoDate.AddYears(-1) Then
            days = CInt(DateDiff(DateInterval.Day, DateOfBirth, DateOfBirth.AddYears(1), FirstDayOfWeek.Sunday,
                               FirstWeekOfYear.Jan1))
        End If
        Return days

    End Function

End Class
