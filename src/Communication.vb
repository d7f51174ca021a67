''' <summary>
''' Holds a communication record with nullable foreign-key IDs and matching navigation objects for
''' its vendor, user, family and template, and keeps both sides in step. Setting a navigation object
''' moves this record from the old parent's Communications collection to the new one and copies the
''' new parent's ID. Setting an ID to a different value detaches a loaded object whose ID no longer
''' matches. The _settingFK flag ties the two paths together, so that each can call the other
''' without undoing the other's work.
''' </summary>
Public Class Communication
  Inherits ModelBase

  ''' <summary>
  ''' Is True only while an ID setter runs. The fixup methods check it so that detaching an object
  ''' from inside an ID setter does not also reset that ID to Nothing, since the setter stores its
  ''' own value right after.
  ''' </summary>
  Private _settingFK As Boolean = False

  Private _VendorID As Nullable(Of Integer)
  Private _AppUserID As Nullable(Of Integer)
  Private _FamilyID As Nullable(Of Integer)
  Private _TemplateID As Nullable(Of Integer)

  Private _Vendor As Vendor
  Private _AppUser As AppUser
  Private _Family As Family
  Private _CommunicationTemplate As VendorCommunicationTemplate

#Region "Primitive Properties"
  Public Overridable Property [Date] As DateTime

  Public Overridable Property VendorID As Nullable(Of Integer)
    Get
      Return _VendorID
    End Get
    Set(value As Nullable(Of Integer))
      Try
        _settingFK = True
        ' Assigning an equal ID does nothing. Object.Equals compares the boxed values, so two
        ' Nothing values count as equal. Example: Vendor.ID is 3 and the new value is 5, so the
        ' Vendor is set to Nothing (removing this record from its collection) and then 5 is
        ' stored.
        If Not Object.Equals(_VendorID, value) Then
          If Me.Vendor IsNot Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
            Me.Vendor = Nothing
          End If
          _VendorID = value
        End If
      Finally
        _settingFK = False
      End Try
    End Set
  End Property

  Public Overridable Property AppUserID As Nullable(Of Integer)
    Get
      Return _AppUserID
    End Get
    Set(value As Nullable(Of Integer))
      Try
        _settingFK = True
        ' Same rule as VendorID, applied to the user ID and the AppUser object.
        If Not Object.Equals(_AppUserID, value) Then
          If Me.AppUser IsNot Nothing AndAlso Not Object.Equals(Me.AppUser.ID, value) Then
            Me.AppUser = Nothing
          End If
          _AppUserID = value
        End If
      Finally
        _settingFK = False
      End Try
    End Set
  End Property

  Public Overridable Property FamilyID As Nullable(Of Integer)
    Get
      Return _FamilyID
    End Get
    Set(value As Nullable(Of Integer))
      Try
        _settingFK = True
        ' Same rule as VendorID, applied to the family ID and the Family object.
        If Not Object.Equals(_FamilyID, value) Then
          If Me.Family IsNot Nothing AndAlso Not Object.Equals(Me.Family.ID, value) Then
            Me.Family = Nothing
          End If
          _FamilyID = value
        End If
      Finally
        _settingFK = False
      End Try
    End Set
  End Property

  Public Overridable Property TemplateID As Nullable(Of Integer)
    Get
      Return _TemplateID
    End Get
    Set(value As Nullable(Of Integer))
      Try
        _settingFK = True
        ' Same rule as VendorID, applied to the template ID and the VendorCommunicationTemplate
        ' object.
        If Not Object.Equals(_TemplateID, value) Then
          If Me.VendorCommunicationTemplate IsNot Nothing AndAlso Not Object.Equals(Me.VendorCommunicationTemplate.ID, value) Then
            Me.VendorCommunicationTemplate = Nothing
          End If
          _TemplateID = value
        End If
      Finally
        _settingFK = False
      End Try
    End Set
  End Property

  Public Overridable Property Subject As String
  Public Overridable Property Payload As String
  Public Overridable Property DeliveryType As String
  Public Overridable Property DeliveryTypeID As Nullable(Of Integer)
  Public Overridable Property ArchiveFileName As String

#End Region

#Region "Navigation Properties"
  Public Overridable Property Vendor As Vendor
    Get
      Return _Vendor
    End Get
    Set(value As Vendor)
      ' Compares by reference, so assigning the same object again skips the fixup and leaves the
      ' collections alone.
      If _Vendor IsNot value Then
        Dim previousValue As Vendor = _Vendor
        _Vendor = value
        FixupVendor(previousValue)
      End If
    End Set
  End Property

  Public Overridable Property AppUser As AppUser
    Get
      Return _AppUser
    End Get
    Set(value As AppUser)
      If _AppUser IsNot value Then
        Dim previousValue As AppUser = _AppUser
        _AppUser = value
        FixupAppUser(previousValue)
      End If
    End Set
  End Property

  Public Overridable Property Family As Family
    Get
      Return _Family
    End Get
    Set(value As Family)
      If _Family IsNot value Then
        Dim previousValue As Family = _Family
        _Family = value
        FixupFamily(previousValue)
      End If
    End Set
  End Property

  Public Overridable Property VendorCommunicationTemplate As VendorCommunicationTemplate
    Get
      Return _CommunicationTemplate
    End Get
    Set(value As VendorCommunicationTemplate)
      If _CommunicationTemplate IsNot value Then
        Dim previousValue As VendorCommunicationTemplate = _CommunicationTemplate
        _CommunicationTemplate = value
        FixupCommunicationTemplate(previousValue)
      End If
    End Set
  End Property

#End Region

#Region "Association Fixup"
  ''' <summary>
  ''' The Contains checks keep this record from being added twice or removed when absent. Example:
  ''' VendorID is 3 and a vendor with ID 7 is assigned. The record is added to that vendor's
  ''' collection, then the VendorID setter sees the vendor already matches 7, keeps it and stores 7.
  ''' </summary>
  Private Sub FixupVendor(previousValue As Vendor)
    If previousValue IsNot Nothing AndAlso previousValue.Communications.Contains(Me) Then
      previousValue.Communications.Remove(Me)
    End If

    If Me.Vendor IsNot Nothing Then
      If Not Me.Vendor.Communications.Contains(Me) Then
        Me.Vendor.Communications.Add(Me)
      End If
      If Not Object.Equals(VendorID, Me.Vendor.ID) Then
        VendorID = New Nullable(Of Integer)(Me.Vendor.ID)
      End If
    ElseIf Not _settingFK Then
      VendorID = Nothing
    End If
  End Sub

  Private Sub FixupAppUser(previousValue As AppUser)
    If previousValue IsNot Nothing AndAlso previousValue.Communications.Contains(Me) Then
      previousValue.Communications.Remove(Me)
    End If

    If Me.AppUser IsNot Nothing Then
      If Not Me.AppUser.Communications.Contains(Me) Then
        Me.AppUser.Communications.Add(Me)
      End If
      If Not Object.Equals(AppUserID, Me.AppUser.ID) Then
        AppUserID = New Nullable(Of Integer)(Me.AppUser.ID)
      End If
    ElseIf Not _settingFK Then
      AppUserID = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Follows the same steps as FixupVendor, for the family side.
  ''' </summary>
  Private Sub FixupFamily(previousValue As Family)
    If previousValue IsNot Nothing AndAlso previousValue.Communications.Contains(Me) Then
      previousValue.Communications.Remove(Me)
    End If

    If Me.Family IsNot Nothing Then
      If Not Me.Family.Communications.Contains(Me) Then
        Me.Family.Communications.Add(Me)
      End If
      If Not Object.Equals(FamilyID, Me.Family.ID) Then
        FamilyID = New Nullable(Of Integer)(Me.Family.ID)
      End If
    ElseIf Not _settingFK Then
      FamilyID = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Follows the same steps as FixupVendor, with TemplateID as the key.
  ''' </summary>
  Private Sub FixupCommunicationTemplate(previousValue As VendorCommunicationTemplate)
    If previousValue IsNot Nothing AndAlso previousValue.Communications.Contains(Me) Then
      previousValue.Communications.Remove(Me)
    End If

    If Me.VendorCommunicationTemplate IsNot Nothing Then
      If Not Me.VendorCommunicationTemplate.Communications.Contains(Me) Then
        Me.VendorCommunicationTemplate.Communications.Add(Me)
      End If
      If Not Object.Equals(TemplateID, Me.VendorCommunicationTemplate.ID) Then
        TemplateID = New Nullable(Of Integer)(Me.VendorCommunicationTemplate.ID)
      End If
    ElseIf Not _settingFK Then
      TemplateID = Nothing
    End If
  End Sub

#End Region

End Class
