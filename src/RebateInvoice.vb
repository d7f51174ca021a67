''' <summary>
''' Holds a serializable model of a formula rebate invoice. Setting ID, FormulaSupplierID or
''' StateAccountingPreTransactionID to a nonzero value at once loads the related adjustment,
''' supplier or pre-transaction through finance data lookups, so assigning those keys (including
''' during DataContract deserialization, which uses the setters) causes data access. DateGenerated,
''' PaidStatusIndicator, NetInvoiceAmount and InvoiceNumber take their values from the loaded
''' pre-transaction when one exists, and fall back to their own stored fields otherwise. Most shared
''' functions pass their arguments straight to the finance data service from DataServicesFactory.
''' GetRebateInvoice instead queries a supplied FoodContext, and GetAllMonthlyRebateInvoices filters
''' a full load in memory.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class RebateInvoice
    Inherits ModelBase

    ''' <summary>
    ''' Filled only by the FormulaSupplierID setter. It stays Nothing while that ID is zero or has
    ''' never been set.
    ''' </summary>
    Private m_FormulaSupplier As FormulaSupplier
    Private m_RebateInvoiceAdjustment As RebateInvoiceAdjustment
    ''' <summary>
    ''' Loaded by the StateAccountingPreTransactionID setter. While it is present, its values
    ''' override the stored date, paid status, amount and invoice number in those getters.
    ''' </summary>
    Private m_PreTransaction As StateAccountingPreTransaction
    Private m_StateAccountingPreTransactionID As Integer
    Private m_FormulaSupplierID As Integer
    Private m_ContractId As String
    Private m_LastRedemptionDate As Date

    ''' <summary>
    ''' These four fields are the fallback values, returned only when no pre-transaction has been
    ''' loaded.
    ''' </summary>
    Private m_DateGenerated As Date
    Private m_PaidStatusIndicator As String
    Private m_NetInvoiceAmount As Decimal
    Private m_InvoiceNumber As String
    Private m_IsMidMonthInvoice As Boolean
    Private m_IsEBT As Nullable(Of Boolean)
    Private m_FileName As String

    <System.Runtime.Serialization.DataMember()>
    Public Overrides Property ID() As Integer
        Get
            Return MyBase.ID
        End Get
        Set(value As Integer)
            MyBase.ID = value

            ' A zero ID triggers no lookup and keeps whatever adjustment was already held.
            If MyBase.ID <> 0 Then
                ' The lookup runs again on every nonzero assignment, replacing any adjustment set
                ' earlier through the RebateInvoiceAdjustment property.
                m_RebateInvoiceAdjustment = RebateInvoiceAdjustment.GetRebateInvoiceAdjustmentByRebateInvoiceID(MyBase.ID)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only, so the supplier changes only through FormulaSupplierID.
    ''' </summary>
    Public ReadOnly Property FormulaSupplier As FormulaSupplier
        Get
            Return m_FormulaSupplier
        End Get
    End Property

    ''' <summary>
    ''' Replacing the adjustment here only changes the in-memory reference; nothing is saved.
    ''' </summary>
    Public Property RebateInvoiceAdjustment() As RebateInvoiceAdjustment
        Get
            Return m_RebateInvoiceAdjustment
        End Get
        Set(value As RebateInvoiceAdjustment)
            m_RebateInvoiceAdjustment = value
        End Set
    End Property

    Public ReadOnly Property StateAccountingPreTransaction As StateAccountingPreTransaction
        Get
            Return m_PreTransaction
        End Get
    End Property


    <System.Runtime.Serialization.DataMember()>
    Public Property StateAccountingPreTransactionID() As Integer
        Get
            Return m_StateAccountingPreTransactionID
        End Get
        Set(ByVal Value As Integer)
            m_StateAccountingPreTransactionID = Value
            ' As with ID, zero skips the lookup and leaves any previously loaded pre-transaction
            ' in place.
            If m_StateAccountingPreTransactionID <> 0 Then
                m_PreTransaction = StateAccountingPreTransaction.GetTransactionsByID(m_StateAccountingPreTransactionID)
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FormulaSupplierID() As Integer
        Get
            Return m_FormulaSupplierID
        End Get
        Set(ByVal Value As Integer)
            m_FormulaSupplierID = Value
            ' Zero skips the lookup, so the supplier previously loaded for another ID remains.
            If m_FormulaSupplierID <> 0 Then
                m_FormulaSupplier = FormulaSupplier.GetFormulaSupplierByID(m_FormulaSupplierID)
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMember()>
    Public Property ContractId As String
        Get
            Return m_ContractId
        End Get
        Set(value As String)
            m_ContractId = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property LastRedemptionDate As Date
        Get
            Return m_LastRedemptionDate
        End Get
        Set(value As Date)
            m_LastRedemptionDate = value
        End Set
    End Property

    Public Property DateGenerated() As DateTime 'Date Generated is the same as Start Date of StateAccountinPretransaction
        Get
            ' The getter copies the pre-transaction's StartDate into the field, so a value
            ' assigned through the setter is overwritten on the next read whenever a
            ' pre-transaction is loaded.
            If m_PreTransaction IsNot Nothing Then
                m_DateGenerated = m_PreTransaction.StartDate
            End If
            Return m_DateGenerated
        End Get
        Set(ByVal Value As DateTime)
            m_DateGenerated = Value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IsMidMonthInvoice() As Boolean
        Get
            Return m_IsMidMonthInvoice
        End Get
        Set(ByVal Value As Boolean)
            m_IsMidMonthInvoice = Value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IsEBT() As Nullable(Of Boolean)
        Get
            Return m_IsEBT
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            m_IsEBT = Value
        End Set
    End Property

    Public ReadOnly Property InvoicedFormat() As String
        Get
            ' A Nothing or False value both yield "Paper"; only an explicit True gives "EBT".
            If m_IsEBT.HasValue AndAlso m_IsEBT.Value Then
                Return "EBT"
            Else
                Return "Paper"
            End If

        End Get
    End Property
    Public Property PaidStatusIndicator() As String
        Get
            If m_PreTransaction IsNot Nothing Then
                ' Any reconciled date, whatever its value, counts as paid; no reconciled date
                ' means unpaid.
                If m_PreTransaction.ReconciledDateTime Is Nothing Then
                    m_PaidStatusIndicator = "Unpaid"
                Else
                    m_PaidStatusIndicator = "Paid"
                End If
            End If
            Return m_PaidStatusIndicator
        End Get
        Set(ByVal Value As String)
            m_PaidStatusIndicator = Value
        End Set
    End Property
    Public Property NetInvoiceAmount() As Decimal
        Get
            If m_PreTransaction IsNot Nothing Then
                ' The pre-transaction amount is stored with the opposite sign, so an amount of
                ' -125.50 reports a net invoice amount of 125.50.
                m_NetInvoiceAmount = Decimal.Negate(m_PreTransaction.Amount)
            End If
            Return m_NetInvoiceAmount
        End Get
        Set(ByVal Value As Decimal)
            m_NetInvoiceAmount = Value
        End Set
    End Property
    Public Property InvoiceNumber() As String
        Get
            If m_PreTransaction IsNot Nothing Then
                ' The pre-transaction's TrackingData serves as the invoice number.
                m_InvoiceNumber = m_PreTransaction.TrackingData
            End If
            Return m_InvoiceNumber
        End Get
        Set(ByVal Value As String)
            m_InvoiceNumber = Value
        End Set
    End Property
    <System.Runtime.Serialization.DataMember()>
    Public Property FileName As String
        Get
            Return m_FileName
        End Get
        Set(value As String)
            m_FileName = value
        End Set
    End Property
    Public Shared Function GetRebateInvoice(rebateInvoiceId As Integer, ByRef foodContext As FoodContext) As RebateInvoice
        ' SingleOrDefault returns Nothing when no invoice matches and throws if more than one row
        ' has the ID.
        Dim result As RebateInvoice = (From invc As RebateInvoice In foodContext.RebateInvoices
                                       Where invc.ID = rebateInvoiceId).SingleOrDefault()

        Return result
    End Function
    Public Shared Function SaveOrUpdateRebateInvoice(ByVal RebateInvoice As RebateInvoice, ByVal LastInvoiceDate As Nullable(Of Date), ByVal IsEBT As Boolean) As RebateInvoice
        Dim FDS = DataServicesFactory.GetFinanceDataService
        ' The returned instance comes from the service and may differ from the one passed in.
        Return FDS.SaveOrUpdateRebateInvoice(RebateInvoice, LastInvoiceDate, IsEBT)
    End Function
    Public Shared Function GetAllRebateInvoices() As List(Of RebateInvoice)
        Dim FDS = DataServicesFactory.GetFinanceDataService
        Return FDS.GetAllRebateInvoices()
    End Function
    Public Shared Function GetAllMonthlyRebateInvoices(StateAgencyID As Integer) As List(Of RebateInvoice)
        Dim rebateInvoices = RebateInvoice.GetAllRebateInvoices
        ' All invoices are loaded first, then those with IsMidMonthInvoice False are kept in
        ' memory.
        Return rebateInvoices.Where(Function(e) e.IsMidMonthInvoice = False).ToList
    End Function

    Public Shared Function GetNextRebateContractInvoiceNumber(redemptiondate As Date) As String
        ' Number generation for the redemption date happens entirely in the finance data service.
        Return DataServicesFactory.GetFinanceDataService.GetNextRebateContractInvoiceNumber(redemptiondate)

    End Function

    Public Shared Function GetLatestRebateInvoiceByFormulaSupplierID(ByVal formulaSupplierID As Integer, ByVal ContractId As String, ByVal OnlyIncludeInvoicesGreaterThan0UsedInMidMonth As Boolean, ByVal IsEBT As Boolean) As RebateInvoice
        Dim fnds = DataServicesFactory.GetFinanceDataService
        ' Which invoice counts as latest, and how the mid-month flag narrows the choice, is
        ' decided by the service.
        Return fnds.GetLatestRebateInvoiceByFormulaSupplierID(formulaSupplierID, ContractId, OnlyIncludeInvoicesGreaterThan0UsedInMidMonth, IsEBT)
    End Function

    Public Shared Function GetLastInvoiceDateByLastRedemptiondate(formulaSupplierID As Integer, lastRedemptiondate As DateTime, IsEBT As Boolean) As Nullable(Of DateTime)
        Dim fnds = DataServicesFactory.GetFinanceDataService

        ' The result is nullable, so callers must handle Nothing.
        Return fnds.GetLastRebateInvoiceDateByLastRedemptiondate(formulaSupplierID, lastRedemptiondate, IsEBT)
    End Function

    Public Shared Function CalculateTotalInvoiceAmount(stateAgencyID As Integer, participationMonthID As Integer) As Decimal
        Dim fnds = DataServicesFactory.GetFinanceDataService

        ' The total is computed by the service for the given agency and participation month.
        Return fnds.CalculateTotalRebateInvoiceAmount(stateAgencyID, participationMonthID)
    End Function

    Public Shared Function CalculateTotalCollectedAmount(stateAgencyID As Integer, participationMonthID As Integer) As Decimal
        Dim fnds = DataServicesFactory.GetFinanceDataService

        Return fnds.CalculateTotalRebateCollectedAmount(stateAgencyID, participationMonthID)
    End Function

    Public Shared Function PriorMonthsTotalInvoiceAmount(stateagencyid As Integer, LastRedemptionDate As Date, FormulaSupplierID As Integer) As Decimal
        Dim fnds = DataServicesFactory.GetFinanceDataService

        ' The month-closing rules behind this total belong to the service's
        ' PreviousClosedMonthsTotalInvoiceAmount.
        Return fnds.PreviousClosedMonthsTotalInvoiceAmount(stateagencyid, LastRedemptionDate, FormulaSupplierID)
    End Function

    Public Shared Function MidMonthRISForFormulaSupplier(stateagencyid As Integer, LastRedemptionDate As Date, FormulaSupplierID As Integer, ContractId As String) As List(Of RebateInvoice)
        Dim fnds = DataServicesFactory.GetFinanceDataService

        ' Returns the service's list of mid-month invoices for the supplier and contract.
        Return fnds.MidMonthRISForFormulaSupplier(stateagencyid, LastRedemptionDate, FormulaSupplierID, ContractId)
    End Function
End Class
