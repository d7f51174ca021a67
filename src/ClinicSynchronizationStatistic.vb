''' <summary>
''' Synchronization statistics of a clinic. AppUser to AppUser3 are the users it is linked to; each
''' setter keeps the matching collection on AppUser (ClinicSynchronizationStatistics to
''' ClinicSynchronizationStatistics3) in step.
''' </summary>
Public Class ClinicSynchronizationStatistic
    Inherits ModelBase

#Region "Navigation Properties"

    ''' <summary>
    ''' Each of the four user setters ignores reassignment of the current instance, so assigning the
    ''' same user again causes no collection changes. Otherwise it stores the new user before
    ''' calling its fixup with the old one, because the fixup reads the new user through the
    ''' property. For example, moving a statistic from user A to user B takes it out of
    ''' A.ClinicSynchronizationStatistics and puts it into B's. Assigning Nothing only takes it out
    ''' of A's.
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

    Public Overridable Property AppUser3() As AppUser
        Get
            Return _appUser3
        End Get
        Set(ByVal value As AppUser)
            If Not ReferenceEquals(_appUser3, value) Then
                Dim previousValue As AppUser = _appUser3
                _appUser3 = value
                FixupAppUser3(previousValue)
            End If
        End Set
    End Property
    Private _appUser3 As AppUser

#End Region

#Region "Association Fixup"

    ''' <summary>
    ''' Both steps check Contains first. The removal is skipped when the old user no longer holds
    ''' this statistic, and the add never puts a duplicate in the new user's collection.
    ''' </summary>
    Private Sub FixupAppUser(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicSynchronizationStatistics.Contains(Me) Then
            previousValue.ClinicSynchronizationStatistics.Remove(Me)
        End If

        If Me.AppUser IsNot Nothing AndAlso Not Me.AppUser.ClinicSynchronizationStatistics.Contains(Me) Then
            Me.AppUser.ClinicSynchronizationStatistics.Add(Me)
        End If
    End Sub

    ''' <summary>
    ''' AppUser1 to AppUser3 pair with the collections of the same suffix. A statistic linked to one
    ''' user through two slots sits in two of that user's collections.
    ''' </summary>
    Private Sub FixupAppUser1(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicSynchronizationStatistics1.Contains(Me) Then
            previousValue.ClinicSynchronizationStatistics1.Remove(Me)
        End If

        If Me.AppUser1 IsNot Nothing AndAlso Not Me.AppUser1.ClinicSynchronizationStatistics1.Contains(Me) Then
            Me.AppUser1.ClinicSynchronizationStatistics1.Add(Me)
        End If
    End Sub

    Private Sub FixupAppUser2(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicSynchronizationStatistics2.Contains(Me) Then
            previousValue.ClinicSynchronizationStatistics2.Remove(Me)
        End If

        If Me.AppUser2 IsNot Nothing AndAlso Not Me.AppUser2.ClinicSynchronizationStatistics2.Contains(Me) Then
            Me.AppUser2.ClinicSynchronizationStatistics2.Add(Me)
        End If
    End Sub

    ''' <summary>
    ''' Detaching from AppUser3 touches only ClinicSynchronizationStatistics3, leaving the statistic
    ''' in any other collection of the same user.
    ''' </summary>
    Private Sub FixupAppUser3(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.ClinicSynchronizationStatistics3.Contains(Me) Then
            previousValue.ClinicSynchronizationStatistics3.Remove(Me)
        End If

        If Me.AppUser3 IsNot Nothing AndAlso Not Me.AppUser3.ClinicSynchronizationStatistics3.Contains(Me) Then
            Me.AppUser3.ClinicSynchronizationStatistics3.Add(Me)
        End If
    End Sub

#End Region

End Class
