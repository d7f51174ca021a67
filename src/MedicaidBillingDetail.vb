' Carries one billing line: individual, redemption data, quantities, requested and paid amounts,
' response code and status. Everything is serialized except the two resolved lookup properties.
' The status and the participation month are stored as IDs and turned into cached objects when
' read. The ID setters clear those cached objects so the IDs and objects stay in step. Shared
' methods get the finance data service from DataServicesFactory and pass their arguments through
' for fetching, saving and paging.
Imports System.Runtime.Serialization


<DataContract()>
Public Class MedicaidBillingDetail
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property MedicaidBillingFileID As Integer


    <DataMember()>
    Public Property PreviousMedicaidBillingDetailID As Integer?


    <DataMember()>
    Public Property TransactionID As Integer?

    <DataMember()>
    Public Property IsCAP As Boolean

    <DataMember()>
    Public Property FoodSubcategoryID As Integer?

    <DataMember()>
    Public Property IndividualID As Integer


    <DataMember()>
    Public Property RedemptionDate As Date

    <DataMember()>
    Public Property [Procedure] As String

    <DataMember()>
    Public Property Icd9 As String

    <DataMember()>
    Public Property QuantityIssued As Integer

    <DataMember()>
    Public Property QuantityRedeemed As Integer

    <DataMember()>
    Public Property MedicaidCode As String

    <DataMember()>
    Public Property RedemptionAmount As Decimal

    <DataMember()>
    Public Property RequestedAmount As Decimal

    <DataMember()>
    Public Property PaidAmount As Decimal?

    <DataMember()>
    Public Property MedicaidResponseCode As Integer?

    <DataMember()>
    Public Property Comments As String

    <DataMember()>
    Public Property AdjustmentReasons As String

    <DataMember()>
    Public Property LastLoadedFileID As Integer?

    <DataMember()>
    Public Property ctMedicaidBillingDetailStatusID As Integer
        Get
            Return m_ctMedicaidBillingDetailStatusID
        End Get
        Set(ByVal value As Integer)
            ' Clears the cached status only when the ID actually changes, so assigning the same ID
            ' keeps the cache. The next read of MedicaidBillingDetailStatus then looks up the new
            ' ID.
            If m_ctMedicaidBillingDetailStatusID <> value Then
                m_ctMedicaidBillingDetailStatusID = value
                m_MedicaidBillingDetailStatus = Nothing
            End If
        End Set
    End Property
    Private m_ctMedicaidBillingDetailStatusID As Integer

    <DataMember()>
    Public Property ParticipationMonthID As Integer
        Get
            Return m_ParticipationMonthID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the status ID, this setter clears the cached month on every assignment, even
            ' of the same value. The next read of ParticipationMonth then calls
            ' GetParticipationMonth again.
            m_ParticipationMonthID = value
            m_ParticipationMonth = Nothing
        End Set
    End Property
    Private m_ParticipationMonthID As Integer

    <DataMember()>
    Public Property BilledDate As Date

    <DataMember()>
    Public Property IndividualName As String

    <DataMember()>
    Public Property FoodInstrumentIDs As List(Of Integer)

    Public Property MedicaidBillingDetailStatus As Lookup.MedicaidBillingDetailStatus
        Get
            ' Looks up the status only when the ID is above 0 and nothing is cached. Single throws
            ' if no configured status has that ID, or if more than one does. With an ID of 0 the
            ' cached value is returned as it is.
            If ctMedicaidBillingDetailStatusID > 0 And
                m_MedicaidBillingDetailStatus Is Nothing Then m_MedicaidBillingDetailStatus = Configuration.Current.MedicaidBillingDetailStatuses.Where(Function(_Status) _Status.ID = m_ctMedicaidBillingDetailStatusID).Single()
            Return m_MedicaidBillingDetailStatus
        End Get
        Set(ByVal value As Lookup.MedicaidBillingDetailStatus)
            ' Writes the backing ID field directly instead of going through the ID property, so
            ' the object just stored stays cached. Example: assigning a status with ID 3 sets the
            ' ID to 3, and later reads return that object without a lookup; assigning Nothing sets
            ' the ID to 0.
            m_MedicaidBillingDetailStatus = value
            m_ctMedicaidBillingDetailStatusID = If(value IsNot Nothing, value.ID, 0)
        End Set
    End Property
    Private m_MedicaidBillingDetailStatus As Lookup.MedicaidBillingDetailStatus

    Public ReadOnly Property ParticipationMonth As ParticipationMonth
        Get
            ' Loads even when ParticipationMonthID is 0. Only a result that is not Nothing is
            ' cached, so if GetParticipationMonth returns Nothing, every read calls it again.
            If m_ParticipationMonth Is Nothing Then m_ParticipationMonth = ParticipationMonth.GetParticipationMonth(ParticipationMonthID)
            Return m_ParticipationMonth
        End Get
    End Property
    Private m_ParticipationMonth As ParticipationMonth

#End Region

#Region "Methods"

#Region "Fetch Functions"

    Public Shared Function GetByID(medicaidBillingDetailID As Integer) As MedicaidBillingDetail
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetMedicaidBillingDetailByID(medicaidBillingDetailID)
    End Function

    Public Shared Function GetAllUnresolved() As List(Of MedicaidBillingDetail)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetMedicaidBillingDetailsUnresolved()
    End Function

    Public Shared Function GetByMedicaidBillingFileID(medicaidBillingFileID As Integer) As List(Of MedicaidBillingDetail)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetMedicaidBillingDetailsByFileID(medicaidBillingFileID)
    End Function

    Public Shared Function GetByStatus(status As Lookup.MedicaidBillingDetailStatus.Status) As List(Of MedicaidBillingDetail)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetMedicaidBillingDetailsByStatus(status)
    End Function

    Public Shared Function GetByFilter(statuses As List(Of Lookup.MedicaidBillingDetailStatus.Status), billingFileID As Integer?, individualID As Integer?, responseCode As Integer?) As List(Of MedicaidBillingDetail)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        ' Null billing file, individual or response code arguments are passed to the service
        ' unchanged.
        Return dataService.GetMedicaidBillingDetailsByFilter(statuses, billingFileID, individualID, responseCode)
    End Function

#End Region

    Public Shared Sub SaveStatuses(updatedStatuses As Dictionary(Of Integer, Lookup.MedicaidBillingDetailStatus.Status))
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        ' All changes go to the service in one call, as a dictionary of integer keys to status
        ' values.
        dataService.SaveMedicadBillingDetailStatuses(updatedStatuses)
    End Sub

    Public Shared Sub SaveList(details As List(Of MedicaidBillingDetail))
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        dataService.SaveMedicaidBillingDetails(details)
    End Sub



    'PAGING
    Public Shared Function GetRecordCount(filter As MedicaidBillingDetailFilter) As Integer
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetMedicaidBillingDetailsRecordCount(filter)
    End Function

    Public Shared Function GetPage(startRecord As Integer, recordCount As Integer, sortFields As List(Of SortDescription), filter As MedicaidBillingDetailFilter) As List(Of MedicaidBillingDetail)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        ' startRecord and recordCount are passed through unchanged. GetRecordCount takes the same
        ' filter type, so it can give the total for paging.
        Return dataService.GetMedicaidBillingDetailsPage(startRecord, recordCount, sortFields, filter)
    End Function

    Public Shared Function GetPreviews(pageSize As Integer, recordCount As Integer, sortFields As List(Of SortDescription), filter As MedicaidBillingDetailFilter) As Dictionary(Of Integer, String)
        Dim dataService = DataServicesFactory.GetFinanceDataService()
        Return dataService.GetMedicaidBillingDetailsPreview(pageSize, recordCount, sortFields, filter)
    End Function

#End Region

End Class
