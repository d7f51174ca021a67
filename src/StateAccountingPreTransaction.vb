' Models a state accounting pre-transaction, an amount within a category, tied to a level-info
' record, with a start date, tracking data and optional state or local agency links. Instances
' save and delete themselves through the finance data service. Shared functions run lookups and
' totals through the same service: lists by date range or ID, and encumbrance and reserve sums per
' fund for a state or local agency. The encumbrance and reserve functions differ only in the
' category number they pass, and the state and local versions differ only in which service method
' they call.
Imports System.Runtime.Serialization

''' <summary>
''' Each property with DataMember is part of the serialized contract. Unmarked members, such as
''' AccountingPreTransactionCategoryName, are left out.
''' </summary>
<DataContract()>
Public Class StateAccountingPreTransaction
    Inherits ModelBase

#Region "Properties"

    ''' <summary>
    '''   FK to AccountingPreTransactionCategory.ID
    ''' </summary>
    <DataMember()>
    Public Property AccountingPreTransactionCategoryID As Integer

    ''' <summary>
    '''   User-friendly Name field
    ''' </summary>
    <DataMember()>
    Public Property Name As String

    ''' <summary>
    '''   FK to LevelInfo.ID
    ''' </summary>
    <DataMember()>
    Public Property LevelInfoID As Integer

    ''' <summary>
    '''   Amount
    ''' </summary>
    <DataMember()>
    Public Property Amount As Decimal

    ''' <summary>
    '''   Start Date
    ''' </summary>
    <DataMember()>
    Public Property StartDate As Date

    ''' <summary>
    '''   Single tracking data (CC#, POW, REAL, Contract number, etc)
    ''' </summary>
    <DataMember()>
    Public Property TrackingData As String

    ''' <summary>
    '''   Alert date if applicable
    ''' </summary>
    <DataMember()>
    Public Property AlertDate As Nullable(Of Date)

    ''' <summary>
    '''   FK to FiscalYearEncumbranceMethod.ID
    ''' </summary>
    <DataMember()>
    Public Property EncumbranceMethodID As Nullable(Of Integer)

    ''' <summary>
    ''' Nullable, so a pre-transaction that has not been reconciled holds no value here.
    ''' </summary>
    <DataMember()>
    Public Property ReconciledDateTime As Nullable(Of DateTime)

    <DataMember()>
    Public Property StateAgencyID As Nullable(Of Integer)

    <DataMember()>
    Public Property CommentThreadID As Nullable(Of Integer)

    ''' <summary>
    ''' StateAgencyID and LocalAgencyID are both optional, so one record can point to either kind of
    ''' agency.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyID As Nullable(Of Integer)

    <DataMember()>
    Public Property IsManuallyEntered As Nullable(Of Boolean)

    ''' <summary>
    ''' The category lookup object is serialized with the record, next to its plain ID in
    ''' AccountingPreTransactionCategoryID.
    ''' </summary>
    <DataMember()>
    Public Property ctAccountingPreTransactionCategory As Lookup.AccountingPreTransactionCategory

#End Region

    ''' <summary>
    ''' Returns an empty string, not Nothing, when the lookup object has not been populated, so
    ''' display code needs no null check.
    ''' </summary>
    Public ReadOnly Property AccountingPreTransactionCategoryName As String
        Get
            Return If(ctAccountingPreTransactionCategory IsNot Nothing, ctAccountingPreTransactionCategory.Name, String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Passes this whole object to the service as one call for both insert and update, and returns
    ''' the service's integer result.
    ''' </summary>
    Public Function Save() As Integer
        Return DataServicesFactory.GetFinanceDataService().SaveOrUpdateStateAccountingPreTransaction(Me)
    End Function
    ''' <summary>
    ''' Only the ID is passed to the service; the other field values play no part in the delete.
    ''' </summary>
    Public Function Delete() As Boolean
        Return DataServicesFactory.GetFinanceDataService().DeleteStateAccountingPreTransaction(ID)
    End Function

    ''' <summary>
    ''' Passes the category, agency type, agency ID and date range to the service unchanged.
    ''' </summary>
    Public Shared Function GetTransactionsByDate(TransactionCategory As Integer, AgencyType As Integer, AgencyID As Integer, startDate As Date, endDate As Date) As List(Of StateAccountingPreTransaction)
        Return DataServicesFactory.GetFinanceDataService().GetTransactionsByDate(TransactionCategory, AgencyType, AgencyID, startDate, endDate)
    End Function
    ''' <summary>
    ''' Passes category 3 to the shared fund-and-category total. GetReservesByStateAgency makes the
    ''' same call with 2.
    ''' </summary>
    Public Shared Function GetEncumbrancesByStateAgency(stateAgencyID As Integer, fundID As Integer, startDate As Date, endDate As Date) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetStateAccountingPretransactionAmountByFundAndCategory(stateAgencyID, fundID, 3, startDate, endDate)
    End Function
    Public Shared Function GetReservesByStateAgency(stateAgencyID As Integer, fundID As Integer, startDate As Date, endDate As Date) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetStateAccountingPretransactionAmountByFundAndCategory(stateAgencyID, fundID, 2, startDate, endDate)
    End Function
    ''' <summary>
    ''' Local-agency counterpart of the call above; it uses the same category 3 but the local
    ''' service method.
    ''' </summary>
    Public Shared Function GetEncumbrancesByLocalAgency(localAgencyID As Integer, fundID As Integer, startDate As Date, endDate As Date) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetLocalAccountingPretransactionAmountByFundAndCategory(localAgencyID, fundID, 3, startDate, endDate)
    End Function
    Public Shared Function GetReservesByLocalAgency(localAgencyID As Integer, fundID As Integer, startDate As Date, endDate As Date) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetLocalAccountingPretransactionAmountByFundAndCategory(localAgencyID, fundID, 2, startDate, endDate)
    End Function
    ''' <summary>
    ''' Delegates to the service's start-date query, with firstDate and lastDate as the bounds.
    ''' </summary>
    Public Shared Function GetInRange(ByVal firstDate As Date, ByVal lastDate As Date) As List(Of StateAccountingPreTransaction)
        Return DataServicesFactory.GetFinanceDataService().GetTransactionsByStartDate(firstDate, lastDate)
    End Function
    Public Shared Function GetTransactionsByID(ByVal ID As Integer) As StateAccountingPreTransaction
        Return DataServicesFactory.GetFinanceDataService().GetTransactionsByID(ID)
    End Function
    Public Shared Function GetVendorCollections(stateagencyID As Integer, fiscalyearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetVendorCollections(stateagencyID, fiscalyearID)
    End Function
    ''' <summary>
    ''' Scoped by fiscal year ID. The overload below scopes by an end date instead, with the same
    ''' list of category IDs.
    ''' </summary>
    Public Shared Function GetEncumbrancesByExpenseCategory(stateAgencyID As Integer, fiscalYearID As Integer, expenseRevenueCategoryIDs As List(Of Integer)) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetEncumbrancesByExpenseCategory(stateAgencyID, fiscalYearID, expenseRevenueCategoryIDs)
    End Function
    Public Shared Function GetEncumbrancesByExpenseCategoryAndDate(stateAgencyID As Integer, endDate As Date, expenseRevenueCategoryIDs As List(Of Integer)) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetEncumbrancesByExpenseCategoryAndDate(stateAgencyID, endDate, expenseRevenueCategoryIDs)
    End Function
End Class
