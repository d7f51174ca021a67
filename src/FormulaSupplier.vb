' Holds a formula supplier record whose Address, Phone and Fax objects copy their IDs into the
' matching ID properties whenever they are assigned. Shared methods list, fetch and save suppliers
' through the vendor data service. CopyValuesFrom overwrites this instance field by field from
' another one.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Enums

Partial Public Class FormulaSupplier
    Inherits ModelBase

    <DataMember()> Public Property Name As String
    <DataMember()> Public Property MailingAddressID As Integer?
    <DataMember()> Public Property OfficePhoneID As Integer?
    <DataMember()> Public Property OfficeFaxNumberID As Integer?
    <DataMember()> Public Property OfficeEmailAddress As String
    <DataMember()> Public Property IsRebateSupplier As Boolean?
    <DataMember()> Public Property IsCAPWarehouse As Boolean?
    <DataMember()> Public Property IsActive As Boolean?

    ''' <summary>
    ''' Backing field for Address; CopyValuesFrom writes it directly, so the setter's ID sync does
    ''' not run on that path.
    ''' </summary>
    Private m_Address As Address
    <DataMember()> Public Property Address As Address
        Get
            Return m_Address
        End Get
        Set(value As Address)
            m_Address = value
            ' Nothing clears MailingAddressID; otherwise the Address's ID at the moment of
            ' assignment is copied, so an address saved later does not update this key. Setting
            ' MailingAddressID directly leaves m_Address untouched.
            If value Is Nothing Then
                MailingAddressID = Nothing
            Else
                MailingAddressID = m_Address.ID
            End If
        End Set
    End Property

    Private m_Phone As Phone
    <DataMember()> Public Property Phone As Phone
        Get
            Return m_Phone
        End Get
        Set(value As Phone)
            m_Phone = value
            If value Is Nothing Then
                OfficePhoneID = Nothing
            Else
                OfficePhoneID = m_Phone.ID
            End If
        End Set
    End Property

    Private m_Fax As Phone
    <DataMember()> Public Property Fax As Phone
        Get
            Return m_Fax
        End Get
        Set(value As Phone)
            m_Fax = value
            If value Is Nothing Then
                OfficeFaxNumberID = Nothing
            Else
                OfficeFaxNumberID = m_Fax.ID
            End If
        End Set
    End Property
    ''' <summary>
    ''' True only when an Address object is attached; a supplier holding just a MailingAddressID
    ''' reports False.
    ''' </summary>
    Public ReadOnly Property IsAddressRequired() As Boolean
        Get
            Return m_Address IsNot Nothing
        End Get
    End Property


    Public Shared Function GetAllFormulaSuppliers() As IList(Of FormulaSupplier)
        ' Sorting the Boolean descending puts True first, so the supplier named "Other Source"
        ' leads and the rest follow by name: Beta, Other Source, Alpha becomes Other Source,
        ' Alpha, Beta.
        Return DataServicesFactory.GetVendorDataservice().GetAllFormulaSuppliers.OrderByDescending(Function(x) x.Name = "Other Source").ThenBy(Function(x) x.Name).ToList
    End Function
    Public Shared Function GetAllRebateFormulaSuppliers() As IList(Of FormulaSupplier)
        Return DataServicesFactory.GetVendorDataservice().GetAllRebateFormulaSuppliers()
    End Function
    Public Shared Function InsertOrUpdateFormulaSupplier(_FormulaSupplier As FormulaSupplier) As FormulaSupplier
        Return DataServicesFactory.GetVendorDataservice() _
                                  .InsertOrUpdateFormulaSupplier(_FormulaSupplier)
    End Function

    Public Shared Function GetFormulaSupplierByID(FormulaSupplierID As Integer) As FormulaSupplier
        Return DataServicesFactory.GetVendorDataservice().GetFormulaSupplierByID(FormulaSupplierID)
    End Function

    Public Sub CopyValuesFrom(fs As FormulaSupplier)
        ' A Nothing source leaves this instance unchanged.
        If Not fs Is Nothing Then
            Me.ID = fs.ID
            Me.CreatedByAppUserID = fs.CreatedByAppUserID
            Me.CreatedByUser = fs.CreatedByUser
            Me.CreatedDate = fs.CreatedDate
            Me.LastModifiedByAppUserID = fs.LastModifiedByAppUserID
            Me.LastModifiedByUser = fs.LastModifiedByUser
            Me.LastModifiedDate = fs.LastModifiedDate
            Me.Name = fs.Name
            Me.MailingAddressID = fs.MailingAddressID
            Me.OfficePhoneID = fs.OfficePhoneID
            Me.OfficeFaxNumberID = fs.OfficeFaxNumberID
            Me.OfficeEmailAddress = fs.OfficeEmailAddress
            Me.IsRebateSupplier = fs.IsRebateSupplier
            Me.IsCAPWarehouse = fs.IsCAPWarehouse
            Me.IsActive = fs.IsActive

            ' Backing fields are set directly, so the ID values copied above stay as they are.
            ' Afterwards both instances share the same Address, Fax and Phone objects.
            Me.m_Address = fs.m_Address
            Me.m_Fax = fs.m_Fax
            Me.m_Phone = fs.m_Phone
        End If

    End Sub

End Class
