Imports System.Collections.Specialized

''' <summary>
''' A clinic's data checked out for offline use, with the per-table statistics and conflicts of
''' its synchronization. AppUser to AppUser3 are the users it is linked to; each setter keeps the
''' matching collection on AppUser (Checkouts to Checkouts3) in step, as the collections there keep
''' these references.
''' </summary>
Public Class Checkout
    Inherits ModelBase

#Region "Navigation Properties"

    ''' <summary>
    ''' Each of the four user references works the same way. Assigning the instance already held
    ''' does nothing. Otherwise the setter stores the new user first and then calls its fixup with
    ''' the old one, because the fixup reads the new user back through the property. Moving a
    ''' checkout from user A to user B removes it from A.Checkouts and adds it to B.Checkouts.
    ''' Assigning Nothing only removes it from A's collection.
    ''' </summary>
    Public Overridable Property AppUser() As AppUser
        Get
            Return _appUser
        End Get
        Set(ByVal value As AppUser)
            ' The reference check also means that if the fixup's add leads to this same user being
            ' assigned again, the setter sees an equal value and returns without a second fixup.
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

    ''' <summary>
    ''' The getter never returns Nothing. On first read it creates a FixupCollection and subscribes
    ''' FixupSynchronizationConflicts, so each conflict added through it has its Checkout set to
    ''' this checkout.
    ''' </summary>
    Public Overridable Property SynchronizationConflicts() As ICollection(Of SynchronizationConflict)
        Get
            If _synchronizationConflicts Is Nothing Then
                Dim newCollection = New FixupCollection(Of SynchronizationConflict)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupSynchronizationConflicts
                _synchronizationConflicts = newCollection
            End If
            Return _synchronizationConflicts
        End Get
        Set(value As ICollection(Of SynchronizationConflict))
            ' Replacing the collection moves the handler. It is removed from the old collection
            ' and added to the new one, but only when each is a FixupCollection. A plain
            ' collection such as a List gets no handler, so later adds to it link nothing.
            ' Conflicts already in the new collection are not linked either, and those in the old
            ' one keep pointing here. Assigning Nothing makes the next read create a fresh empty
            ' collection.
            If Not ReferenceEquals(_synchronizationConflicts, value) Then
                Dim previousValue = TryCast(_synchronizationConflicts, FixupCollection(Of SynchronizationConflict))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupSynchronizationConflicts
                End If

                _synchronizationConflicts = value
                Dim newValue = TryCast(value, FixupCollection(Of SynchronizationConflict))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupSynchronizationConflicts
                End If
            End If
        End Set
    End Property
    Private _synchronizationConflicts As ICollection(Of SynchronizationConflict)

    ''' <summary>
    ''' Same pattern as SynchronizationConflicts, with FixupSynchronizationStatistics as the
    ''' handler.
    ''' </summary>
    Public Overridable Property SynchronizationStatistics() As ICollection(Of SynchronizationStatistic)
        Get
            If _synchronizationStatistics Is Nothing Then
                Dim newCollection = New FixupCollection(Of SynchronizationStatistic)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupSynchronizationStatistics
                _synchronizationStatistics = newCollection
            End If
            Return _synchronizationStatistics
        End Get
        Set(value As ICollection(Of SynchronizationStatistic))
            If Not ReferenceEquals(_synchronizationStatistics, value) Then
                Dim previousValue = TryCast(_synchronizationStatistics, FixupCollection(Of SynchronizationStatistic))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupSynchronizationStatistics
                End If

                _synchronizationStatistics = value
                Dim newValue = TryCast(value, FixupCollection(Of SynchronizationStatistic))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupSynchronizationStatistics
                End If
            End If
        End Set
    End Property
    Private _synchronizationStatistics As ICollection(Of SynchronizationStatistic)

#End Region

#Region "Association Fixup"

    Private Sub FixupAppUser(previousValue As AppUser)
        ' The Contains checks make a repeated call harmless: nothing is removed twice, and the
        ' checkout is never added to the same user's collection twice.
        If previousValue IsNot Nothing AndAlso previousValue.Checkouts.Contains(Me) Then
            previousValue.Checkouts.Remove(Me)
        End If

        If Me.AppUser IsNot Nothing AndAlso Not Me.AppUser.Checkouts.Contains(Me) Then
            Me.AppUser.Checkouts.Add(Me)
        End If
    End Sub

    Private Sub FixupAppUser1(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.Checkouts1.Contains(Me) Then
            previousValue.Checkouts1.Remove(Me)
        End If

        If Me.AppUser1 IsNot Nothing AndAlso Not Me.AppUser1.Checkouts1.Contains(Me) Then
            Me.AppUser1.Checkouts1.Add(Me)
        End If
    End Sub

    Private Sub FixupAppUser2(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.Checkouts2.Contains(Me) Then
            previousValue.Checkouts2.Remove(Me)
        End If

        If Me.AppUser2 IsNot Nothing AndAlso Not Me.AppUser2.Checkouts2.Contains(Me) Then
            Me.AppUser2.Checkouts2.Add(Me)
        End If
    End Sub

    Private Sub FixupAppUser3(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.Checkouts3.Contains(Me) Then
            previousValue.Checkouts3.Remove(Me)
        End If

        If Me.AppUser3 IsNot Nothing AndAlso Not Me.AppUser3.Checkouts3.Contains(Me) Then
            Me.AppUser3.Checkouts3.Add(Me)
        End If
    End Sub

    Private Sub FixupSynchronizationConflicts(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        ' Runs on each CollectionChanged of the conflicts collection. Added conflicts are always
        ' pointed at this checkout, replacing any other checkout they referred to.
        If e.NewItems IsNot Nothing Then
            For Each item As SynchronizationConflict In e.NewItems
                item.Checkout = Me
            Next
        End If

        ' A removed conflict is unlinked only if it still points here, so one that was already
        ' added to another checkout keeps that link.
        If e.OldItems IsNot Nothing Then
            For Each item As SynchronizationConflict In e.OldItems
                If ReferenceEquals(item.Checkout, Me) Then
                    item.Checkout = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupSynchronizationConflicts for statistics. Additions link to this checkout, and
    ''' removals clear the link only when it still refers here.
    ''' </summary>
    Private Sub FixupSynchronizationStatistics(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As SynchronizationStatistic In e.NewItems
                item.Checkout = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As SynchronizationStatistic In e.OldItems
                If ReferenceEquals(item.Checkout, Me) Then
                    item.Checkout = Nothing
                End If
            Next
        End If
    End Sub

#End Region

End Class
