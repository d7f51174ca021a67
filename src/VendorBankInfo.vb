Imports System.ComponentModel.DataAnnotations
Imports System.Collections.Generic
Imports System.Data.Entity
Imports System.Linq


''' <summary>
''' Bank details for one vendor. VendorID, the Vendor reference and that vendor's VendorBankInfoes
''' collection are kept consistent with each other.
''' </summary>
Public Class VendorBankInfo
    Inherits ModelBase


#Region "Properties"
    '1. Likely this is new. If it isn't new, then why is the person entering it again?
    '2. Vendor bank information is too secure to store locally at TELRODOR.
    '3. How will the bank or FNS reconcile this information if the numbers mistakenly get changed?
    '4. This cannot reasonably provided back to a vendor so it can be entered in the official systems at the vendor.

    Public Overridable Shadows Property ID As Integer
    Public Overridable Property VendorID As Integer
        Get
            Return _VendorID
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(_VendorID, value) Then
                ' Setting an ID that differs from the attached Vendor's ID drops the reference, so
                ' the ID and the navigation property cannot disagree.
                If Vendor IsNot Nothing AndAlso Not Object.Equals(Vendor.ID, value) Then
                    Vendor = Nothing
                End If
                _VendorID = value
            End If
        End Set
    End Property
    Private _VendorID As Integer

    Public Overridable Property BankName() As String
    Public Overridable Property BankRoutingNumber() As String
    Public Overridable Property BankAccountNumber() As String

    Public Overridable Property Vendor() As Vendor
        Get
            Return _Vendor
        End Get
        Set(ByVal value As Vendor)
            If Not ReferenceEquals(_Vendor, value) Then
                Dim previousValue As Vendor = _Vendor
                _Vendor = value
                ' Fixup runs after the field is assigned, so Vendor already returns the new value
                ' inside FixupVendor.
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _Vendor As Vendor

    Private Sub FixupVendor(ByVal previousValue As Vendor)
        ' Detaches from the old vendor first, then attaches to the new one. The Contains checks
        ' keep each collection free of duplicates.
        If previousValue IsNot Nothing AndAlso previousValue.VendorBankInfoes.Contains(Me) Then
            previousValue.VendorBankInfoes.Remove(Me)
        End If

        If Vendor IsNot Nothing Then
            If Not Vendor.VendorBankInfoes.Contains(Me) Then
                Vendor.VendorBankInfoes.Add(Me)
            End If

            If Not Object.Equals(VendorID, Vendor.ID) Then
                ' This re-enters the VendorID setter. Because the new ID equals Vendor.ID, the
                ' Vendor reference is kept.
                VendorID = Vendor.ID
            End If
        End If
    End Sub

#End Region


#Region "Methods"

    Public Shared Function GetVendorBankInfo(VendorID As Integer) As VendorBankInfo
        Dim vb As VendorBankInfo
        vb = DataServicesFactory.GetVendorDataservice().GetVendorBankInfo(VendorID)
        Return vb
    End Function
    Public Shared Function InsertOrUpdateVendorBankInfo(VendorBankInfo As VendorBankInfo) As Integer
        Dim id As Integer
        ' Returns the ID given back by the data service. This method does not assign it to the
        ' passed instance.
        id = DataServicesFactory.GetVendorDataservice.InsertOrUpdateVendorBankInfo(VendorBankInfo)
        Return id
    End Function

    Public Function InsertOrUpdateVendorBankInfo() As Integer
        Dim id As Integer
        id = DataServicesFactory.GetVendorDataservice.InsertOrUpdateVendorBankInfo(Me)
        Return id
    End Function


#End Region

End Class
