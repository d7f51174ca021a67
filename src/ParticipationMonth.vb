Imports Tormevo.Utilities
Imports Tormevo.Utilities.Services
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Partial Public Class ParticipationMonth
    Inherits ModelBase
    Implements IComparable

    Private m_Year As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property Year() As Integer
        Get
            Return m_Year
        End Get
        Set(value As Integer)
            m_Year = value
        End Set
    End Property

    Private m_Month As Short
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property Month() As Short
        Get
            Return m_Month
        End Get
        Set(value As Short)
            m_Month = value
        End Set
    End Property

    Private m_Description As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property Description() As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property

    Public ReadOnly Property StartDate() As Date
        Get
            ' Throws ArgumentOutOfRangeException if Month is outside 1–12 or Year is outside the
            ' range Date supports.
            Return New Date(Year, Month, 1)
        End Get
    End Property

    Public ReadOnly Property EndDate() As Date
        Get

            ' This is midnight at the start of the last day, so a time later on that day compares
            ' greater than EndDate.
            Return New Date(Year, Month, DaysInMonth)
        End Get
    End Property

    Public ReadOnly Property DaysInMonth() As Integer
        Get
            Return Date.DaysInMonth(Year, Month)
        End Get
    End Property

    Public ReadOnly Property IsEnabled() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    '''  Returns all Participation Month entries in the specified range.
    ''' </summary>
    ''' <param name="fromMonth">The starting month</param>
    ''' <param name="fromYear">The starting year</param>
    ''' <param name="toMonth">The ending month</param>
    ''' <param name="toYear">The ending year</param>
    Public Shared Function GetInRange(ByVal fromMonth As Integer, ByVal fromYear As Integer, ByVal toMonth As Integer, ByVal toYear As Integer) As List(Of ParticipationMonth)
        Dim ps As IFoodDataService = DataServicesFactory.GetFoodDataService()


        Return ps.GetParticipationMonthsInRange(fromMonth, fromYear, toMonth, toYear)

    End Function


    ''' <summary>
    '''  Returns all Participation Month entries in the specified range.
    ''' </summary>
    ''' <param name="FromDate">The start date</param>
    ''' <param name="ToDate">The end date</param>
    Public Shared Function GetInRange(ByVal FromDate As Date, ByVal ToDate As Date) As List(Of ParticipationMonth)

        ' Only the month and year of each date are passed on; the day and time are dropped.
        Return GetInRange(FromDate.Month, FromDate.Year, ToDate.Month, ToDate.Year)

    End Function


    Public Shared Function GetParticipationMonth(ByVal ParticipationMonthID As Integer) As ParticipationMonth
        ' Searches the configured months, not the data service; returns Nothing when no ID
        ' matches.
        Return Configuration.Current.ParticipationMonths.Where(Function(_PM) _PM.ID = ParticipationMonthID).FirstOrDefault()

    End Function

    Public Shared Function GetAvailableMonthsforCurrentYear() As List(Of ParticipationMonth)
        Dim ps As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return ps.GetAvailableMonthsforCurrentYear()
    End Function
    ''' <summary>
    ''' Gets a ParticipationMonth for a provided date, or returns nothing.
    ''' </summary>
    ''' <param name="AsOfDate">The Date for which to make the selection</param>
    ''' <returns>Either the ParticipationMonth that was required for the given date, or Nothing.</returns>
    Public Shared Function GetByMonth(ByVal AsOfDate As Date) As ParticipationMonth
        Return GetByMonth(AsOfDate.Month, AsOfDate.Year)
    End Function

    ''' <summary>
    ''' Gets a ParticipationMonth for a provided Month and Year, or returns nothing.
    ''' </summary>
    ''' <param name="month">The Month for which to make the selection</param>
    ''' <param name="year">The Year for which to make the selection</param>
    ''' <returns>Either the ParticipationMonth that was required for the given year and month or Nothing.</returns>
    Public Shared Function GetByMonth(ByVal month As Integer, ByVal year As Integer) As ParticipationMonth
        ' If the configuration holds more than one entry for the same year and month, the first
        ' one wins.
        Return Configuration.Current.ParticipationMonths.Where(Function(_PM) _PM.Year = year And _PM.Month = month).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Returns the Participation Month for the current date.
    ''' </summary>
    Public Shared Function GetCurrentParticipationMonth() As ParticipationMonth
        ' The current month comes from TormevoDate.Today; returns Nothing when the
        ' configuration has no entry for it.
        Dim currentDate As Date = TormevoDate.Today.Date
        Return Configuration.Current.ParticipationMonths.Where(Function(_PM) _PM.Year = currentDate.Year And _PM.Month = currentDate.Month).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Gets all participation  months between the given start and end months.
    ''' </summary>
    ''' <param name="StartParticipationMonthID">The first participation  month needed (inclusive).</param>
    ''' <param name="EndParticipationMonthID">The last participation month needed (inclusive).</param>
    Public Shared Function GetInRange(ByVal StartParticipationMonthID As Integer, ByVal EndParticipationMonthID As Integer) As List(Of ParticipationMonth)
        ' Selects by ID value, not by date, with both ends inclusive; returns an empty list when
        ' the start ID is greater than the end ID.
        Return Configuration.Current.ParticipationMonths.Where(Function(_Month) _Month.ID >= StartParticipationMonthID And
                                                                                _Month.ID <= EndParticipationMonthID).ToList()

    End Function

    ''' <summary>
    ''' Returns the DATs effectiveParticipation  month
    ''' based upon a DAT LDU day.   Defaults to previous month
    ''' if the day is not the month end.   If day is month end, this becomes
    ''' the effective participation month.
    ''' </summary>
    ''' <param name="LDTU"></param>
    ''' <returns></returns>
    ''' <remarks>LDU is Last Date of Use.</remarks>
    Public Shared Function GetParticipationMonth(ByVal LDTU As Date) As ParticipationMonth
        ' A last-use date counts toward the previous month unless it is that month's last day. For
        ' example, 15 March gives February and 31 March gives March. AddMonths clamps the day, but
        ' only the year and month are used afterwards.
        Dim givingDate As Date = LDTU.AddMonths(-1)
        Dim lastMonthDay As Integer = Date.DaysInMonth(LDTU.Year, LDTU.Month)
        If LDTU.Day = lastMonthDay Then givingDate = LDTU

        Return Configuration.Current.ParticipationMonths.Where(Function(_PM) _PM.Year = givingDate.Year And _PM.Month = givingDate.Month).FirstOrDefault()
    End Function
    ''' <summary>
    ''' Returns the latest configured month that starts before the effective month for LDTU. Gaps in
    ''' the configuration are skipped. Returns Nothing when LDTU maps to no month or no earlier
    ''' month exists.
    ''' </summary>
    Public Shared Function GetPreviousParticipationMonth(ByVal LDTU As Date) As ParticipationMonth
        Dim input_PM As ParticipationMonth = GetParticipationMonth(LDTU)
        Dim pm_previous As ParticipationMonth = Nothing
        If (input_PM IsNot Nothing) Then

            pm_previous = Configuration.Current.ParticipationMonths.Where(Function(_PM) _PM.StartDate < input_PM.StartDate).OrderByDescending(Function(_PM) _PM.StartDate).Select(Function(_PM) _PM).FirstOrDefault()

        End If
        Return pm_previous
    End Function
    ''' <summary>
    ''' Finds the Participation Month for a given last purchase date.
    ''' </summary>
    ''' <param name="ParticipationMonths"></param>
    ''' <param name="LDTU">Last Date of Use</param>
    ''' <returns>The Pariticpation Month this date points at.</returns>
    Public Shared Function FindParticipationMonth(ByVal ParticipationMonths As List(Of ParticipationMonth), ByVal LDTU As Date) As ParticipationMonth
        ' Uses the same last-day rule as GetParticipationMonth(Date), but searches the supplied
        ' list; the two must be kept in step.
        Dim givingDate As Date = LDTU.AddMonths(-1)
        Dim lastMonthDay As Integer = Date.DaysInMonth(LDTU.Year, LDTU.Month)
        If LDTU.Day = lastMonthDay Then givingDate = LDTU

        Return ParticipationMonths.Where(Function(_PM) _PM.Year = givingDate.Year And _PM.Month = givingDate.Month).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Creates a distinct list of Participation Months from a list of FoodInstrumentParticipations
    ''' </summary>
    Public Shared Function GetDistinctParticipationMonths(ByVal FoodInstrumentParticipations As List(Of FoodInstrumentParticipation)) As List(Of ParticipationMonth)
        Dim pmComparer = New EntityEqualityComparer()
        ' Duplicates are removed with EntityEqualityComparer rather than by reference, and the
        ' result is ordered by StartDate.
        Dim participationMonths As List(Of ParticipationMonth) = (From fip In FoodInstrumentParticipations
                                                                  Select fip.Participation.OperationalParticipationMonth).Distinct(pmComparer).OrderBy(Function(e) e.StartDate).ToList
        Return participationMonths
    End Function

    ''' <summary>
    ''' Returns the related participation months for a list of LDTServed from the provided participation month.
    ''' </summary>
    ''' <param name="ParticipationMonths"></param>
    ''' <remarks>Accounts for LDU being last day of participation month.</remarks>
    Public Shared Function FindParticipationMonths(ByVal ParticipationMonths As List(Of ParticipationMonth),
                                                    ByVal LDTUList As List(Of Date)) As List(Of ParticipationMonth)
        Dim participationMonthList As New List(Of ParticipationMonth)
        ' Output follows input order. Dates that map to no month are dropped, so the result can be
        ' shorter than LDTUList and can repeat a month.
        For Each LDTU In LDTUList
            Dim pm As ParticipationMonth
            pm = FindParticipationMonth(ParticipationMonths, LDTU)
            If pm IsNot Nothing Then
                participationMonthList.Add(pm)
            End If
        Next
        Return participationMonthList
    End Function
#Region " IComparable "

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

        Dim input As ParticipationMonth = CType(obj, ParticipationMonth)
        If input.Description = Me.Description AndAlso
           input.EndDate = Me.EndDate AndAlso
           input.StartDate = Me.StartDate AndAlso
           input.Year = Me.Year AndAlso
           input.Month = Me.Month Then
            Return 0
        Else
            Return Me.StartDate.CompareTo(input.StartDate)
        End If


    End Function

#End Region


End Class
