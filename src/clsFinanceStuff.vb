' Defines state accounting models: an allocated transaction that saves itself through the finance
' data service, and a versioned expense report. The report keeps its agency, participation month
' and scanned documents in step with their IDs. Changing an ID clears the cached object so the
' next read reloads it, and assigning an object sets the ID. Scanned documents are fetched on
' first read by report ID, and assigning or adding documents stamps this report's ID on them. Save
' sends the report to the finance data service and copies back only the returned ID and details.
Option Explicit On
Option Strict On

<System.Runtime.Serialization.DataContract()>
Public Class StateAccountingAllocatedTransaction
    Inherits ModelBase
#Region "DataMember"
    <System.Runtime.Serialization.DataMember()>
    Public Property StateAccountingUnallocatedTransactionID() As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property LevelInfoID() As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property AllocationAmount() As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Property CommentThreadID() As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property StateAccountingTransactionID() As Integer
#End Region

    Public Function Save() As Integer
        Dim financeService = DataServicesFactory.GetFinanceDataService
        ' Returns the service's integer result unchanged.
        Return financeService.SaveorUpdateStateAccountingAllocatedTransaction(Me)
    End Function

End Class

<System.Runtime.Serialization.DataContract()>
Public Class StateAccountingExpenseReport
    Inherits ModelBase

    Public Sub New()
        ' New reports start at version 1, are marked as the latest version, and do not request
        ' accounting transaction records.
        Version = 1
        IsLatestVersion = True
        CreateAccountingTransactionRecords = False
    End Sub

#Region "DataMembers"
    Private m_LocalAgencyID As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property LocalAgencyID() As Integer
        Get
            Return m_LocalAgencyID
        End Get
        Set(ByVal Value As Integer)
            ' Reassigning the same ID keeps the cached agency. A different ID drops it so the
            ' LocalAgency getter looks it up again.
            If m_LocalAgencyID = Value Then
                Exit Property
            End If
            m_LocalAgencyID = Value
            m_LocalAgency = Nothing
        End Set
    End Property

    Private m_ParticipationMonthID As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property ParticipationMonthID() As Integer
        Get
            Return m_ParticipationMonthID
        End Get
        Set(ByVal Value As Integer)
            ' Same rule as LocalAgencyID: only a real change clears the cached month.
            If m_ParticipationMonthID = Value Then
                Exit Property
            End If
            m_ParticipationMonthID = Value
            m_ParticipationMonth = Nothing
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property CommentThreadID() As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property Version() As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property ctExpenseReportStatusID() As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property SubmittedDateTime() As Date?
    <System.Runtime.Serialization.DataMember()>
    Public Property SubmittedAppUserID() As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property ReviewedDateTime() As Date?
    <System.Runtime.Serialization.DataMember()>
    Public Property ReviewedAppUserID() As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property IsLatestVersion() As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Property Details() As List(Of StateAccountingExpenseReportDetail)
    <System.Runtime.Serialization.DataMember()>
    Public Property CreateAccountingTransactionRecords() As Boolean

    Private m_ScannedDocuments As List(Of Tormevo.Model.StateAccountingExpenseReportToScannedDocument)
    <System.Runtime.Serialization.DataMember()>
    Public Property ScannedDocuments As List(Of Tormevo.Model.StateAccountingExpenseReportToScannedDocument)
        Get
            If (m_ScannedDocuments Is Nothing) Then
                ' Uses Me.ID at the time of the first read. The cached list is not reloaded if the
                ' ID changes later.
                m_ScannedDocuments = GetStateAccountingExpenseReportScannedDocuments(Me.ID)
                If (m_ScannedDocuments Is Nothing) Then m_ScannedDocuments = New List(Of Tormevo.Model.StateAccountingExpenseReportToScannedDocument) 'set to an empty list so it will return an empty list when accessed later, saving db access
            End If
            Return m_ScannedDocuments
        End Get
        Set(ByVal value As List(Of Tormevo.Model.StateAccountingExpenseReportToScannedDocument))
            ' Assigning the same list instance does nothing. A new list has every document's
            ' report ID overwritten with this report's ID. Assigning Nothing clears the cache, so
            ' the next read queries the data service again.
            If Not value Is m_ScannedDocuments Then
                m_ScannedDocuments = value
                If m_ScannedDocuments IsNot Nothing Then
                    For Each scannedDocument As StateAccountingExpenseReportToScannedDocument In m_ScannedDocuments
                        scannedDocument.StateAccountingExpenseReportID = Me.ID
                    Next
                End If
            End If
        End Set
    End Property

#End Region

#Region "Other Properties"
    Private m_LocalAgency As LocalAgency
    Public Property LocalAgency() As LocalAgency
        Get
            ' Searches the whole list from Clinic.GetAllLocalAgencies. When no agency matches, the
            ' result stays Nothing and the search repeats on every read.
            If m_LocalAgency Is Nothing _
                Then m_LocalAgency = (From _Agency As LocalAgency In Clinic.GetAllLocalAgencies
                                            Where _Agency.ID = LocalAgencyID).FirstOrDefault
            Return m_LocalAgency
        End Get
        Set(ByVal value As LocalAgency)
            If value Is Nothing Then Throw New ArgumentNullException("StateAccountingExpenseReport.LocalAgency cannot be null")
            m_LocalAgency = value
            ' Writes the field directly, because the LocalAgencyID setter would clear the cached
            ' agency just assigned.
            Me.m_LocalAgencyID = value.ID
        End Set
    End Property

    Private m_ParticipationMonth As ParticipationMonth
    Public Property ParticipationMonth() As ParticipationMonth
        Get
            If m_ParticipationMonth Is Nothing _
                Then m_ParticipationMonth = Tormevo.Model.ParticipationMonth.GetParticipationMonth(Me.ParticipationMonthID)
            Return m_ParticipationMonth
        End Get
        Set(ByVal value As ParticipationMonth)
            If value Is Nothing Then Throw New ArgumentNullException("StateAccountingExpenseReport.ParticipationMonth cannot be null")
            m_ParticipationMonth = value
            ' Bypasses the ParticipationMonthID setter for the same reason, keeping the month
            ' object just assigned.
            Me.m_ParticipationMonthID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Returns a DateTime for the first day of the report month. Time part set to 00:00:00.
    ''' </summary>
    Public ReadOnly Property ReportMonth() As Date
        Get
            ' Reading this may trigger the ParticipationMonth lookup, and throws if that lookup
            ' yields Nothing.
            Dim dtmVal As New Date(Me.ParticipationMonth.Year, CInt(Me.ParticipationMonth.Month), 1)
            Return dtmVal
        End Get
    End Property

    Public Property ExpenseReportStatus() As Lookup.ExpenseReportStatus.Status
        Get
            ' The stored integer is cast without a range check, so a value matching no enum member
            ' still converts.
            Return CType(Me.ctExpenseReportStatusID, Lookup.ExpenseReportStatus.Status)
        End Get
        Set(ByVal value As Lookup.ExpenseReportStatus.Status)
            Me.ctExpenseReportStatusID = CType(value, Integer)
        End Set
    End Property

#End Region

#Region "Methods"
    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As StateAccountingExpenseReportToScannedDocument)
        ' The report ID is stamped before adding. Reading ScannedDocuments may first load the
        ' existing documents from the data service.
        scannedDoc.StateAccountingExpenseReportID = Me.ID
        Me.ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(ByVal scannedDoc As StateAccountingExpenseReportToScannedDocument)
        ' Does nothing for Nothing or for a document not in the list. Contains and Remove use the
        ' list's equality comparison.
        If scannedDoc IsNot Nothing AndAlso Me.ScannedDocuments.Contains(scannedDoc) Then Me.ScannedDocuments.Remove(scannedDoc)
    End Sub

    Public Sub Save()
        Dim rpt = DataServicesFactory.GetFinanceDataService.SaveStateAccountingExpenseReport(Me)
        ' Only ID and Details are copied from the returned report; every other field keeps its
        ' current value.
        Me.ID = rpt.ID
        Me.Details = rpt.Details
    End Sub

    Public Shared Function GetByID(ByVal reportID As Integer) As StateAccountingExpenseReport
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingExpenseReportByID(reportID)
    End Function

    Public Shared Function GetAllNoDetails() As List(Of StateAccountingExpenseReport)
        Return DataServicesFactory.GetFinanceDataService.GetAllStateAccountingExpenseReportsNoDetails()
    End Function
    Public Shared Function GetAllNotDetailsByLocalAgency(localAgencyID As Integer) As List(Of StateAccountingExpenseReport)

        Return DataServicesFactory.GetFinanceDataService.GetAllStateAccountingExpenseReportsByLocalAgencyNoDetails(localAgencyID)
    End Function

    Public Shared Function GetNextExpenseReportVersionNumber(localAgencyID As Integer, ParticipationMonthID As Integer) As Integer
        ' The next version number for an agency and month is decided by the service.
        Return DataServicesFactory.GetFinanceDataService.GetNextExpenseReportVersionNumber(localAgencyID, ParticipationMonthID)
    End Function


    ''' <summary>
    ''' Used by the ScannedDocuments getter for its first load.
    ''' </summary>
    Function GetStateAccountingExpenseReportScannedDocuments(ByVal reportID As Integer) As List(Of Tormevo.Model.StateAccountingExpenseReportToScannedDocument)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingExpenseReportScannedDocuments(reportID)
    End Function

#End Region
End Class
