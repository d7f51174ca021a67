' Holds a formula supplier's rebate contract: identifiers, account, date range, optional algorithm
' and comment thread, a forecasting flag, its detail rows and its scanned documents. Both
' collections are created on first read, and scanned documents are loaded from the food data
' service when the contract already has an ID. Display properties derive the supplier and a label
' from FormulaSupplierID. Shared functions pass saving, lookups and prescription changes straight
' to the food data service.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

<Serializable, DataContract()>
Public Class RebateContract
    Inherits ModelBase

    Private m_RebateContractDetails As List(Of RebateContractDetail)
    Private m_ScannedDocuments As List(Of RebateContractScannedDocument)

    <DataMember()>
    Overridable Property FormulaSupplierID As Integer

    <DataMember()>
    Overridable Property Description As String

    <DataMember()>
    Overridable Property ContractId As String

    <DataMember()>
    Overridable Property AccountNumber As String

    <DataMember()>
    Overridable Property ContractStartDate As Date

    <DataMember()>
    Overridable Property ContractEndDate As Date

    <DataMember()>
    Overridable Property UnderRedemptionAlgorithmID As Integer?

    <DataMember()>
    Overridable Property CommentThreadID As Integer?

    <DataMember()>
    Overridable Property IsForecastingModel As Boolean

    <DataMember()>
    Overridable Property RebateContractDetails As List(Of RebateContractDetail)
        Get
            ' Never returns Nothing: a Nothing assigned through the setter is swapped for a new
            ' empty list on the next read.
            If m_RebateContractDetails Is Nothing Then m_RebateContractDetails = New List(Of RebateContractDetail)
            Return m_RebateContractDetails
        End Get
        Set(ByVal value As List(Of RebateContractDetail))
            m_RebateContractDetails = value
        End Set
    End Property

    <DataMember()>
    Public Property ScannedDocuments As IList(Of RebateContractScannedDocument)
        Get
            ' Loading happens only for a saved contract (ID not 0) and only while nothing is
            ' cached. An unsaved contract caches an empty list instead, and that list is kept
            ' after the contract gets an ID.
            If m_ScannedDocuments Is Nothing AndAlso ID <> 0 Then m_ScannedDocuments = New List(Of RebateContractScannedDocument)(DataServicesFactory.GetFoodDataService().GetRebateContractScannedDocuments(ID))
            If m_ScannedDocuments Is Nothing Then m_ScannedDocuments = New List(Of RebateContractScannedDocument)
            Return m_ScannedDocuments
        End Get
        Private Set(ByVal value As IList(Of RebateContractScannedDocument))
            ' ToList copies the incoming items into a new list held by this contract.
            m_ScannedDocuments = value.ToList()
        End Set
    End Property

    Public ReadOnly Property FormulaSupplier As FormulaSupplier
        Get
            ' An unsaved contract reports no supplier even when FormulaSupplierID is set; each
            ' read queries the supplier again.
            If ID = 0 Then Return Nothing
            Return FormulaSupplier.GetFormulaSupplierByID(FormulaSupplierID)
        End Get
    End Property

    Public ReadOnly Property FormulaSupplierName As String
        Get
            If ID = 0 Then Return Nothing
            Return FormulaSupplier.GetFormulaSupplierByID(FormulaSupplierID).Name
        End Get
    End Property

    Public ReadOnly Property GridImage As String
        Get
            ' Only the date parts are compared, so a contract ending today still returns the
            ' second path; from the day after ContractEndDate the first is returned.
            If TormevoDate.Today.Date > ContractEndDate.Date Then
                Return "/Tormevo.Clinic.View;component/Resources/Images/mgnfyglsXP16x.gif"
            Else
                Return "/Tormevo.Clinic.View;component/Resources/Images/pencil.png"
            End If
        End Get
    End Property

    Public ReadOnly Property ContractIDPlusFormulaSupplierName As String
        Get
            ' A null or empty ContractId becomes a space. For ContractId "A7" the label is
            ' "(ID:A7) " plus the supplier name, and for an empty one it is "(ID: ) " plus the
            ' name.
            Dim _ContractID = If(String.IsNullOrEmpty(ContractId), " ", ContractId)
            Return "(ID:" + _ContractID + ") " + FormulaSupplierName
        End Get
    End Property

#Region "Methods"

    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As RebateContractScannedDocument)
        scannedDoc.RebateContract = Me
        ' RebateContractID copies the current ID, so a document added to an unsaved contract gets
        ' 0 here.
        scannedDoc.RebateContractID = ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(ByVal scannedDoc As RebateContractScannedDocument)
        If scannedDoc Is Nothing Then Return
        ' Reading ScannedDocuments first makes sure the backing list is loaded before the item is
        ' removed from the field directly.
        If Me.ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

    Public Shared Function SaveOrUpdateRebateContract(RebateContract As RebateContract) As RebateContract
        Dim _service = DataServicesFactory.GetFoodDataService()
        Return _service.SaveOrUpdateRebateContract(RebateContract)
    End Function

    Public Shared Function GetRebateContractsForNormalNonForecastRelated(ManufacturerID As Integer?, StartDate As Date?, EndDate As Date?) As List(Of RebateContract)
        Dim _Service = DataServicesFactory.GetFoodDataService()

        ' The last argument is False here and True in GetRebateContractsForForecastModeling;
        ' otherwise the two calls are identical.
        Return _Service.GetAllRebateContracts(ManufacturerID, StartDate, EndDate, False)
    End Function

    Public Shared Function GetRebateContractsForForecastModeling(ManufacturerID As Integer?, StartDate As Date?, EndDate As Date?) As List(Of RebateContract)
        Dim _Service = DataServicesFactory.GetFoodDataService()

        Return _Service.GetAllRebateContracts(ManufacturerID, StartDate, EndDate, True)
    End Function

    Public Shared Function GetRebateContractThatWasEffective(ByVal FormulaSupplierID As Integer, ContractId As String, AsOfDate As Date) As RebateContract
        Dim _Service = DataServicesFactory.GetFoodDataService()

        Return _Service.GetRebateContractThatWasEffective(FormulaSupplierID, ContractId, AsOfDate)

    End Function

    Public Shared Function GetRebateContractbyId(id As Integer) As RebateContract
        Dim _Service = DataServicesFactory.GetFoodDataService()

        Return _Service.GetRebateContractbyId(id)
    End Function

    Public Shared Function ChangePrescriptionsBasedOnNewRebateContract(PriorRebateContractEffectiveDate As Date, NewRebateContractEffectiveDate As Date, FoodSubcategories As List(Of Tuple(Of Integer, Integer))) As Boolean
        Dim _Service = DataServicesFactory.GetFoodDataService()

        Return _Service.ChangePrescriptionsBasedOnNewRebateContract(PriorRebateContractEffectiveDate, NewRebateContractEffectiveDate, FoodSubcategories)
    End Function

#End Region
End Class
