' Joins one staff event to one vendor, holding each side both as an integer ID and as an object.
' The object setters run a fixup that removes this link from the old object's StaffEventToVendors
' collection, adds it to the new one's and copies the new object's ID. The ID setters drop an
' object whose ID no longer matches, so an ID and its object never disagree. Both pairs follow the
' same pattern and touch no shared state.
Imports System.Runtime.Serialization

<Serializable(), DataContract>
Public Class StaffEventToVendor
    Inherits ModelBase

#Region "Primitive Properties"
    <DataMember>
    Public Overridable Property StaffEventID As Integer
        Set(ByVal value As Integer)
            ' Setting the same value does nothing, so the fixup cycle below ends once IDs match.
            If (Not Equals(_StaffEventID, value)) Then
                ' With StaffEvent.ID 7, setting 9 first sets StaffEvent to Nothing, which removes
                ' this link from event 7's collection, then stores 9.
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

    <DataMember>
    Public Overridable Property VendorID As Integer
        Set(ByVal value As Integer)
            If (Not Equals(_VendorID, value)) Then
                If Me.Vendor IsNot Nothing AndAlso Not Equals(Me.Vendor.ID, value) Then
                    Me.Vendor = Nothing
                End If
                _VendorID = value
            End If
        End Set
        Get
            Return _VendorID
        End Get
    End Property
    Private _VendorID As Integer
#End Region

#Region "Navigation Properties"

    <DataMember>
    Public Overridable Property StaffEvent As StaffEvent
        Set(ByVal value As StaffEvent)
            ' Compared by reference, so assigning the same object again skips the fixup.
            If (_StaffEvent IsNot value) Then
                Dim previousValue As StaffEvent = _StaffEvent
                _StaffEvent = value
                ' The previous object is captured before overwriting so the fixup can detach this
                ' link from it.
                Me.FixupStaffEvent(previousValue)
            End If
        End Set
        Get
            Return _StaffEvent
        End Get
    End Property
    Private _StaffEvent As StaffEvent

    <DataMember>
    Public Overridable Property Vendor As Vendor
        Set(ByVal value As Vendor)
            If (_Vendor IsNot value) Then
                Dim previousValue As Vendor = _Vendor
                _Vendor = value
                Me.FixupVendor(previousValue)
            End If
        End Set
        Get
            Return _Vendor
        End Get
    End Property
    Private _Vendor As Vendor
#End Region

#Region "Association Fixup"

    Private Sub FixupStaffEvent(previousValue As StaffEvent)
        If previousValue IsNot Nothing AndAlso
            previousValue.StaffEventToVendors.Contains(Me) Then
            previousValue.StaffEventToVendors.Remove(Me)
        End If

        If Me.StaffEvent IsNot Nothing Then
            If Not Me.StaffEvent.StaffEventToVendors.Contains(Me) Then
                Me.StaffEvent.StaffEventToVendors.Add(Me)
            End If
            ' Writes through the property; since the ID now equals StaffEvent.ID, that setter
            ' keeps the object, e.g. ID 7 with event 9 assigned ends as ID 9 with event 9.
            If Not Equals(StaffEventID, Me.StaffEvent.ID) Then
                StaffEventID = Me.StaffEvent.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as FixupStaffEvent for the vendor side and its StaffEventToVendors collection.
    ''' </summary>
    Private Sub FixupVendor(previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso
            previousValue.StaffEventToVendors.Contains(Me) Then
            previousValue.StaffEventToVendors.Remove(Me)
        End If

        If Me.Vendor IsNot Nothing Then
            If Not Me.Vendor.StaffEventToVendors.Contains(Me) Then
                Me.Vendor.StaffEventToVendors.Add(Me)
            End If
            If Not Equals(VendorID, Me.Vendor.ID) Then
                VendorID = Me.Vendor.ID
            End If
        End If
    End Sub

#End Region

End Class
