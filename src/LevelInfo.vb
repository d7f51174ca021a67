' Holds one account-level record: a fiscal year, up to four optional level IDs, a fund, an
' optional expense/revenue category and flags. Only the DataMember properties are serialized, so
' the reference properties are left out. Reference getters turn the stored IDs into Level1–Level4
' and category objects when they are read. Two key strings are built from a record:
' GetLevelInfoString from the raw IDs and GetLevelInfoCodeString from the levels' codes, and
' MatchLevelInfo compares the code form with codes supplied by a caller. Most shared methods get
' the finance data service from DataServicesFactory and pass their arguments on, and several first
' look up the state's current fiscal year.
Imports System.Runtime.Serialization
Imports System.Text

<DataContract()>
Public Class LevelInfo
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property FiscalYearID As Integer

    ''' <summary>
    ''' The level IDs are nullable. A null ID is written as 0 in both key strings and skips the
    ''' reference lookup in the matching getter.
    ''' </summary>
    <DataMember()>
    Public Property Level1ID As Integer?

    <DataMember()>
    Public Property Level2ID As Integer?

    <DataMember()>
    Public Property Level3ID As Integer?

    <DataMember()>
    Public Property Level4ID As Integer?

    <DataMember()>
    Public Property FundID As Integer

    <DataMember()>
    Public Property ExpenseRevenueCategoryID As Integer?

    ''' <summary>
    ''' Null counts as False in both key strings, so a record with no flag matches a caller's
    ''' isExpense False.
    ''' </summary>
    <DataMember()>
    Public Property IsExpense As Boolean?

    <DataMember()>
    Public Property IsAvailableForOutsourcedAgency As Boolean

    <DataMember()>
    Public Property IsCurrentFFY As Boolean

#End Region

#Region "Reference Properties"

    ''' <summary>
    ''' Whenever Level1ID is above 0, the getter calls Level1.GetLevelbyID on every read and
    ''' overwrites whatever the setter stored. A value that was set is returned only while Level1ID
    ''' is null or not positive. A null Level1ID compares as Nothing, and If treats that as false.
    ''' </summary>
    Public Property Level1 As Level1
        Get
            If Level1ID > 0 Then m_Level1 = Level1.GetLevelbyID(Level1ID)
            Return m_Level1
        End Get
        Set(value As Level1)
            m_Level1 = value
        End Set
    End Property
    Private m_Level1 As Level1


    ''' <summary>
    ''' Level2 through Level4 follow the same rule as Level1, each keyed by its own ID.
    ''' </summary>
    Public Property Level2 As Level2
        Get
            If Level2ID > 0 Then m_Level2 = Level2.GetLevelbyID(Level2ID)
            Return m_Level2
        End Get
        Set(value As Level2)
            m_Level2 = value
        End Set
    End Property
    Private m_Level2 As Level2

    Public Property Level3 As Level3
        Get
            If Level3ID > 0 Then m_Level3 = Level3.GetLevelbyID(Level3ID)
            Return m_Level3
        End Get
        Set(value As Level3)
            m_Level3 = value
        End Set
    End Property
    Private m_Level3 As Level3

    Public Property Level4 As Level4
        Get
            If Level4ID > 0 Then m_Level4 = Level4.GetLevelbyID(Level4ID)
            Return m_Level4
        End Get
        Set(value As Level4)
            m_Level4 = value
        End Set
    End Property
    Private m_Level4 As Level4



    Public Property ExpenseRevenueCategory As Lookup.ExpenseRevenueCategory
        Get
            ' When the ID is above 0, each read searches
            ' Configuration.Current.ExpenseRevenueCategories. Single throws
            ' InvalidOperationException if no entry has that ID, or if more than one does.
            If ExpenseRevenueCategoryID > 0 Then m_ExpenseRevenueCategory = Configuration.Current.ExpenseRevenueCategories.Where(Function(_ExpenseRevenueCategory) _ExpenseRevenueCategory.ID = ExpenseRevenueCategoryID).Single()
            Return m_ExpenseRevenueCategory
        End Get
        Set(value As Lookup.ExpenseRevenueCategory)
            m_ExpenseRevenueCategory = value
        End Set
    End Property
    Private m_ExpenseRevenueCategory As Lookup.ExpenseRevenueCategory

    ''' <summary>
    ''' Recomputed on every read from the current IDs and flag.
    ''' </summary>
    Public ReadOnly Property LevelInfoString As String
        Get
            Return GetLevelInfoString(Me)
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The LevelInfo returned by AddorUpdateLevelInfo is discarded. This instance changes only if
    ''' the data service changes the object passed to it.
    ''' </summary>
    Public Sub Save()

        AddorUpdateLevelInfo(Me)
    End Sub

    ''' <summary>
    ''' Builds both sides in the same code format and compares them with String.Equals, which is
    ''' ordinal, case-sensitive and does no trimming. Example: a record with codes 100, 20, no level
    ''' 3 and 4, and IsExpense True, gives "100|20|0|4|1". A call with "100", "20", "", "4", True
    ''' gives the same string and matches, but "100 " or isExpense False does not.
    ''' </summary>
    Function MatchLevelInfo(level1Code As String, level2Code As String, level3Code As String, level4Code As String, isExpense As Boolean) As Boolean
        Dim strLevelInfoCode = GetLevelInfoCodeString(Me)

        Dim strIncomingLevel = GetLevelInfoCodeString(level1Code, level2Code, level3Code, level4Code, isExpense)

        Return String.Equals(strLevelInfoCode, strIncomingLevel)

    End Function


#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Returns whatever the data service returns, and Save ignores it.
    ''' </summary>
    Public Shared Function AddorUpdateLevelInfo(levelInfo As LevelInfo) As LevelInfo

        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.AddorUpdateLevelInfo(levelInfo)
    End Function

    ''' <summary>
    ''' Makes two service calls: the state's current fiscal year is looked up first, and its ID
    ''' limits the search.
    ''' </summary>
    Public Shared Function GetLevelInfosbyLevelIDforCurrentFiscalYear(level As LevelInfoLevels, levelid As Integer) As List(Of LevelInfo)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetLevelInfosbyLevelID(level, levelid, GetStateCurrentFiscalYear().ID)
    End Function

    ''' <summary>
    ''' The target is always the state's current fiscal year; the caller chooses only the source
    ''' year.
    ''' </summary>
    Public Shared Function CopyChartofAccountCodestoCurrentFiscalYear(ByVal fromFiscalYearId As Integer) As Boolean
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.CopyChartofAccountCodestoPhysicalYear(fromFiscalYearId, GetStateCurrentFiscalYear().ID)
    End Function

    ''' <summary>
    ''' Unlike the properties, all four IDs are non-nullable here, so a caller must pass a value for
    ''' every level.
    ''' </summary>
    Public Shared Function GetLevelInfoByAllLevelsID(Level1ID As Integer, Level2ID As Integer, Level3ID As Integer, Level4ID As Integer) As Integer
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetLevelInfoByAllLevelsID(Level1ID, Level2ID, Level3ID, Level4ID)
    End Function

    Public Shared Function GetPreviousStateFiscalYears() As List(Of FiscalYear)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetPreviousStateFiscalYears()
    End Function

    Public Shared Function GetLevelInfosbyFiscalYearId(fiscalYearId As Integer) As List(Of LevelInfo)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetLevelInfosbyFiscalYearId(fiscalYearId)
    End Function

    ''' <summary>
    ''' Joins the four level IDs and the expense flag, separated by "|". A missing ID is
    ''' written as "0". Example: IDs 12, 3, null, 7 with IsExpense True give "12|3|0|7|1".
    ''' </summary>
    Public Shared Function GetLevelInfoString(levelInfo As LevelInfo) As String
        ' Appending a Nullable that has a value writes its number, and the else branches write the
        ' digit 0. A null ID and an ID of 0 therefore give the same text.
        Dim index As New StringBuilder

        If levelInfo.Level1ID.HasValue Then
            index.Append(levelInfo.Level1ID)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If levelInfo.Level2ID.HasValue Then
            index.Append(levelInfo.Level2ID)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If levelInfo.Level3ID.HasValue Then
            index.Append(levelInfo.Level3ID)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If levelInfo.Level4ID.HasValue Then
            index.Append(levelInfo.Level4ID)
        Else
            index.Append(0)
        End If

        index.Append("|")
        ' Null and False both end as 0, so the key cannot tell an unset flag from a revenue flag.
        If levelInfo.IsExpense.HasValue Then
            If levelInfo.IsExpense Then
                index.Append(1)
            Else
                index.Append(0)
            End If

        Else
            index.Append(0)
        End If

        Return index.ToString
    End Function

    ''' <summary>
    ''' Each present level ID is turned into a code through the matching reference getter, which
    ''' calls GetLevelbyID only when the ID is above 0. A present ID of 0 or less makes the getter
    ''' return whatever was last stored, and .Code is read from that. Missing IDs are written as 0,
    ''' so a level whose code is literally "0" looks the same as a missing one.
    ''' </summary>
    Public Shared Function GetLevelInfoCodeString(levelInfo As LevelInfo) As String
        Dim index As New StringBuilder

        If levelInfo.Level1ID.HasValue Then
            index.Append(levelInfo.Level1.Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If levelInfo.Level2ID.HasValue Then
            index.Append(levelInfo.Level2.Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If levelInfo.Level3ID.HasValue Then
            index.Append(levelInfo.Level3.Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If levelInfo.Level4ID.HasValue Then
            index.Append(levelInfo.Level4.Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If levelInfo.IsExpense.HasValue Then
            If levelInfo.IsExpense Then
                index.Append(1)
            Else
                index.Append(0)
            End If

        Else
            index.Append(0)
        End If

        Return index.ToString
    End Function

    ''' <summary>
    ''' Builds the string that MatchLevelInfo compares against
    ''' GetLevelInfoCodeString(LevelInfo), so the order and the "0" fill must stay the same in
    ''' both. Example: "100", "20", "", "4" with isExpense True give "100|20|0|4|1".
    ''' </summary>
    Public Shared Function GetLevelInfoCodeString(level1Code As String, level2Code As String, level3Code As String, level4Code As String, isExpense As Boolean) As String
        ' Null, empty or whitespace-only codes become 0. Other codes are appended exactly as
        ' given, surrounding spaces included.
        Dim index As New StringBuilder

        If Not String.IsNullOrWhiteSpace(level1Code) Then
            index.Append(level1Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If Not String.IsNullOrWhiteSpace(level2Code) Then
            index.Append(level2Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If Not String.IsNullOrWhiteSpace(level3Code) Then
            index.Append(level3Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If Not String.IsNullOrWhiteSpace(level4Code) Then
            index.Append(level4Code)
        Else
            index.Append(0)
        End If

        index.Append("|")
        If isExpense Then
            index.Append(1)
        Else
            index.Append(0)
        End If

        Return index.ToString
    End Function


    Public Shared Function GetRevenueLevelInfos(fiscalYearId As Integer) As List(Of LevelInfo)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetRevenueLevelInfobyFiscalYear(fiscalYearId)

    End Function

    Public Shared Function GetExpenseLevelInfos(fiscalYearId As Integer) As List(Of LevelInfo)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetExpenseLevelInfobyFiscalYear(fiscalYearId)

    End Function

    ''' <summary>
    ''' Several methods here call this, and each call makes a new service request because this class
    ''' keeps no cached year.
    ''' </summary>
    Public Shared Function GetStateCurrentFiscalYear() As FiscalYear
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetCurrentFiscalYear(YearTypeEnum.State)
    End Function

    Public Shared Function GetCurrentFiscalYearLevelInfos() As List(Of LevelInfo)
        ' Chains two service calls: first the current state fiscal year, then the records for its
        ' ID.
        Return GetLevelInfosbyFiscalYearId(GetStateCurrentFiscalYear.ID)
    End Function

    Public Shared Function GetLevelInfoByID(LevelInfoID As Integer) As LevelInfo
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetLevelInfoByID(LevelInfoID)
    End Function

    Public Shared Function GetLevelInfoByExpenseRevenueCategoryandFiscalyear(fiscalYearID As Integer, expenseRevenueCategoryID As Integer) As LevelInfo
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetLevelInfoByExpenseRevenueCategoryandFiscalyear(fiscalYearID, expenseRevenueCategoryID)
    End Function

    Public Shared Function DeleteLevelInfobyId(levelInfoId As Integer) As Boolean
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.DeleteLevelInfobyId(levelInfoId)
    End Function

    Public Shared Function GetOutsourcedAgencyLevelInfos(ByVal fiscalYearID As Integer) As List(Of LevelInfo)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetOutsourcedAgencyLevelInfos(fiscalYearID)
    End Function

    Public Shared Function HasLevelInfoForStatePreviousFiscalYears() As Boolean
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.HasLevelInfoForStatePreviousFiscalYears()
    End Function

    ''' <summary>
    ''' The separate IsExpenses and IsRevenues flags are passed on unchanged, together with the
    ''' fiscal year, level and level ID.
    ''' </summary>
    Public Shared Function GetLevelInfoCountByLevelID(SelectedFiscalYearID As Integer, SelectedLevel As LevelEnum, SelectedLevelIDToBeReplaced As Integer, IsExpenses As Boolean, IsRevenues As Boolean) As Integer
        Dim dataservice = DataServicesFactory.GetFinanceDataService()
        Return dataservice.GetLevelInfoCountByLevelID(SelectedFiscalYearID, SelectedLevel, SelectedLevelIDToBeReplaced, IsExpenses, IsRevenues)
    End Function

    ''' <summary>
    ''' Takes the same fiscal year, level and flag arguments as GetLevelInfoCountByLevelID, plus
    ''' NewLevelID as the replacement for ExistingLevelID.
    ''' </summary>
    Public Shared Function UpdateLevelInfoWithReplacedCode(SelectedFiscalYearID As Integer, SelectedLevel As LevelEnum, ExistingLevelID As Integer, NewLevelID As Integer, IsExpenses As Boolean, IsRevenues As Boolean) As Boolean
        Dim dataservice = DataServicesFactory.GetFinanceDataService()
        Return dataservice.UpdateLevelInfoWithReplacedCode(SelectedFiscalYearID, SelectedLevel, ExistingLevelID, NewLevelID, IsExpenses, IsRevenues)
    End Function
#End Region

End Class
