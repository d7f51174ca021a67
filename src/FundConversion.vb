' Records a conversion of funds between two state accounting transactions for a state agency and
' fiscal year, along with its scanned documents. The document list is loaded from the finance data
' service the first time it is read on a saved conversion. An unsaved conversion gets an empty
' list instead. Add and remove edit that in-memory list only. Saving and every shared query go
' straight to the finance data service.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class FundConversion
    Inherits ModelBase

#Region "Class Properties"

#Region "Primitive Properties"
    <DataMember()>
    Public Property FiscalYearID As Integer

    <DataMember()>
    Public Property StateAgencyID As Integer

    <DataMember()>
    Public Property FNSApproved As Nullable(Of Boolean)

    <DataMember()>
    Public Property FundConversionTypeID As Integer

    <DataMember()>
    Public Property FromStateAccountingTransactionID As Integer

    <DataMember()>
    Public Property ToStateAccountingTransactionID As Integer

    <DataMember()>
    Public Property AllowableConversion As Nullable(Of Decimal)

    <DataMember()>
    Public Property CommentThreadID As Integer

    <DataMember()>
    Public Property ConversionAppUserID As Integer

    <DataMember()>
    Public Property ConversionDate As Date

#End Region

#Region "Navigation Properties"

    <DataMember()>
    Public Overridable Property FromStateAccountingTransaction As StateAccountingTransaction

    <DataMember()>
    Public Overridable Property ToStateAccountingTransaction As StateAccountingTransaction

#End Region

#Region "Collection Properites"

    <DataMember()>
    Public Property ScannedDocuments As IList(Of FundConversionToScannedDocument)
        Private Set(value As IList(Of FundConversionToScannedDocument))
            ' ToList copies the incoming items into a new list, so later changes to the caller's
            ' collection are not seen here. A Nothing value makes ToList throw.
            m_ScannedDocuments = value.ToList
        End Set
        Get
            ' ID <> Nothing means ID is not 0. If the list is first read while ID is 0, the empty
            ' list is cached. A later read after an ID has been assigned then returns that cached
            ' list and does not go to the service.
            If m_ScannedDocuments Is Nothing AndAlso ID <> Nothing Then
                m_ScannedDocuments = New List(Of FundConversionToScannedDocument)(DataServicesFactory.GetFinanceDataService().GetFundConversionScannedDocuments(Me.ID))
                Return m_ScannedDocuments
            ElseIf m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of FundConversionToScannedDocument)()
                Return m_ScannedDocuments
            Else
                Return m_ScannedDocuments
            End If
        End Get
    End Property
    Private m_ScannedDocuments As List(Of FundConversionToScannedDocument)

#End Region

#End Region

#Region "Methods"
    Sub save()
        ' The FundConversion returned by SaveFundConversion is not used. This instance keeps only
        ' what the service sets on it directly.
        SaveFundConversion(Me)
    End Sub

    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As FundConversionToScannedDocument)
        ' Sets both the back-reference and the key. For an unsaved conversion ID is 0, so the
        ' document's FundConversionID is 0 until it is set again.
        scannedDoc.FundConversion = Me
        scannedDoc.FundConversionID = ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(ByVal scannedDoc As FundConversionToScannedDocument)
        ' Reading ScannedDocuments first makes sure the backing list exists, or is loaded, before
        ' Contains runs. The direct Remove on m_ScannedDocuments after it therefore never meets
        ' Nothing. A document not in the list is ignored.
        If scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

#End Region

#Region "Class Methods"

    Public Shared Sub SaveScannedFileInformation(ScannedDocument As FundConversionToScannedDocument)
        DataServicesFactory.GetFinanceDataService().SaveFundConversionScannedFileInformation(ScannedDocument)
    End Sub

    Public Shared Function SaveFundConversion(fundconversion As FundConversion) As FundConversion
        Return DataServicesFactory.GetFinanceDataService().SaveFundConversion(fundconversion)
    End Function

    Public Shared Function GetFundConversionByFiscalYearAndStateAgency(ByVal fiscalYearID As Integer, StateAgencyID As Integer) As List(Of FundConversion)
        Return DataServicesFactory.GetFinanceDataService().GetFundConversionByFiscalYearAndStateAgency(fiscalYearID, StateAgencyID)
    End Function

    ''' <summary>
    ''' Takes the whole FiscalYear object rather than its ID and passes it to the service unchanged.
    ''' </summary>
    Public Shared Function CalculateAGPForTYPEIIConversion(fiscalYear As FiscalYear, stateAgencyID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().CalculateAGPForTYPEIIConversion(fiscalYear, stateAgencyID)
    End Function

    Public Shared Function GetFundConversionByID(ByVal ID As Integer) As FundConversion
        Return DataServicesFactory.GetFinanceDataService().GetFundConversionByID(ID)
    End Function

    ''' <summary>
    ''' This function returns the amount of funds that have been converted using the specified StateAgencyID, FiscalYearID and FundConversionTypeIDs.
    ''' </summary>
    ''' <param name="stateAgencyID">An Integer value that represents the StateAgencyID</param>
    ''' <param name="fiscalYearID">An Integer value that represents the FiscalYearID</param>
    ''' <param name="fundConversionTypeIDs">A List of integers that represents FundConversionTypeID/TypeIDs</param>
    ''' <returns>A decimal value</returns>
    Public Shared Function GetConversionAmount(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal fundConversionTypeIDs As List(Of Integer)) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetFundConversionAmount(stateAgencyID, fiscalYearID, fundConversionTypeIDs)
    End Function

#End Region

End Class
