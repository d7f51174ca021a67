''' <summary>
''' Holds a parent vendor's bank name, routing number and account number as a serializable data
''' contract, with a foreign key and an optional VendorParent object that the two setters keep in
''' step. The shared functions fetch a record by parent key or delete one by ID. The instance
''' function sends itself to the vendor data service for insert or update and returns the service's
''' Integer result.
''' </summary>
<Runtime.Serialization.DataContract()> _
Public Class CorporateBankInfo
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Shadows hides the inherited ID behind its own field, so code holding this object as a
    ''' ModelBase reaches the base member instead of _ID.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Shadows Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property
    Private _ID As Integer

    <Runtime.Serialization.DataMember()>
    Public Overridable Property VendorParentID As Integer
        Get
            Return _VendorParentID
        End Get
        Set(ByVal value As Integer)
            ' When the key changes and the attached parent has a different ID, the parent is
            ' dropped first. For example, a parent with ID 5 and a new key of 7 leaves
            ' VendorParent as Nothing and the key as 7, while a new key equal to the parent's ID
            ' keeps the parent.
            If Not Object.Equals(_VendorParentID, value) Then
                ' Fix up child when key is changed.
                If Me.VendorParent IsNot Nothing AndAlso Not Object.Equals(Me.VendorParent.ID, value) Then
                    Me.VendorParent = Nothing
                End If
                ' Update the foreign key.
                _VendorParentID = value
            End If
        End Set
    End Property
    Private _VendorParentID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property BankName() As String
        Get
            Return _BankName
        End Get
        Set(ByVal value As String)
            _BankName = value
        End Set
    End Property
    Private _BankName As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property BankRoutingNumber() As String
        Get
            Return _BankRoutingNumber
        End Get
        Set(ByVal value As String)
            _BankRoutingNumber = value
        End Set
    End Property
    Private _BankRoutingNumber As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property BankAccountNumber() As String
        Get
            Return _BankAccountNumber
        End Get
        Set(ByVal value As String)
            _BankAccountNumber = value
        End Set
    End Property
    Private _BankAccountNumber As String

#End Region

#Region "Navigation Properties"
    Public Overridable Property VendorParent() As VendorParent
        Get
            Return _VendorParent
        End Get
        Set(ByVal value As VendorParent)
            ' Compares by reference, so reassigning the same instance skips the work; assigning a
            ' parent leaves VendorParentID unchanged.
            If _VendorParent IsNot value Then
                Dim previousValue = _VendorParent
                _VendorParent = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _VendorParent As VendorParent

#Region "Association Fixup"

    Private Sub FixupVendor(ByVal previousValue As VendorParent)
    End Sub

#End Region
#End Region

#Region "CRUD Functions"

    Public Shared Function DeleteCorporateBankInfo(ByVal ID As Integer) As Boolean
        Return DataServicesFactory.GetVendorDataservice().DeleteCorporateBankInfo(ID)
    End Function

    Public Shared Function GetCorporateBankInfo(ByVal VendorParentID As Integer) As CorporateBankInfo
        Return DataServicesFactory.GetVendorDataservice().GetCorporateBankInfo(VendorParentID)
    End Function

    Public Function InsertOrUpdateCorporateBankInfo() As Integer
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateCorporateBankInfo(Me)
    End Function

#End Region

End Class
