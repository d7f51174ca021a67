Imports Tormevo.Framework.Extensions

''' <summary>
''' This class is not marked DataContract, unlike CustomerServiceIssue. The vendor link is kept
''' in both directions by FixupVendor.
''' </summary>
Public Class CustomerServiceIssueParty
    Inherits ModelBase

    ''' <summary>
    ''' This flag is True only while the VendorID setter runs, so dropping a mismatched Vendor
    ''' there does not make FixupVendor clear VendorID.
    ''' </summary>
    Private _settingFK As Boolean

    Public Sub New()
        _settingFK = False
    End Sub

    ''' <summary> Gets or sets a value indicating whether the party is complaintee.</summary>
    Public Overridable Property IsComplaintee As Boolean
        Get
            Return Me._IsComplaintee
        End Get
        Set(value As Boolean)
            Me._IsComplaintee = value
        End Set
    End Property
    Private _IsComplaintee As Boolean


    ''' <summary> Gets or sets Other.</summary>
    Public Overridable Property Other As String
        Get
            Return Me._Other
        End Get
        Set(value As String)
            Me._Other = value
        End Set
    End Property
    Private _Other As String


    ''' <summary> Gets or sets PolicyAndProcedure.</summary>
    Public Overridable Property PolicyAndProcedure As String
        Get
            Return Me._PolicyAndProcedure
        End Get
        Set(value As String)
            Me._PolicyAndProcedure = value
        End Set
    End Property
    Private _PolicyAndProcedure As String

    ' Create a property for the "foreign key" on the child side
    ''' <summary> Gets or sets FK to the Vendor.ID identifying when the Party Is Vendor </summary>
    Public Overridable Property VendorID As Nullable(Of Integer)
        Get
            Return _VendorID
        End Get
        Set(value As Nullable(Of Integer))
            Try
                ' Without the flag, Vendor = Nothing would run FixupVendor, which would set
                ' VendorID to Nothing before the new value is stored. Finally resets the flag
                ' even if the Vendor setter throws.
                _settingFK = True
                ' An unchanged value is a no-op. A loaded Vendor is kept only if its ID
                ' matches the new value.
                If Not Object.Equals(_VendorID, value) Then
                    If Vendor IsNot Nothing AndAlso Not Object.Equals(Vendor.ID, value) Then
                        Vendor = Nothing
                    End If
                    _VendorID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    Private _VendorID As Nullable(Of Integer)


    ''' <summary> Gets or sets Individual Identifier </summary>
    Public Overridable Property IndividualID As Nullable(Of Integer)
        Get
            Return Me._IndividualID
        End Get
        Set(value As Nullable(Of Integer))
            Me._IndividualID = value
        End Set
    End Property
    Private _IndividualID As Nullable(Of Integer)

    ''' <summary> Gets or sets AppUser Identifier </summary>
    Public Overridable Property AppUserID As Nullable(Of Integer)
        Get
            Return Me._AppUserID
        End Get
        Set(value As Nullable(Of Integer))
            Me._AppUserID = value
        End Set
    End Property
    Private _AppUserID As Nullable(Of Integer)

    ''' <summary> Gets or sets Family Identifier </summary>
    Public Overridable Property FamilyID As Nullable(Of Integer)
        Get
            Return Me._FamilyID
        End Get
        Set(value As Nullable(Of Integer))
            Me._FamilyID = value
        End Set
    End Property
    Private _FamilyID As Nullable(Of Integer)

    ''' <summary> Gets or sets State Identifier </summary>
    Public Overridable Property StateID As Nullable(Of Integer)
        Get
            Return Me._StateID
        End Get
        Set(value As Nullable(Of Integer))
            Me._StateID = value
        End Set
    End Property
    Private _StateID As Nullable(Of Integer)


    ''' <summary> Gets or sets LocalAgemcy Identifier </summary>
    Public Overridable Property LocalAgemcyID As Nullable(Of Integer)
        Get
            Return Me._LocalAgemcyID
        End Get
        Set(value As Nullable(Of Integer))
            Me._LocalAgemcyID = value
        End Set
    End Property
    Private _LocalAgemcyID As Nullable(Of Integer)

    ''' <summary> Gets or sets Clinic Identifier </summary>
    Public Overridable Property ClinicID As Nullable(Of Integer)
        Get
            Return Me._ClinicID
        End Get
        Set(value As Nullable(Of Integer))
            Me._ClinicID = value
        End Set
    End Property
    Private _ClinicID As Nullable(Of Integer)

    ' Create a property for the "parent" object, in this case the vendor object
    ''' <summary> Gets or sets Vendor </summary>
    Public Overridable Property Vendor As Vendor
        Get
            Return _Vendor
        End Get
        Set(value As Vendor)
            ' References are compared, so assigning the same instance again does nothing and
            ' FixupVendor runs only on a real change.
            If Not Object.ReferenceEquals(_Vendor, value) Then
                Dim previousValue = _Vendor
                _Vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _Vendor As Vendor

    Private Sub FixupVendor(previousValue As Vendor)
        ' The party is removed from the old vendor before it is added to the new one, so a
        ' party moved between vendors sits in one list only. The Contains check keeps the new
        ' vendor's list free of duplicates.
        If previousValue IsNot Nothing AndAlso previousValue.CustomerServiceIssueParties.Contains(Me) Then
            previousValue.CustomerServiceIssueParties.Remove(Me)
        End If
        If Me.Vendor IsNot Nothing Then
            If Not Me.Vendor.CustomerServiceIssueParties.Contains(Me) Then
                Me.Vendor.CustomerServiceIssueParties.Add(Me)
            End If

            If Not Object.Equals(VendorID, Me.Vendor.ID) Then
                ' This goes through the VendorID setter. Since the IDs now match, the Vendor
                ' just assigned is kept.
                VendorID = Me.Vendor.ID
            End If
        ElseIf Not _settingFK Then
            VendorID = Nothing
        End If
    End Sub

#Region "Saving and fetching "

    ''' <summary> Save the customer service issue party object.</summary>
    Public Function Save() As CustomerServiceIssueParty
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice
        Return vendordataservice.InsertOrUpdateCustomerServiceIssueParty(Me)
    End Function

    ''' <summary> Fetch the customer service issue instance based on the provided customer service issue ID.</summary>
    Public Function GetCustomerServiceIssueByID(IssueID As Integer) As CustomerServiceIssue
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetCustomerServiceIssue(IssueID)
    End Function

#End Region

End Class
