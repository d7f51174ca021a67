''' <summary>
''' Holds one vendor operation's assignment to a peer group, with the figures and manual-override
''' fields stored alongside it, and saves itself through the vendor data service. Each navigation
''' reference has a matching integer ID. Setting a reference copies its ID into the ID property, and
''' setting an ID that differs from the attached object's ID drops the reference. The
''' VendorOperation side also adds this assignment to, or removes it from, the operation's
''' PeerGroupAssignments, while the PeerGroup side leaves the group's collections alone.
''' </summary>
Public Class PeerGroupAssignment
    Inherits Tormevo.Model.ModelBase

    Private _PeerGroupID As Integer
    Private _AssignedDate As Date
    ''' <summary>
    ''' The nullable dates, counts and flags below are stored exactly as given; no setter in this
    ''' class checks or converts them.
    ''' </summary>
    Private _EffectiveDate As Date?
    Private _VendorOperationID As Integer
    Private _GeographicAreaID As Integer?
    Private _WICSalesVolume As Integer?
    Private _PopulationCenter As Integer?
    Private _ParticipantsServed As Integer?
    Private _ThirtyPercentCommonOwnership As Boolean?
    Private _ManualOverrideAppUserID As Integer?
    Private _lkPeerGroupAssignmentManualOverrideReason As Integer?
    Private _UserSpecifiedManualOverrideReason As String
    Private _PeerGroup As PeerGroup
    Private _VendorOperation As VendorOperation

    Public Overridable Property PeerGroupID As Integer
        Get
            Return _PeerGroupID
        End Get
        Set(value As Integer)
            ' Example: with a PeerGroup of ID 5 attached, setting 7 drops the reference and stores
            ' 7, while setting 5 again changes nothing. Dropping goes through the PeerGroup
            ' setter, which leaves PeerGroupID alone for Nothing, so no nested ID write occurs.
            If Not Object.Equals(_PeerGroupID, value) Then
                If Me.PeerGroup IsNot Nothing AndAlso Not Object.Equals(Me.PeerGroup.ID, value) Then
                    Me.PeerGroup = Nothing
                End If
                _PeerGroupID = value
            End If
        End Set
    End Property

    Public Overridable Property AssignedDate As Date
        Get
            Return _AssignedDate
        End Get
        Set(value As Date)
            _AssignedDate = value
        End Set
    End Property

    Public Overridable Property EffectiveDate As Date?
        Get
            Return _EffectiveDate
        End Get
        Set(value As Date?)
            _EffectiveDate = value
        End Set
    End Property

    Public Overridable Property VendorOperationID As Integer
        Get
            Return _VendorOperationID
        End Get
        Set(value As Integer)
            ' Same rule as PeerGroupID, but dropping VendorOperation here also runs
            ' FixupVendorOperation. That takes this assignment out of the old operation's
            ' PeerGroupAssignments before the new ID is stored.
            If Not Object.Equals(_VendorOperationID, value) Then
                If Me.VendorOperation IsNot Nothing AndAlso Not Object.Equals(Me.VendorOperation.ID, value) Then
                    Me.VendorOperation = Nothing
                End If
                _VendorOperationID = value
            End If
        End Set
    End Property

    Public Overridable Property GeographicAreaID As Integer?
        Get
            Return _GeographicAreaID
        End Get
        Set(value As Integer?)
            _GeographicAreaID = value
        End Set
    End Property

    Public Overridable Property WICSalesVolume As Integer?
        Get
            Return _WICSalesVolume
        End Get
        Set(value As Integer?)
            _WICSalesVolume = value
        End Set
    End Property

    Public Overridable Property PopulationCenter As Integer?
        Get
            Return _PopulationCenter
        End Get
        Set(value As Integer?)
            _PopulationCenter = value
        End Set
    End Property

    Public Overridable Property ParticipantsServed As Integer?
        Get
            Return _ParticipantsServed
        End Get
        Set(value As Integer?)
            _ParticipantsServed = value
        End Set
    End Property

    Public Overridable Property ThirtyPercentCommonOwnership As Boolean?
        Get
            Return _ThirtyPercentCommonOwnership
        End Get
        Set(value As Boolean?)
            _ThirtyPercentCommonOwnership = value
        End Set
    End Property

    Public Overridable Property ManualOverrideAppUserID As Integer?
        Get
            Return _ManualOverrideAppUserID
        End Get
        Set(value As Integer?)
            _ManualOverrideAppUserID = value
        End Set
    End Property

    Public Overridable Property lkPeerGroupAssignmentManualOverrideReason As Integer?
        Get
            Return _lkPeerGroupAssignmentManualOverrideReason
        End Get
        Set(value As Integer?)
            _lkPeerGroupAssignmentManualOverrideReason = value
        End Set
    End Property

    Public Overridable Property UserSpecifiedManualOverrideReason As String
        Get
            Return _UserSpecifiedManualOverrideReason
        End Get
        Set(value As String)
            _UserSpecifiedManualOverrideReason = value
        End Set
    End Property

    Public Overridable Property PeerGroup As PeerGroup
        Get
            Return _PeerGroup
        End Get
        Set(value As PeerGroup)
            ' A new group's ID is copied into PeerGroupID; setting Nothing leaves PeerGroupID
            ' unchanged. The group's collections are not touched.
            If Not ReferenceEquals(_PeerGroup, value) Then
                Dim previousValue As PeerGroup = _PeerGroup
                _PeerGroup = value
                If value IsNot Nothing Then
                    ' _PeerGroup already holds the new group, so the PeerGroupID setter finds
                    ' matching IDs and keeps the reference instead of clearing it.
                    Me.PeerGroupID = value.ID
                End If
            End If
        End Set
    End Property

    Public Overridable Property VendorOperation As VendorOperation
        Get
            Return _VendorOperation
        End Get
        Set(value As VendorOperation)
            If Not ReferenceEquals(_VendorOperation, value) Then
                Dim previousValue As VendorOperation = _VendorOperation
                _VendorOperation = value
                FixupVendorOperation(previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Keeps both ends consistent after VendorOperation changes. The assignment leaves the old
    ''' operation's list, joins the new one's at most once thanks to the Contains checks, and takes
    ''' the new operation's ID. Clearing the reference leaves VendorOperationID as it was.
    ''' </summary>
    Private Sub FixupVendorOperation(previousValue As VendorOperation)
        If previousValue IsNot Nothing AndAlso previousValue.PeerGroupAssignments.Contains(Me) Then
            previousValue.PeerGroupAssignments.Remove(Me)
        End If

        If Me.VendorOperation IsNot Nothing Then
            If Not Me.VendorOperation.PeerGroupAssignments.Contains(Me) Then
                Me.VendorOperation.PeerGroupAssignments.Add(Me)
            End If
            If Not Object.Equals(Me.VendorOperationID, Me.VendorOperation.ID) Then
                ' Routed through the property, whose check sees an attached VendorOperation with
                ' the same ID and so keeps it; the write happens only when the IDs differ.
                Me.VendorOperationID = Me.VendorOperation.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the inherited ID with the value AssignPeerGroup returns.
    ''' </summary>
    Public Sub Save()
        Me.ID = DataServicesFactory.GetVendorDataservice.AssignPeerGroup(Me)
    End Sub
End Class
