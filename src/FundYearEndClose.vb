' Records the year-end close of one fund for a fiscal year and state agency, who closed it and
' when, and an optional reopen with its user and time. Shared methods read close records, all of
' them or by fund, and the funds available for a fiscal year from the finance data service.
Imports System.Runtime.Serialization
<DataContract()>
Public Class FundYearEndClose
    Inherits ModelBase

    <DataMember> Public Property FiscalYearID As Integer
    <DataMember> Public Property StateAgencyID As Integer
    <DataMember> Public Property FundID As Integer
    <DataMember> Public Property CommentThreadID As Integer?
    <DataMember> Public Property YearClosedByAppUserID As Integer
    <DataMember> Public Property YearClosedOnDateTime As Date
    <DataMember> Public Property IsYearReopen As Boolean?
    <DataMember> Public Property YearReopenByAppUserID As Integer?
    <DataMember> Public Property YearReopenOnDateTime As Date?

    Public Shared Function GetFundYearsEndClose() As List(Of FundYearEndClose)

        Return DataServicesFactory.GetFinanceDataService.GetFundYearsEndClose

    End Function

    Public Shared Function GetFundsAvailableForFiscalYear(FiscalYearID As Integer) As List(Of Fund)

        Return DataServicesFactory.GetFinanceDataService.GetFundsAvailableForFiscalYear(FiscalYearID)

    End Function

    Public Shared Function GetFundYearsEndCloseByFundID(FundID As Integer) As List(Of FundYearEndClose)

        Return DataServicesFactory.GetFinanceDataService.GetFundYearsEndCloseByFundID(FundID)

    End Function

    ''' <summary>
    ''' Returns the integer from the save-or-update call without assigning it to ID on this object.
    ''' </summary>
    Public Function Save() As Integer

        Return DataServicesFactory.GetFinanceDataService.SaveOrUpdateFundYearEndClose(Me)

    End Function

End Class
