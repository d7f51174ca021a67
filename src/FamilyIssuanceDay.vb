' Computes food spending windows from a family's issuance day of the month. GetLDTS is the core:
' given a first day to spend, it returns the day before the next issuance day. Both
' DetermineCurrentMonthIssuanceDays and GetNextFoodIssuanceAggregationDates build their windows
' from it, starting either at today or at the day after a previous window ends. The shared helpers
' clamp a day to a month's length and step back from a last date to a start date without needing
' an instance. GetFamilyIssuanceDay chooses which day a family uses.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FamilyIssuanceDay


#Region " Properties "
    Public Sub New(IssuanceDay As Integer)
        Me.IssuanceDay = IssuanceDay
    End Sub

    <DataMember()>
    Public Property ParticipantName As String

    <DataMember()>
    Public Property IssuanceDay As Integer

    Public ReadOnly Property ParticipantNameAndDay As String
        Get
            Return IssuanceDay & " " & ParticipantName
        End Get
    End Property

#End Region

#Region " Shared Methods "

    ''' <summary>
    ''' Clamps the day to the month. For a 28-day month and day 31, the 1st plus 30 days lands on
    ''' the 3rd of the next month, so 3 days are subtracted to give the 28th.
    ''' </summary>
    Public Shared Function DetermineIssuanceDay(Year As Integer, Month As Integer, TheProvidedIssuanceDay As Integer) As DateTime
        Dim ServerDate As New DateTime(Year, Month, 1)
        ServerDate = ServerDate.AddDays(TheProvidedIssuanceDay - 1)
        If ServerDate.Month <> Month Then ServerDate = ServerDate.Subtract(New TimeSpan(ServerDate.Day, 0, 0, 0))
        Return ServerDate
    End Function

    ''' <summary>
    ''' Given a month's last day, returns the 1st of that month; otherwise returns the day after the
    ''' same date one month earlier, so the 14th gives the 15th of the previous month.
    ''' </summary>
    Public Shared Function DetermineLogicalStartDate(GivenLastDate As DateTime) As DateTime
        If IsLastDayOfMonth(GivenLastDate) Then
            Return New DateTime(GivenLastDate.Year, GivenLastDate.Month, 1)
        Else
            Return GivenLastDate.AddMonths(-1).AddDays(1)
        End If
    End Function

#End Region

    ''' <summary>
    ''' Determines current date range given the provided issuance day
    ''' </summary>
    ''' <param name="FDTS">First issuance date </param>
    ''' <param name="LDTS">Last issuance date</param>
    ''' <remarks>Server Date should be set to today's date. This function uses 
    '''          the server date and sets the date range for food instrument days</remarks>
    Public Sub DetermineCurrentMonthIssuanceDays(ByRef FDTS As DateTime, ByRef LDTS As DateTime)
        ' Uses the machine date if TormevoDate.Today throws.
        Dim ServerDate As DateTime = Date.Today
        Try
            ServerDate = TormevoDate.Today
        Catch ex As Exception
        End Try
        ' .Date drops any time part, so FDTS comes back as a bare date.
        DetermineCurrentMonthIssuanceDays(FDTS, LDTS, ServerDate.Date)
    End Sub

    Public Function GetLDTS(FDTS As Date) As Date
        Dim myStartDate As Date = FDTS
        Dim myEndDate As Date = myStartDate

        Dim RollOverCounter As Integer = 0
        Do

            ' Example: issuance day 15 and FDTS on the 20th. This month gives the 14th, which is
            ' before FDTS, so the loop moves on and returns the next month's 14th. A month shorter
            ' than the issuance day ends on the day before its last day. The second pass always
            ' ends the loop, because its date falls on or after the end of FDTS's month; an
            ' IssuanceDay below 1 makes New Date throw.
            If Date.DaysInMonth(myStartDate.Year, myStartDate.Month) < Me.IssuanceDay Then
                myEndDate = New Date(myStartDate.Year, myStartDate.Month, Date.DaysInMonth(myStartDate.Year, myStartDate.Month)).AddDays(-1)
            Else
                myEndDate = New Date(myStartDate.Year, myStartDate.Month, Me.IssuanceDay).AddDays(-1)
            End If

            If myEndDate.Date < FDTS.Date Then
                myStartDate = New Date(myStartDate.Year, myStartDate.Month, Date.DaysInMonth(myStartDate.Year, myStartDate.Month)).AddDays(1)
                myEndDate = FDTS
                RollOverCounter += 1
            Else
                RollOverCounter = 2
            End If
        Loop While RollOverCounter < 2

        Return myEndDate
    End Function

    ''' <summary>
    ''' Determine food issuance dates given a starting point
    ''' </summary>
    ''' <param name="FDTS">First Day To Spend</param>
    ''' <param name="LDTS">Last Day To Spend</param>
    ''' <param name="CurrentDay">Day to start looking at</param>
    Public Sub DetermineCurrentMonthIssuanceDays(ByRef FDTS As DateTime, ByRef LDTS As DateTime, CurrentDay As Date)
        FDTS = CurrentDay
        LDTS = Me.GetLDTS(CurrentDay)
    End Sub

    Public Shared Function IsLastDayOfMonth(value As Date) As Boolean
        Return value.Day = Date.DaysInMonth(value.Year, value.Month)
    End Function

    ''' <summary>
    ''' The window starts the day after LastDateToSpend. Neither ByRef argument is changed, so
    ''' callers must read the returned tuple.
    ''' </summary>
    Public Function GetNextFoodIssuanceAggregationDates(ByRef FirstDateToSpend As DateTime, ByRef LastDateToSpend As DateTime) As Tuple(Of Date, Date)
        'Calculate Next Month Dates
        Dim firstIssuanceDate As DateTime
        Dim lastIssuanceDate As DateTime

        firstIssuanceDate = LastDateToSpend.AddDays(1)
        lastIssuanceDate = GetLDTS(firstIssuanceDate)

        Return New Tuple(Of Date, Date)(firstIssuanceDate, lastIssuanceDate)
    End Function

    Public Shared Function GetFamilyIssuanceDay(Family As Family) As FamilyIssuanceDay
        ' A stored day that is Nothing or zero falls through to the first of the participants'
        ' issuance days, and then to day 1.
        If Family.IssuanceDay.HasValue AndAlso Family.IssuanceDay Then
            Return New FamilyIssuanceDay(Family.IssuanceDay)
        Else
            Dim participantsIssuanceDays As IList(Of FamilyIssuanceDay) = FoodIssuance.GetFamilyIssuanceDays(Family.ID)
            If Not participantsIssuanceDays Is Nothing AndAlso participantsIssuanceDays.Count <> 0 Then
                Return participantsIssuanceDays(0)
            Else
                Return New FamilyIssuanceDay(1)
            End If
        End If
    End Function

End Class
