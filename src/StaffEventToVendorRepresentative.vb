''' <summary>
''' Joins one staff event to one vendor representative, holding each side as an integer ID and as an
''' object. Setting an object removes this link from the old object's
''' StaffEventToVendorRepresentatives collection, adds it to the new one's and copies the new ID;
''' setting an ID that disagrees with the held object drops that object. It has its own ID property
''' and is marked only Serializable, with no data contract attributes.
''' </summary>
<Serializable()>
Public Class StaffEventToVendorRepresentative
    Inherits ModelBase

#Region "Primitive Properties"
    ''' <summary>
    ''' Shadows hides the inherited ID only for code using this type; code holding the object as
    ''' ModelBase reads the base member, so the two values can differ.
    ''' </summary>
    Public Overridable Shadows Property ID As Integer

    Public Overridable Property StaffEventID As Integer
        Set(ByVal value As Integer)
            ' Unchanged values return at once, which ends the setter-fixup cycle when IDs already
            ' agree.
            If (Not Equals(_StaffEventID, value)) Then
                ' With VendorRepresentative-style pairs alike: StaffEvent.ID 4 and a new value 6
                ' first sets StaffEvent to Nothing, removing this link from event 4's collection,
                ' then stores 6.
                If Me.StaffEvent IsNot Nothing AndAlso Not Equals(Me.StaffEvent.ID, value) Then
                    Me.StaffEvent = Nothing
                End If
                _StaffEventID = value
            End If
        End Set
        Get
            Return _StaffEventID
        End Get
    End Property
    Private _StaffEventID As Integer

    Public Overridable Property VendorRepresentativeID As Integer
        Set(ByVal value As Integer)
            If (Not Equals(_VendorRepresentativeID, value)) Then
                ' A representative whose ID differs from the new value is detached the same way
                ' before the ID is stored.
                If Me.VendorRepresentative IsNot Nothing AndAlso Not Equals(Me.VendorRepresentative.ID, value) Then
                    Me.VendorRepresentative = Nothing
                End If
                _VendorRepresentativeID = value
            End If
        End Set
        Get
            Return _VendorRepresentativeID
        End Get
    End Property
    Private _VendorRepresentativeID As Integer
#End Region

#Region "Navigation Properties"

    Public Overridable Property StaffEvent As StaffEvent
        Set(ByVal value As StaffEvent)
            ' Reference comparison, so reassigning the current object does not run the fixup.
            If (_StaffEvent IsNot value) Then
                Dim previousValue As StaffEvent = _StaffEvent
                _StaffEvent = value
                ' The old object is kept so the fixup can remove this link from its collection
                ' after the field changes.
                Me.FixupStaffEvent(previousValue)
            End If
        End Set
        Get
            Return _StaffEvent
        End Get
    End Property
    Private _StaffEvent As StaffEvent

    Public Overridable Property VendorRepresentative As VendorRepresentative
        Set(ByVal value As VendorRepresentative)
            If (_VendorRepresentative IsNot value) Then
                Dim previousValue As VendorRepresentative = _VendorRepresentative
                _VendorRepresentative = value
                Me.FixupVendorRepresentative(previousValue)
            End If
        End Set
        Get
            Return _VendorRepresentative
        End Get
    End Property
    Private _VendorRepresentative As VendorRepresentative
#End Region

#Region "Association Fixup"

    Private Sub FixupStaffEvent(previousValue As StaffEvent)
        If previousValue IsNot Nothing AndAlso
            previousValue.StaffEventToVendorRepresentatives.Contains(Me) Then
            previousValue.StaffEventToVendorRepresentatives.Remove(Me)
        End If

        If Me.StaffEvent IsNot Nothing Then
            ' Adding only when absent keeps the collection free of duplicate entries for this
            ' link.
            If Not Me.StaffEvent.StaffEventToVendorRepresentatives.Contains(Me) Then
                Me.StaffEvent.StaffEventToVendorRepresentatives.Add(Me)
            End If
            ' The ID now matches the object, so the StaffEventID setter keeps StaffEvent and the
            ' calls stop here.
            If Not Equals(StaffEventID, Me.StaffEvent.ID) Then
                StaffEventID = Me.StaffEvent.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupStaffEvent for the representative side, using the representative's
    ''' StaffEventToVendorRepresentatives collection.
    ''' </summary>
    Private Sub FixupVendorRepresentative(previousValue As VendorRepresentative)
        If previousValue IsNot Nothing AndAlso
            previousValue.StaffEventToVendorRepresentatives.Contains(Me) Then
            previousValue.StaffEventToVendorRepresentatives.Remove(Me)
        End If

        If Me.VendorRepresentative IsNot Nothing Then
            If Not Me.VendorRepresentative.StaffEventToVendorRepresentatives.Contains(Me) Then
                Me.VendorRepresentative.StaffEventToVendorRepresentatives.Add(Me)
            End If
            ' Setting VendorRepresentativeID through the property is safe to repeat: a matching ID
            ' leaves the object in place.
            If Not Equals(VendorRepresentativeID, Me.VendorRepresentative.ID) Then
                VendorRepresentativeID = Me.VendorRepresentative.ID
            End If
        End If
    End Sub

#End Region

End Class
