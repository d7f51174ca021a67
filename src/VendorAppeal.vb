' Models a vendor's appeal, optionally tied to an investigation, and keeps its foreign-key IDs and
' object references in step in both directions. Setting Vendor or Investigation runs a fixup that
' moves this appeal between the parents' VendorAppeals lists and copies the parent's ID. Setting
' VendorID or InvestigationID drops a loaded parent whose ID no longer matches, and the _settingFK
' flag stops that path from nulling the ID it is about to store. Status and outcome objects are
' resolved lazily from Configuration.Current by ID, child lists are created empty on first read,
' and saving and loading go through the vendor data service.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup
Imports Microsoft.VisualBasic

<DataContract>
Partial Public Class VendorAppeal
    Inherits ModelBase
    ''' <summary>
    ''' True only while the VendorID or InvestigationID setter runs, so FixupInvestigation can tell
    ''' a parent cleared by an ID change from one cleared directly.
    ''' </summary>
    Private _settingFK As Boolean
    Private _VendorID As Integer
    Private _InvestigationID As Integer?
    Private m_VendorAppealStatus As VendorAppealStatus
    Private m_VendorAppealOutcome As VendorAppealOutcome
    Private _VendorAppealViolationsReversed As VendorAppealViolationsReversed
    Private _Investigation As Investigation
    Private _Vendor As Vendor
    Private _VendorAppealHearings As List(Of VendorAppealHearing)
    Private _VendorRepresentatives As List(Of VendorRepresentative)
    Private _ScannedDocuments As List(Of VendorAppealToScannedDocument)
    Private _VendorAppealViolationsReverseds As List(Of VendorAppealViolationsReversed)

#Region " Constructors "
    ''' <summary>
    ''' A new appeal's RequestedDate defaults to the current date with no time part.
    ''' </summary>
    Public Sub New()
        RequestedDate = Today()
        _settingFK = False
    End Sub
#End Region

#Region "Properties"
    <DataMember>
    Public Overridable Property VendorID As Integer
        Get
            Return _VendorID
        End Get
        Set
            ' Finally resets the flag even if clearing Vendor throws. Example: with VendorID 5 and
            ' a loaded Vendor whose ID is 5, assigning 7 clears Vendor, which removes this appeal
            ' from that vendor's VendorAppeals, then stores 7; assigning 5 again does nothing.
            Try
                _settingFK = True
                If Not Object.Equals(_VendorID, Value) Then
                    If Vendor IsNot Nothing AndAlso Not Object.Equals(Vendor.ID, Value) Then
                        Vendor = Nothing
                    End If
                    _VendorID = Value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    <DataMember>
    Public Overridable Property InvestigationID As Integer?
        Get
            Return _InvestigationID
        End Get
        Set
            Try
                _settingFK = True
                If Not Object.Equals(_InvestigationID, Value) Then
                    ' Clearing Investigation runs FixupInvestigation with no parent, and because
                    ' _settingFK is True its branch that sets InvestigationID to Nothing is
                    ' skipped, so that step does not reset InvestigationID to Nothing before the
                    ' value is stored.
                    If Investigation IsNot Nothing AndAlso Not Object.Equals(Investigation.ID, Value) Then
                        Investigation = Nothing
                    End If
                    _InvestigationID = Value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    <DataMember>
    Public Overridable Property RequestedDate As DateTime
    <DataMember>
    Public Overridable Property OutcomeDate As DateTime?
    <DataMember>
    Public Property VendorAppealStatusID As Integer
    Public Property VendorAppealStatus As VendorAppealStatus
        Get
            ' Integer Nothing is 0, so ID 0 means no status. Otherwise the entry is looked up once
            ' and cached; Single throws if the configuration has no entry, or more than one, with
            ' that ID. The cached object is reused until this property is set, even if
            ' VendorAppealStatusID is changed directly.
            If m_VendorAppealStatus Is Nothing AndAlso VendorAppealStatusID <> Nothing Then
                m_VendorAppealStatus = Configuration.Current.VendorAppealStatuses.Where(Function(_Item) _Item.ID = VendorAppealStatusID).Single
            End If
            Return m_VendorAppealStatus
        End Get
        Set
            ' Assigning Nothing drops the cached object but keeps VendorAppealStatusID, so the
            ' next read resolves the old ID again.
            If Not Value Is Nothing Then
                VendorAppealStatusID = Value.ID
            End If
            m_VendorAppealStatus = Value
        End Set
    End Property
    <DataMember>
    Public Property VendorAppealOutcomeID As Integer?
    <DataMember>
    Public Property CommentThreadID As Integer?
    Public Property VendorAppealOutcome As VendorAppealOutcome
        Get
            ' A Nothing VendorAppealOutcomeID makes the comparison Nothing, which If treats as
            ' False, so Nothing and 0 both skip the lookup.
            If m_VendorAppealOutcome Is Nothing AndAlso VendorAppealOutcomeID <> 0 Then
                m_VendorAppealOutcome = Configuration.Current.VendorAppealOutcomes.Where(Function(_Item) _Item.ID = VendorAppealOutcomeID).Single
            End If
            Return m_VendorAppealOutcome
        End Get
        Set(value As VendorAppealOutcome)
            ' As with status, assigning Nothing keeps the stored outcome ID.
            If value IsNot Nothing Then
                VendorAppealOutcomeID = value.ID
            End If
            m_VendorAppealOutcome = value
        End Set
    End Property
    <DataMember>
    Public Overridable Property VendorAppealViolationsReversed As VendorAppealViolationsReversed
        Get
            ' Reads never return Nothing; a blank instance is created and kept on first access.
            If _VendorAppealViolationsReversed Is Nothing Then
                _VendorAppealViolationsReversed = New VendorAppealViolationsReversed
            End If
            Return _VendorAppealViolationsReversed
        End Get
        Set
            _VendorAppealViolationsReversed = Value
        End Set
    End Property
#End Region

#Region "Navigation Properties"

    Public Overridable Property Investigation As Investigation
        Get
            Return _Investigation
        End Get
        Set
            ' Only a change of reference acts; the field is set before the fixup so it sees the
            ' new parent while receiving the old one.
            If Not (_Investigation Is Value) Then
                Dim previousValue = _Investigation
                _Investigation = Value
                FixupInvestigation(previousValue)
            End If
        End Set
    End Property

    Public Overridable Property Vendor As Vendor
        Get
            Return _Vendor
        End Get
        Set
            If Not (_Vendor Is Value) Then
                Dim previousValue = _Vendor
                _Vendor = Value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    <DataMember>
    Public Overridable Property VendorAppealHearings As List(Of VendorAppealHearing)
        Get
            ' Created empty on first read so callers can add without a null check.
            If _VendorAppealHearings Is Nothing Then
                _VendorAppealHearings = New List(Of VendorAppealHearing)
            End If
            Return _VendorAppealHearings
        End Get
        Set
            _VendorAppealHearings = Value
        End Set
    End Property
    <DataMember>
    Public Overridable Property VendorRepresentatives As List(Of VendorRepresentative)
        Get
            If _VendorRepresentatives Is Nothing Then
                _VendorRepresentatives = New List(Of VendorRepresentative)
            End If
            Return _VendorRepresentatives
        End Get
        Set
            _VendorRepresentatives = Value
        End Set
    End Property
    <DataMember>
    Public Property ScannedDocuments As IList(Of VendorAppealToScannedDocument)
        Get
            If _ScannedDocuments Is Nothing Then
                _ScannedDocuments = New List(Of VendorAppealToScannedDocument)
            End If
            Return _ScannedDocuments
        End Get
        Private Set(value As IList(Of VendorAppealToScannedDocument))
            ' ToList stores a new list built from the given items, not the caller's collection; a
            ' Nothing argument throws.
            _ScannedDocuments = value.ToList()
        End Set
    End Property
    <DataMember>
    Public Overridable Property VendorAppealViolationsReverseds As List(Of VendorAppealViolationsReversed)
        Get
            If _VendorAppealViolationsReverseds Is Nothing Then
                _VendorAppealViolationsReverseds = New List(Of VendorAppealViolationsReversed)
            End If
            Return _VendorAppealViolationsReverseds
        End Get
        Set
            _VendorAppealViolationsReverseds = Value
        End Set
    End Property

#End Region

    Private Sub FixupInvestigation(previousValue As Investigation)
        ' Detach from the old parent, then attach to the new one; the Contains checks avoid
        ' duplicates when this appeal is already in or already gone from a list.
        If previousValue IsNot Nothing AndAlso previousValue.VendorAppeals.Contains(Me) Then
            previousValue.VendorAppeals.Remove(Me)
        End If

        If Investigation IsNot Nothing Then
            If Not Investigation.VendorAppeals.Contains(Me) Then
                Investigation.VendorAppeals.Add(Me)
            End If
            If Not Object.Equals(InvestigationID, Investigation.ID) Then
                InvestigationID = Investigation.ID
            End If
        ElseIf Not _settingFK Then
            InvestigationID = Nothing
        End If
    End Sub

    Private Sub FixupVendor(previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.VendorAppeals.Contains(Me) Then
            previousValue.VendorAppeals.Remove(Me)
        End If

        ' Unlike FixupInvestigation, there is no branch here that resets VendorID when Vendor is
        ' cleared.
        If Vendor IsNot Nothing Then
            If Not Vendor.VendorAppeals.Contains(Me) Then
                Vendor.VendorAppeals.Add(Me)
            End If
            If Not Object.Equals(VendorID, Vendor.ID) Then
                VendorID = Vendor.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each added hearing is pointed at this appeal, and the hearing's own fixup adds it to
    ''' VendorAppealHearings only if absent. A removed hearing is detached only if it still points
    ''' here, so one already moved to another appeal is left alone.
    ''' </summary>
    Private Sub FixupVendorAppealHearings(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorAppealHearing In e.NewItems
                item.VendorAppeal = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorAppealHearing In e.OldItems
                If item.VendorAppeal Is Me Then
                    item.VendorAppeal = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorAppealViolationsReverseds(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorAppealViolationsReversed In e.NewItems
                item.VendorAppeal = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorAppealViolationsReversed In e.OldItems
                If item.VendorAppeal Is Me Then
                    item.VendorAppeal = Nothing
                End If
            Next
        End If
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Copies this appeal's current ID; a later change of that ID is not passed on, and adding a
    ''' document twice adds it twice.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As VendorAppealToScannedDocument)
        scannedDoc.VendorAppeal = Me
        scannedDoc.VendorAppealID = Me.ID
        Me.ScannedDocuments.Add(scannedDoc)
    End Sub

    ''' <summary>
    ''' Nothing or an absent document is ignored; the document's own back-reference and ID are left
    ''' as they were.
    ''' </summary>
    Public Sub RemoveScannedDocument(scannedDoc As VendorAppealToScannedDocument)
        If scannedDoc IsNot Nothing Then
            If ScannedDocuments.Contains(scannedDoc) Then
                Me._ScannedDocuments.Remove(scannedDoc)
            End If
        End If
    End Sub

    Public Shared Function Save(VendorAppeal As VendorAppeal) As VendorAppeal
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateVendorAppeal(VendorAppeal)
    End Function

    Public Shared Function GetVendorAppeal(VendorAppealID As Integer) As VendorAppeal
        Return DataServicesFactory.GetVendorDataservice.GetVendorAppeal(VendorAppealID)
    End Function

    Public Shared Function GetVendorAppealByInvestigation(InvestigationID As Integer) As VendorAppeal
        Return DataServicesFactory.GetVendorDataservice.GetVendorAppealByInvestigation(InvestigationID)
    End Function

    ''' <summary>
    ''' After the base reset each child list is replaced with a new empty one; items in the old
    ''' lists keep their VendorAppeal references.
    ''' </summary>
    Public Overrides Sub ClearModelFields(Optional TreatAsNew As Boolean = True)
        MyBase.ClearModelFields(TreatAsNew)

        _VendorAppealHearings = New List(Of VendorAppealHearing)
        _VendorRepresentatives = New List(Of VendorRepresentative)
        _ScannedDocuments = New List(Of VendorAppealToScannedDocument)
        _VendorAppealViolationsReverseds = New List(Of VendorAppealViolationsReversed)

    End Sub

#End Region

End Class
