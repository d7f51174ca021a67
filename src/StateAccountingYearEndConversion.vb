' Models a year-end conversion that moves an amount from one state accounting transaction to
' another, flagged as back-spend or forward, with optional 798 reporting and soft delete. Its
' scanned-document list is filled lazily: a saved conversion loads it from the finance data
' service on first read, and an unsaved one starts empty. Documents are linked through
' AddScannedDocument and RemoveScannedDocument, which keep this in-memory list in step. Shared
' functions delegate saves, deletes, balance lookups and spend totals to the same service.
Imports System.Runtime.Serialization

<DataContract()>
<Serializable()>
Partial Public Class StateAccountingYearEndConversion
    Inherits ModelBase

#Region "Properties"

    ''' <summary>
    '''   ID of From Record
    ''' </summary>
    <DataMember()>
    Public Property StateAccountingTransactionFromID As Integer

    ''' <summary>
    '''   ID of To Record
    ''' </summary>
    <DataMember()>
    Public Property StateAccountingTransactionToID As Integer

    ''' <summary>
    '''   Used for reporting purposes (On Budget Execution Report 798)
    ''' </summary>
    <DataMember()>
    Public Property ConversionFederalFiscalYearID As Integer

    ''' <summary>
    '''   If amount is backspend 'true' otherwise 'false'
    ''' </summary>
    <DataMember()>
    Public Property IsBackSpend As Boolean

    ''' <summary>
    '''   Soft Delete
    ''' </summary>
    <DataMember()>
    Public Property IsDeleted As Boolean

    ''' <summary>
    '''   The actual calculated amount, note that To record and From records may have differing amounts if user-modified
    ''' </summary>
    <DataMember()>
    Public Property CalculatedAmount As Decimal

    ''' <summary>
    '''   FK to CommentThread.ID
    ''' </summary>
    <DataMember()>
    Public Property CommentThreadID As Nullable(Of Integer)

    ''' <summary>
    '''   AppUserID of user that performed action
    ''' </summary>
    <DataMember()>
    Public Property ConversionByAppUserID As Integer

    ''' <summary>
    '''   User Date that transaction occured
    ''' </summary>
    <DataMember()>
    Public Property ConversionDateTime As Date

    ''' <summary>
    '''   Whether user wants this transaction to be part of 798 reports
    ''' </summary>
    <DataMember()>
    Public Property ReportOn798 As Boolean

    ''' <summary>
    ''' Backing list; it stays Nothing until ScannedDocuments is first read.
    ''' </summary>
    Private m_ScannedDocuments As IList(Of YearEndConversionToScannedDocument)
    ''' <summary>
    ''' Serialized, so reading it for serialization may itself trigger the load for a saved
    ''' conversion.
    ''' </summary>
    <DataMember()>
    Public Property ScannedDocuments As IList(Of YearEndConversionToScannedDocument)
        Get
            ' ID 0 marks a conversion not yet saved. Only a nonzero ID queries the service, and
            ' the result is copied into a fresh List so it can be changed locally.
            If m_ScannedDocuments Is Nothing AndAlso Me.ID <> 0 Then
                Me.m_ScannedDocuments = New List(Of YearEndConversionToScannedDocument)(DataServicesFactory.GetFinanceDataService().GetYearEndConversionToScannedDocuments(Me.ID))
            ElseIf m_ScannedDocuments Is Nothing Then
                ' An unsaved conversion gets an empty list, so callers never see Nothing.
                Me.m_ScannedDocuments = New List(Of YearEndConversionToScannedDocument)()
            End If
            Return Me.m_ScannedDocuments
        End Get
        Private Set(ByVal value As IList(Of YearEndConversionToScannedDocument))
            ' The private setter copies the given items into a new List instead of keeping the
            ' caller's collection. A Nothing value makes the List constructor throw
            ' ArgumentNullException.
            Me.m_ScannedDocuments = New List(Of YearEndConversionToScannedDocument)(value)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Persists one document record directly, apart from this instance's list.
    ''' </summary>
    Public Shared Sub SaveScannedFileInformation(ScannedDocument As YearEndConversionToScannedDocument)
        DataServicesFactory.GetFinanceDataService.SaveYearEndConversionScannedFileInformation(ScannedDocument)
    End Sub


    ''' <summary>
    ''' Sets the back-reference and foreign key before adding the document. On an unsaved conversion
    ''' the key copied is 0.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As YearEndConversionToScannedDocument)
        scannedDoc.StateAccountingYearEndConversion = Me
        scannedDoc.StateAccountingYearEndConversionID = Me.ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(ByVal scannedDoc As YearEndConversionToScannedDocument)
        ' Going through the property first ensures the backing list exists, so the Remove on the
        ' field below cannot meet Nothing.
        If scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc) Then
            Me.m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

    ''' <summary>
    ''' Passes the FiscalYear object, agency ID and fund ID to the service.
    ''' </summary>
    Public Shared Function GetNetRemainingBalance(fiscalyear As FiscalYear, StateAgencyID As Integer, fundID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetNetRemainingBalance(fiscalyear, StateAgencyID, fundID)
    End Function

    ''' <summary>
    ''' Back-spend saves return one integer. SaveForwardSpend below returns a list of them from the
    ''' same kind of helper object.
    ''' </summary>
    Public Shared Function SaveBackSpend(backspend As SpendForwardOrBackSpendHelperClass) As Integer
        Return DataServicesFactory.GetFinanceDataService().SaveBackSpend(backspend)
    End Function

    ''' <summary>
    ''' Deletes by ID alone through the service and returns its Boolean result.
    ''' </summary>
    Public Shared Function DeleteStateAccountingYearEndConversion(ID As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService().DeleteStateAccountingYearEndConversion(ID)
    End Function

    Public Shared Function SaveForwardSpend(spendforward As SpendForwardOrBackSpendHelperClass) As List(Of Integer)
        Return DataServicesFactory.GetFinanceDataService().SaveForwardSpend(spendforward)
    End Function

    Public Shared Function GetYearEndConversionforBackSpend(fiscalyear As FiscalYear, fundID As Integer) As StateAccountingYearEndConversion
        Return DataServicesFactory.GetFinanceDataService.GetYearEndConversionforBackSpend(fiscalyear, fundID)
    End Function

    Public Shared Function GetNSAForwardSpendAmountByFY(fiscalyear As FiscalYear) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetNSAForwardSpendAmountByFY(fiscalyear)
    End Function

    ''' <summary>
    ''' Returns the service's amounts keyed by string.
    ''' </summary>
    Public Shared Function GetFoodandNSABackSpendAmountByFY(fiscalyear As FiscalYear) As Dictionary(Of String, Decimal)
        Return DataServicesFactory.GetFinanceDataService().GetFoodandNSABackSpendAmountByFY(fiscalyear)
    End Function


    Public Shared Function GetByID(ID As Integer) As StateAccountingYearEndConversion
        Return DataServicesFactory.GetFinanceDataService().GetStateAccountingYearEndConversionByID(ID)
    End Function

    ''' <summary>
    ''' Looks up forward-spend conversions by fiscal year ID, not by FiscalYear object.
    ''' </summary>
    Public Shared Function GetForwardSpendByFiscalYearID(fiscalYearID As Integer) As List(Of StateAccountingYearEndConversion)
        Return DataServicesFactory.GetFinanceDataService().GetForwardSpendByFiscalYearID(fiscalYearID)
    End Function

    ''' <summary>
    ''' Sends the whole object to the service for update and returns nothing.
    ''' </summary>
    Public Shared Sub UpdateStateAccYearEndConversion(yearEndConversion As StateAccountingYearEndConversion)
        DataServicesFactory.GetFinanceDataService.UpdateStateAccYearEndConversion(yearEndConversion)
    End Sub
End Class
