' Models one clinic monitoring record for data-contract serialization: clinic and local agency
' IDs, scheduled and actual date ranges, type flags, status, closure details, and scanned-document
' links. Times of day are not stored as fields; they pass through two NullableTimespanBase
' objects, one for the schedule and one for the actual monitoring, each created when first read.
' Scanned documents are kept in two lists. ClinicMonitoringToScannedDocument is the source, and
' ScannedDocuments is copied from it the first time it is read. AddScannedDocument appends to both
' lists, while RemoveScannedDocument removes from ScannedDocuments only. CopyValuesTo copies the
' scalar fields, the times and the document list reference onto another instance.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Partial Public Class ClinicMonitoring
    Inherits ModelBase
    Public Sub New()
        ' An empty source list is created here so that the ScannedDocuments getter has something
        ' to copy and AddScannedDocument can add to it.
        m_ClinicMonitoringToScannedDocument = New List(Of ClinicMonitoringToScannedDocument)
    End Sub

    Private _LocalAgencyMonitoringID As Int32
    <DataMember()>
    Public Property LocalAgencyMonitoringID As Int32
        Get
            Return _LocalAgencyMonitoringID
        End Get
        Set(value As Int32)
            _LocalAgencyMonitoringID = value
        End Set
    End Property

    Private _ClinicID As Int32
    <DataMember()>
    Public Property ClinicID As Int32
        Get
            Return _ClinicID
        End Get
        Set(value As Int32)
            _ClinicID = value
        End Set
    End Property

    Private _LocalAgencyID As Int32
    <DataMember()>
    Public Property LocalAgencyID As Int32
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Int32)
            _LocalAgencyID = value
        End Set
    End Property

    Private _MonitoringStartDate As Nullable(Of DateTime)
    <DataMember()>
    Public Property MonitoringStartDate As Nullable(Of DateTime)
        Get
            Return _MonitoringStartDate
        End Get
        Set(value As Nullable(Of DateTime))
            _MonitoringStartDate = value
        End Set
    End Property

    Private _MonitoringEndDate As Nullable(Of DateTime)
    <DataMember()>
    Public Property MonitoringEndDate As Nullable(Of DateTime)
        Get
            Return _MonitoringEndDate
        End Get
        Set(value As Nullable(Of DateTime))
            _MonitoringEndDate = value
        End Set
    End Property

    Private _MonitoringContact As String
    <DataMember()>
    Public Property MonitoringContact As String
        Get
            Return _MonitoringContact
        End Get
        Set(value As String)
            _MonitoringContact = value
        End Set
    End Property

    Private _GeneralNotes As String
    <DataMember()>
    Public Property GeneralNotes As String
        Get
            Return _GeneralNotes
        End Get
        Set(value As String)
            _GeneralNotes = value
        End Set
    End Property

    Private _ScheduledStartDate As Nullable(Of DateTime)
    <DataMember()>
    Public Property ScheduledStartDate As Nullable(Of DateTime)
        Get
            Return _ScheduledStartDate
        End Get
        Set(value As Nullable(Of DateTime))
            _ScheduledStartDate = value
        End Set
    End Property

    Private _ScheduledEndDate As Nullable(Of DateTime)
    <DataMember()>
    Public Property ScheduledEndDate As Nullable(Of DateTime)
        Get
            Return _ScheduledEndDate
        End Get
        Set(value As Nullable(Of DateTime))
            _ScheduledEndDate = value
        End Set
    End Property

    Private _MonitoringStartRange As Nullable(Of DateTime)
    <DataMember()>
    Public Property MonitoringStartRange As Nullable(Of DateTime)
        Get
            Return _MonitoringStartRange
        End Get
        Set(value As Nullable(Of DateTime))
            _MonitoringStartRange = value
        End Set
    End Property

    Private _MonitoringEndRange As Nullable(Of DateTime)
    <DataMember()>
    Public Property MonitoringEndRange As Nullable(Of DateTime)
        Get
            Return _MonitoringEndRange
        End Get
        Set(value As Nullable(Of DateTime))
            _MonitoringEndRange = value
        End Set
    End Property

    Private _IsOnSiteMonitoring As Boolean
    <DataMember()>
    Public Property IsOnSiteMonitoring As Boolean
        Get
            Return _IsOnSiteMonitoring
        End Get
        Set(value As Boolean)
            _IsOnSiteMonitoring = value
        End Set
    End Property

    Private _IsSelfMonitoring As Boolean
    <DataMember()>
    Public Property IsSelfMonitoring As Boolean
        Get
            Return _IsSelfMonitoring
        End Get
        Set(value As Boolean)
            _IsSelfMonitoring = value
        End Set
    End Property

    Private _IsSchedule As Boolean
    <DataMember()>
    Public Property IsSchedule As Boolean
        Get
            Return _IsSchedule
        End Get
        Set(value As Boolean)
            _IsSchedule = value
        End Set
    End Property

    Private _IsCommunication As Boolean
    <DataMember()>
    Public Property IsCommunication As Boolean
        Get
            Return _IsCommunication
        End Get
        Set(value As Boolean)
            _IsCommunication = value
        End Set
    End Property

    Private _MonitoringStatus As String
    <DataMember()>
    Public Property MonitoringStatus As String
        Get
            Return _MonitoringStatus
        End Get
        Set(value As String)
            _MonitoringStatus = value
        End Set
    End Property

    Private _CompletedDate As Nullable(Of DateTime)
    <DataMember()>
    Public Property CompletedDate As Nullable(Of DateTime)
        Get
            Return _CompletedDate
        End Get
        Set(value As Nullable(Of DateTime))
            _CompletedDate = value
        End Set
    End Property

    Private _ClosedByAppUserID As Nullable(Of Int32)
    <DataMember()>
    Public Property ClosedByAppUserID As Nullable(Of Int32)
        Get
            Return _ClosedByAppUserID
        End Get
        Set(value As Nullable(Of Int32))
            _ClosedByAppUserID = value
        End Set
    End Property

    Private m_ClinicMonitoringToScannedDocument As List(Of ClinicMonitoringToScannedDocument)
    <DataMember()>
    Public Property ClinicMonitoringToScannedDocument As List(Of ClinicMonitoringToScannedDocument)
        Get
            Return m_ClinicMonitoringToScannedDocument
        End Get
        Set(value As List(Of ClinicMonitoringToScannedDocument))
            ' Stores the given reference as it is. If this is set to Nothing before
            ' ScannedDocuments is first read, that getter passes Nothing to the List constructor,
            ' which throws ArgumentNullException.
            m_ClinicMonitoringToScannedDocument = value
        End Set
    End Property
    Private m_ScannedDocuments As IList(Of ClinicMonitoringToScannedDocument)
    <DataMember()>
    Public Property ScannedDocuments As IList(Of ClinicMonitoringToScannedDocument)
        Get
            ' The copy is taken only once. For example, if ScannedDocuments is read while the
            ' source holds 2 documents, and a 3-document list is then assigned to
            ' ClinicMonitoringToScannedDocument, ScannedDocuments still holds the 2.
            If m_ScannedDocuments Is Nothing Then
                'Here we are assuming the ClinicMonitoringToScannedDocument
                'property has already been filled.  The one should never use
                'the ScannedDocuments property to add/remove/change the scanned
                'documents.  THey need to use the AddScannedDocumentMethod.  
                m_ScannedDocuments = New List(Of ClinicMonitoringToScannedDocument)(Me.ClinicMonitoringToScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Set(value As IList(Of ClinicMonitoringToScannedDocument))
            ' ToList copies the given list, and a Nothing value throws ArgumentNullException.
            m_ScannedDocuments = value.ToList
        End Set
    End Property

    ''' <summary>
    ''' Not a data member itself; the value is serialized inside
    ''' ScheduledNullableTimespanBaseObject. Reading it creates that object if it is missing.
    ''' </summary>
    Public Property ScheduledStartTime() As System.Nullable(Of System.TimeSpan)
        Get
            Return ScheduledNullableTimespanBaseObject.StartTime
        End Get
        Set(value As System.Nullable(Of System.TimeSpan))
            ScheduledNullableTimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Property ScheduledEndTime() As System.Nullable(Of System.TimeSpan)
        Get
            Return ScheduledNullableTimespanBaseObject.EndTime
        End Get
        Set(value As System.Nullable(Of System.TimeSpan))
            ScheduledNullableTimespanBaseObject.EndTime = value
        End Set
    End Property

    Private m_ScheduledNullableTimespanBaseObject As NullableTimespanBase
    <System.Runtime.Serialization.DataMember()>
    Public Property ScheduledNullableTimespanBaseObject() As NullableTimespanBase
        Get
            ' The getter never returns Nothing. After the setter is given Nothing, the next read
            ' creates a new empty object, with both times Nothing.
            If m_ScheduledNullableTimespanBaseObject Is Nothing Then
                m_ScheduledNullableTimespanBaseObject = New NullableTimespanBase
            End If
            Return m_ScheduledNullableTimespanBaseObject
        End Get
        Set(ByVal value As NullableTimespanBase)
            m_ScheduledNullableTimespanBaseObject = value
        End Set
    End Property

    ''' <summary>
    ''' Works like the scheduled times, but backed by MonitoringNullableTimespanBaseObject.
    ''' </summary>
    Public Property MonitoringStartTime() As System.Nullable(Of System.TimeSpan)
        Get
            Return MonitoringNullableTimespanBaseObject.StartTime
        End Get
        Set(value As System.Nullable(Of System.TimeSpan))
            MonitoringNullableTimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Property MonitoringEndTime() As System.Nullable(Of System.TimeSpan)
        Get
            Return MonitoringNullableTimespanBaseObject.EndTime
        End Get
        Set(value As System.Nullable(Of System.TimeSpan))
            MonitoringNullableTimespanBaseObject.EndTime = value
        End Set
    End Property

    Private m_MonitoringNullableTimespanBaseObject As NullableTimespanBase
    <System.Runtime.Serialization.DataMember()>
    Public Property MonitoringNullableTimespanBaseObject() As NullableTimespanBase
        Get
            ' Created lazily in the same way as the scheduled object, so the time properties never
            ' see Nothing.
            If m_MonitoringNullableTimespanBaseObject Is Nothing Then
                m_MonitoringNullableTimespanBaseObject = New NullableTimespanBase
            End If
            Return m_MonitoringNullableTimespanBaseObject
        End Get
        Set(ByVal value As NullableTimespanBase)
            m_MonitoringNullableTimespanBaseObject = value
        End Set
    End Property

    ''' <summary>
    ''' The document gets a back reference and this record's ID as its ClinicMonitoringID. A Nothing
    ''' argument fails at the first assignment.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As ClinicMonitoringToScannedDocument)
        scannedDoc.ClinicMonitoring = Me
        scannedDoc.ClinicMonitoringID = ID
        ' ScannedDocuments is read before the source list grows. If the copy has not been made
        ' yet, it is built without the new document, and each list then gets the document once.
        ' Reversing these two lines would put the document into the copy twice.
        Me.ScannedDocuments.Add(scannedDoc)
        Me.ClinicMonitoringToScannedDocument.Add(scannedDoc)
    End Sub

    ''' <summary>
    ''' Removes the scanned document from the ScannedDocuments collection property
    ''' </summary>
    ''' <param name="scannedDoc">The scanned document.</param>
    Public Sub RemoveScannedDocument(scannedDoc As ClinicMonitoringToScannedDocument)
        ' Removes from ScannedDocuments only; ClinicMonitoringToScannedDocument keeps the
        ' document. Calling the getter in Contains makes sure m_ScannedDocuments exists before
        ' Remove uses the field directly. Contains uses the type's default equality.
        If scannedDoc IsNot Nothing Then
            If Me.ScannedDocuments.Contains(scannedDoc) Then
                m_ScannedDocuments.Remove(scannedDoc)
            End If
        End If
    End Sub

    Public Shared Function SaveScannedFileInformation(ScannedDocument As ClinicMonitoringToScannedDocument) As Integer
        ' Returns the integer result of the common data service's save call, unchanged.
        Return DataServicesFactory.GetCommonDataservice.SaveClinicMonitoringScannedFileInformation(ScannedDocument)
    End Function

    Public Shared Function GetClinicMonitoringToScannedDocumentByClinicMonitoringID(ClinicMonitoringID As Integer) As List(Of ClinicMonitoringToScannedDocument)
        Return DataServicesFactory.GetCommonDataservice.GetClinicMonitoringToScannedDocumentByClinicMonitoringID(ClinicMonitoringID)
    End Function

    ''' <summary>
    ''' Target must already exist; ByRef is not used to replace it. The time values go through both
    ''' NullableTimespanBase objects, so the target's objects are created if it lacks them.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As ClinicMonitoring)
        With Target
            .ID = Me.ID
            .LocalAgencyMonitoringID = Me.LocalAgencyMonitoringID
            .ClinicID = Me.ClinicID
            .LocalAgencyID = Me.LocalAgencyID
            .MonitoringStartDate = Me.MonitoringStartDate
            .MonitoringStartTime = Me.MonitoringStartTime
            .MonitoringEndDate = Me.MonitoringEndDate
            .MonitoringEndTime = Me.MonitoringEndTime
            .MonitoringContact = Me.MonitoringContact
            .GeneralNotes = Me.GeneralNotes
            .ScheduledStartDate = Me.ScheduledStartDate
            .ScheduledStartTime = Me.ScheduledStartTime
            .ScheduledEndDate = Me.ScheduledEndDate
            .ScheduledEndTime = Me.ScheduledEndTime
            .MonitoringStartRange = Me.MonitoringStartRange
            .MonitoringEndRange = Me.MonitoringEndRange
            .IsOnSiteMonitoring = Me.IsOnSiteMonitoring
            .IsSelfMonitoring = Me.IsSelfMonitoring
            .MonitoringStatus = Me.MonitoringStatus
            .IsCommunication = Me.IsCommunication
            .IsSchedule = Me.IsSchedule
            .ClosedByAppUserID = Me.ClosedByAppUserID
            .CompletedDate = Me.CompletedDate
            ' The target gets the same list object, so later adds on either record show up in
            ' both. The target's ScannedDocuments copy is not touched, and if it was already built
            ' it keeps its old contents.
            .ClinicMonitoringToScannedDocument = Me.ClinicMonitoringToScannedDocument
        End With
    End Sub
End Class
