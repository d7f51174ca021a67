' Models a fiscal year as a start date plus a year type, and derives its end date and year number
' from that start. Previous and BeforePrevious are filled lazily, and both are set together by one
' InitializePreviousFiscalYears call. That call reloads the whole list for the year type whenever
' the requested field is still Nothing, so a year with no predecessor queries again on each
' access. The shared methods either search a list the caller supplies, entirely in memory, or pass
' straight through to the finance data service from DataServicesFactory.
Imports System.Runtime.Serialization

Public Class FiscalYear
    Inherits ModelBase

#Region "Properties"
    <DataMember()> Public Property Description As String
    <DataMember()> Public Property YearTypeID As Integer
    <DataMember()> Public Property StartDate As Date

    Public ReadOnly Property Previous As FiscalYear
        Get
            If m_Previous Is Nothing Then
                InitializePreviousFiscalYears()
            End If

            Return m_Previous
        End Get
    End Property

    Private m_Previous As FiscalYear

    Public ReadOnly Property BeforePrevious As FiscalYear
        Get
            If m_BeforePrevious Is Nothing Then
                InitializePreviousFiscalYears()
            End If

            Return m_BeforePrevious
        End Get
    End Property

    Private m_BeforePrevious As FiscalYear

    Public ReadOnly Property EndDate As Date
        Get
            ' A fiscal year spans one year less a day, so a start of 2023-10-01 ends on
            ' 2024-09-30.
            Return StartDate.AddYears(1).AddDays(-1)
        End Get
    End Property

    Public ReadOnly Property Year As Integer
        Get
            ' Years are numbered by the calendar year they end in, so the example above is year
            ' 2024.
            Return EndDate.Year
        End Get
    End Property
#End Region

#Region "Public Methods"
    Private Sub InitializePreviousFiscalYears()
        Dim LocalFiscalYears As List(Of FiscalYear)
        ' Agency has no case here, so it falls to an empty list and both earlier years stay
        ' Nothing.
        Select Case YearTypeID
            Case YearTypeEnum.Federal
                LocalFiscalYears = FiscalYear.GetFederal()
            Case YearTypeEnum.State
                LocalFiscalYears = FiscalYear.GetState()
            Case YearTypeEnum.Calendar
                LocalFiscalYears = FiscalYear.GetCalendar()
            Case Else
                LocalFiscalYears = New List(Of FiscalYear)
        End Select

        ' Years are matched by the calendar year of StartDate alone. If several entries share that
        ' start year, the first in list order is used.
        m_Previous = LocalFiscalYears.Where(Function(_Item) _Item.StartDate.Year = StartDate.Year - 1).FirstOrDefault()
        m_BeforePrevious = LocalFiscalYears.Where(Function(_Item) _Item.StartDate.Year = StartDate.Year - 2).FirstOrDefault()
    End Sub

    Public Function DetermineEffectiveDateForStateFiscalYearOffsetMonth(Month As Integer, Year As Integer) As Date
        ' A month of zero returns Date.MinValue instead of a computed date.
        If Month = 0 Then Return Date.MinValue

        Dim TmpDate As Date = StartDate
        ' This moves the start to the year before Year, and then Month counts from 1 at the fiscal
        ' start. For example, a start of 2023-07-01 with Year 2025 and Month 3 becomes 2024-07-01
        ' and then 2024-09-01.
        TmpDate = TmpDate.AddYears(Year - TmpDate.Year - 1)
        TmpDate = TmpDate.AddMonths(Month - 1)
        Return TmpDate
    End Function
#End Region

#Region "Public Shared Methods"
    ''' <summary>
    ''' Utility for finding a given year in a list of FY's
    ''' </summary>
    Public Shared Function FindFiscalYear(ByVal FiscalYears As List(Of FiscalYear), ByVal Year As Integer, ByVal YearType As YearTypeEnum) As FiscalYear
        Dim FY As FiscalYear
        ' January 2 of Year is the probe date, so the result is the latest year of the type that
        ' starts on or before it. With federal years starting October 1, Year 2024 returns the
        ' year starting 2023-10-01.
        Dim TargetDate As Date = New Date(Year, 1, 2)

        FY = FiscalYears.Where(Function(_FY) _FY.StartDate <= TargetDate And _FY.YearTypeID = YearType).OrderByDescending(Function(_FY) _FY.StartDate).FirstOrDefault()

        Return FY
    End Function

    Public Shared Function FindFiscalYear(ByVal FiscalYears As List(Of FiscalYear), ByVal SelectedDate As Date, ByVal YearType As YearTypeEnum) As FiscalYear
        ' Only start dates are compared, never EndDate, so a date after the last listed year still
        ' returns that last year. A date before the first listed year returns Nothing.
        Return FiscalYears.Where(Function(_FY) _FY.StartDate <= SelectedDate And _FY.YearTypeID = YearType).OrderByDescending(Function(_FY) _FY.StartDate).FirstOrDefault()
    End Function

    Public Shared Function GetByID(fiscalYearID As Integer) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetFiscalYearByID(fiscalYearID)
    End Function

    Public Shared Function GetFederal() As List(Of FiscalYear)
        Return DataServicesFactory.GetFinanceDataService().GetFederalFiscalYears()
    End Function

    Public Shared Function GetState() As List(Of FiscalYear)
        Return DataServicesFactory.GetFinanceDataService().GetStateFiscalYears()
    End Function

    Public Shared Function GetAgency() As List(Of FiscalYear)
        Dim AllYears As IList(Of FiscalYear)
        AllYears = DataServicesFactory.GetFinanceDataService().GetAllFiscalYears()

        ' Agency years are filtered in memory from the full list, whereas federal and state years
        ' use dedicated service calls.
        Return AllYears.Where(Function(_y) _y.YearTypeID = YearTypeEnum.Agency).ToList()
    End Function

    Public Shared Function GetCalendar() As List(Of FiscalYear)
        Dim AllYears As IList(Of FiscalYear)
        AllYears = DataServicesFactory.GetFinanceDataService().GetAllFiscalYears()

        ' Calendar years come from the same full load, filtered on the year type.
        Return AllYears.Where(Function(_y) _y.YearTypeID = YearTypeEnum.Calendar).ToList()
    End Function

    Public Shared Function GetFiscalYear(ByVal year As Integer, ByVal YearType As YearTypeEnum) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetFiscalYear(year, YearType)
    End Function

    Public Shared Function GetCurrent(ByVal YearType As YearTypeEnum) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetCurrentFiscalYear(YearType)
    End Function

    Public Shared Function GetAllFiscalYears() As IList(Of FiscalYear)
        Return DataServicesFactory.GetFinanceDataService().GetAllFiscalYears()
    End Function

    Public Shared Function SaveOrUpdateFiscalYear(fiscalyear As FiscalYear) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().SaveOrUpdateFiscalYear(fiscalyear)
    End Function

    Public Shared Function GetPriorFiscalYear(Currentyear As Integer, yeartype As YearTypeEnum) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetPriorFiscalYear(Currentyear, yeartype)
    End Function

    Public Shared Function GetLastFiscalYearClosed() As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetLastFiscalYearClosed()
    End Function

    Public Shared Function GetByDate(dateInYear As Date, yearType As YearTypeEnum) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetFiscalYearByDate(dateInYear, yearType)
    End Function
    Public Shared Function GetFiscalYearByParticipationMonth(ParticipationMonthID As Integer, YearType As YearTypeEnum) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService.GetFiscalYearByParticipationMonth(ParticipationMonthID, YearType)
    End Function
    Public Shared Function GetNextFiscalYear(Currentyear As Integer, yeartype As YearTypeEnum) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetNextFiscalYear(Currentyear, yeartype)
    End Function

    Public Shared Function GetFinalFiscalYearThatHasBeenSaved(ByVal fiscalYearId As YearTypeEnum) As FiscalYear
        ' The YearTypeEnum argument is passed unchanged to the service's GetLastFiscalYear.
        Return DataServicesFactory.GetFinanceDataService().GetLastFiscalYear(fiscalYearId)
    End Function

#End Region


End Class
