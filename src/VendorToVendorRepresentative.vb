' Models the link between one vendor and one vendor representative, each held both as an integer
' key and as a navigation object. Setting either navigation runs its Fixup method. That method
' moves this link between the old and new owners' VendorToVendorRepresentatives collections and
' copies the owner's ID into the key. Setting a key to a value that differs from the loaded
' owner's ID drops that owner.
Option Strict On

Public Class VendorToVendorRepresentative
    Inherits ModelBase

    Public Overridable Property VendorID As Integer
        Get
            Return _VendorID
        End Get
        Set(value As Integer)
            ' No _settingFK guard is used here because FixupVendor never writes VendorID when
            ' Vendor becomes Nothing, so dropping the Vendor cannot re-enter this setter.
            If Not Object.Equals(_VendorID, value) Then
                If Me.Vendor IsNot Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
                    Me.Vendor = Nothing
                End If
                _VendorID = value
            End If
        End Set
    End Property
    Private _VendorID As Integer

    Public Overridable Property VendorRepresentativeID As Integer
        Get
            Return _VendorRepresentativeID
        End Get
        Set(value As Integer)
            If Not Object.Equals(_VendorRepresentativeID, value) Then
                If Me.VendorRepresentative IsNot Nothing AndAlso Not Object.Equals(Me.VendorRepresentative.ID, value) Then
                    Me.VendorRepresentative = Nothing
                End If
                _VendorRepresentativeID = value
            End If
        End Set
    End Property
    Private _VendorRepresentativeID As Integer

    Public Overridable Property ctVendorRepresentativeType As Integer
    Public Overridable Property Vendor As Vendor
        Get
            Return _Vendor
        End Get
        Set(value As Vendor)
            If Not Object.ReferenceEquals(_Vendor, value) Then
                Dim previousValue As Vendor = _Vendor
                _Vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _Vendor As Vendor

    Public Overridable Property VendorRepresentative As VendorRepresentative
        Get
            Return _VendorRepresentative
        End Get
        Set(value As VendorRepresentative)
            If Not Object.ReferenceEquals(_VendorRepresentative, value) Then
                Dim previousValue As VendorRepresentative = _VendorRepresentative
                _VendorRepresentative = value
                FixupVendorRepresentative(previousValue)
            End If
        End Set
    End Property
    Private _VendorRepresentative As VendorRepresentative

    ''' <summary>
    ''' Removes this link from the previous vendor's collection and adds it to the new vendor's if
    ''' missing. It then writes the vendor's ID into VendorID through the setter, which keeps the
    ''' Vendor because the IDs now match. Setting Vendor to Nothing only removes the link; VendorID
    ''' keeps its last value.
    ''' </summary>
    Private Sub FixupVendor(previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.VendorToVendorRepresentatives.Contains(Me) Then
            previousValue.VendorToVendorRepresentatives.Remove(Me)
        End If

        If Me.Vendor IsNot Nothing Then
            If Not Me.Vendor.VendorToVendorRepresentatives.Contains(Me) Then
                Me.Vendor.VendorToVendorRepresentatives.Add(Me)
            End If

            If Not Object.Equals(VendorID, Me.Vendor.ID) Then
                VendorID = Me.Vendor.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps on the representative side. When that collection is a FixupCollection, adding to
    ''' it fires its handler, which sets VendorRepresentative back to this same object. The
    ''' ReferenceEquals check in the setter makes that a no-op, so the two fixups do not loop.
    ''' </summary>
    Private Sub FixupVendorRepresentative(previousValue As VendorRepresentative)
        If previousValue IsNot Nothing AndAlso previousValue.VendorToVendorRepresentatives.Contains(Me) Then
            previousValue.VendorToVendorRepresentatives.Remove(Me)
        End If

        If Me.VendorRepresentative IsNot Nothing Then
            If Not Me.VendorRepresentative.VendorToVendorRepresentatives.Contains(Me) Then
                Me.VendorRepresentative.VendorToVendorRepresentatives.Add(Me)
            End If

            If Not Object.Equals(VendorRepresentativeID, Me.VendorRepresentative.ID) Then
                VendorRepresentativeID = Me.VendorRepresentative.ID
            End If
        End If
    End Sub

End Class
