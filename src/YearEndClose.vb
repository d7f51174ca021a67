' Records that a state agency closed a fiscal year, who closed it and when, plus optional reopen
' details that stay Nothing until they are set. Shared lookups by participation month, fiscal year
' or date range go to the finance data service. The filtered record count and paging go to the
' food data service. Save sends the current record to the finance service together with the
' logged-in user's ID.
Imports System.Runtime.Serialization
<DataContract()>
Public Class YearEndClose
    Inherits ModelBase

    <DataMember()>
    Public Property FiscalYearID As Integer
    <DataMember()>
    Public Property StateAgencyID As Integer
    <DataMember()>
    Public Property YearClosedByAppUserID As Integer
    <DataMember()>
    Public Property YearClosedOnDateTime As Date
    <DataMember()>
    Public Property IsYearReopen As Boolean?
    <DataMember()>
    Public Property YearReopenByAppUserID As Integer?
    <DataMember()>
    Public Property YearReopenOnDateTime As Date?

    <DataMember()>
    Public Property YearClosedByAppUser As Tormevo.Model.AppUser
    <DataMember()>
    Public Property YearReopenByAppUser As Tormevo.Model.AppUser

    Private m_FiscalYear As Tormevo.Model.FiscalYear
    <DataMember()>
    Public Property FiscalYear As Tormevo.Model.FiscalYear
        Get
            Return m_FiscalYear
        End Get
        Set(value As Tormevo.Model.FiscalYear)
            m_FiscalYear = value
            ' Assigning Nothing clears the object but keeps FiscalYearID, so the key still
            ' identifies the year.
            If value IsNot Nothing Then
                FiscalYearID = value.ID
            End If
        End Set
    End Property

    Public Shared Function GetClosedFiscalYear(ParticipationMonthID As Integer) As FiscalYear
        Return DataServicesFactory.GetFinanceDataService().GetClosedFiscalYear(ParticipationMonthID)
    End Function

    Public Shared Function GetYearEndClose(ParticipationMonthID As Integer) As YearEndClose
        Return DataServicesFactory.GetFinanceDataService().GetYearEndClose(ParticipationMonthID)
    End Function
    Public Shared Function IsFiscalYearClosed(FiscalyearID As Integer, StateAgencyID As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService().IsFiscalYearClosed(FiscalyearID, StateAgencyID)
    End Function

    Public Shared Function GetInRange(StartDate As Date, EndDate As Date, StateAgencyID As Integer) As List(Of YearEndClose)
        Return DataServicesFactory.GetFinanceDataService().GetYearEndClosesInRangeByStateAgency(StartDate, EndDate, StateAgencyID)
    End Function
    Public Shared Function GetYearEndCloseByFiscalYear(FiscalYearID As Integer) As YearEndClose
        Return DataServicesFactory.GetFinanceDataService().GetYearEndCloseByFiscalYear(FiscalYearID)
    End Function

    ''' <summary>
    ''' Uses the same filter as GetPage, so the count matches the rows that paging walks through.
    ''' </summary>
    Public Shared Function GetRecordCount(filter As YearEndCloseFilter) As Integer
        Return DataServicesFactory.GetFoodDataService().GetYearEndCloseRecordCount(filter)
    End Function

    ''' <summary>
    ''' startRecord and recordCount choose a window within the filtered rows, which come back as
    ''' ParticipationMonth objects.
    ''' </summary>
    Public Shared Function GetPage(startRecord As Integer,
                                   recordCount As Integer,
                                   filter As YearEndCloseFilter) As List(Of ParticipationMonth)
        Return DataServicesFactory.GetFoodDataService().GetYearEndClosePage(startRecord,
                                                                               recordCount, filter)
    End Function

    ''' <summary>
    ''' Reads the user ID from AppUser.LoggedInUser, so a user must be logged in before this is
    ''' called. It returns whatever integer the finance service gives back for the save or update.
    ''' </summary>
    Public Function Save() As Integer
        Return DataServicesFactory.GetFinanceDataService().SaveorUpdateYearEndClose(Me, AppUser.LoggedInUser.ID)
    End Function

End Class
