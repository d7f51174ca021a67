''' <summary>
''' A clinic's checkout record. AppUser to AppUser2 are the users it is linked to; each setter
''' keeps the matching collection on AppUser (ClinicCheckouts to ClinicCheckouts2) in step.
''' </summary>
Public Class ClinicCheckout
    Inherits ModelBase

#Region "Navigation Properties"

    ''' <summary>
    ''' The three user setters follow one pattern. Assigning the same instance does nothing.
    ''' Otherwise the new user is stored before the fixup runs, since the fixup reads it back
    ''' through the property, and the fixup is given the old user to detach from.
    ''' </summary>
    Public Overridable Property AppUser() As AppUser
        Get
            Return _appUser
        End Get
        Set(ByVal value As AppUser)
            If Not ReferenceEquals(_appUser, value) Then
                Dim previousValue As AppUser = _appUser
                _appUser = value
                FixupAppUser(previousValue)
            End If
        End Set
    End Property
    Private _appUser As AppUser

    Public Overridable Property AppUser1() As AppUser
        Get
            Return _appUser1
        End Get
        Set(ByVal value As AppUser)
            If Not ReferenceEquals(_appUser1, value) Then
                Dim previousValue As AppUser = _appUser1
                _appUser1 = value
                FixupAppUser1(previousValue)
            End If
        End Set
    End Property
    Private _appUser1 As AppUser

    Public Overridable Property AppUser2() As AppUser
        Get
            Return _appUser2
        End Get
        Set(ByVal value As AppUser)
            If Not ReferenceEquals(_appUser2, value) Then
                Dim previousValue As AppUser = _appUser2
                _appUser2 = value
                FixupAppUser2(previousValue)
            End If
        End Set
    End Property
    Private _appUser2 As AppUser

    ''' <summary>
    ''' An auto-property with no fixup, so assigning a clinic updates no collection on the clinic
    ''' side.
    ''' </summary>
    Public Overridable Property Clinic() As Clinic

#End Region

#Region "Association Fixup"

    ''' <summary>
    ''' Removes this checkout from the old user's ClinicCheckouts and adds it to the new user's.
    ''' Each step is guarded by Contains, so a repeated call neither removes twice nor adds a
    ''' duplicate. When the new user is Nothing, only the removal happens.
    ''' </summary>
    Private Sub FixupAppUser(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicCheckouts.Contains(Me) Then
            previousValue.ClinicCheckouts.Remove(Me)
        End If

        If Me.AppUser IsNot Nothing AndAlso Not Me.AppUser.ClinicCheckouts.Contains(Me) Then
            Me.AppUser.ClinicCheckouts.Add(Me)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as FixupAppUser, against ClinicCheckouts1.
    ''' </summary>
    Private Sub FixupAppUser1(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicCheckouts1.Contains(Me) Then
            previousValue.ClinicCheckouts1.Remove(Me)
        End If

        If Me.AppUser1 IsNot Nothing AndAlso Not Me.AppUser1.ClinicCheckouts1.Contains(Me) Then
            Me.AppUser1.ClinicCheckouts1.Add(Me)
        End If
    End Sub

    Private Sub FixupAppUser2(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicCheckouts2.Contains(Me) Then
            previousValue.ClinicCheckouts2.Remove(Me)
        End If

        If Me.AppUser2 IsNot Nothing AndAlso Not Me.AppUser2.ClinicCheckouts2.Contains(Me) Then
            Me.AppUser2.ClinicCheckouts2.Add(Me)
        End If
    End Sub

#End Region

End Class
