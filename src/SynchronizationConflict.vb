''' <summary>
''' Records one column-level conflict found while synchronizing a checkout: table, column and row
''' key, server and client values, whether the server value won, and the conflict type on each side.
''' It replaces ModelBase's ID and audit properties with its own Overridable versions. It also keeps
''' a two-way link with a Checkout. Assigning Checkout moves this object between the checkouts'
''' SynchronizationConflicts collections and syncs CheckoutID. Assigning a different CheckoutID
''' drops a Checkout that no longer matches.
''' </summary>
Public Class SynchronizationConflict
    Inherits ModelBase

#Region "Primitive Properties"

    ''' <summary>
    ''' Shadows rather than overrides ModelBase.ID, so code holding this object typed as ModelBase
    ''' reads the base ID and not this one. The shadowed audit properties below behave the same way.
    ''' </summary>
    Public Overridable Shadows Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property
    Private _ID As Integer

    Public Overridable Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property
    Private _TableName As String

    Public Overridable Property ColumnName() As String
        Get
            Return _ColumnName
        End Get
        Set(ByVal value As String)
            _ColumnName = value
        End Set
    End Property
    Private _ColumnName As String

    ''' <summary>
    ''' The row key is kept as text, as are the server and client values below, so callers convert
    ''' them as needed.
    ''' </summary>
    Public Overridable Property TableID() As String
        Get
            Return _TableID
        End Get
        Set(ByVal value As String)
            _TableID = value
        End Set
    End Property
    Private _TableID As String

    Public Overridable Property ServerValue() As String
        Get
            Return _ServerValue
        End Get
        Set(ByVal value As String)
            _ServerValue = value
        End Set
    End Property
    Private _ServerValue As String

    Public Overridable Property Clientvalue() As String
        Get
            Return _Clientvalue
        End Get
        Set(ByVal value As String)
            _Clientvalue = value
        End Set
    End Property
    Private _Clientvalue As String

    Public Overridable Property UsedServerValue() As Boolean
        Get
            Return _UsedServerValue
        End Get
        Set(ByVal value As Boolean)
            _UsedServerValue = value
        End Set
    End Property
    Private _UsedServerValue As Boolean

    Public Overridable Property CheckoutID() As Integer
        Get
            Return _checkoutID
        End Get
        Set(ByVal value As Integer)
            ' Does nothing when the value is unchanged, which also ends the exchange when
            ' FixupCheckout assigns an ID that already matches.
            If Not Object.Equals(_checkoutID, value) Then
                ' Clearing a mismatched Checkout runs FixupCheckout, which removes this conflict
                ' from that checkout's collection. For example, with Checkout.ID 5, setting
                ' CheckoutID to 7 makes Checkout Nothing and then stores 7.
                If Me.Checkout IsNot Nothing AndAlso Not Object.Equals(Me.Checkout.ID, value) Then
                    Me.Checkout = Nothing
                End If
                _checkoutID = value
            End If
        End Set
    End Property
    Private _checkoutID As Integer

    Public Overridable Shadows Property CreatedDate() As Date
        Get
            Return _CreatedDate
        End Get
        Set(ByVal value As Date)
            _CreatedDate = value
        End Set
    End Property
    Private _CreatedDate As Date

    Public Overridable Shadows Property CreatedByAppUserID() As Integer
        Get
            Return _CreatedByAppUserID
        End Get
        Set(ByVal value As Integer)
            _CreatedByAppUserID = value
        End Set
    End Property
    Private _CreatedByAppUserID As Integer

    Public Overridable Shadows Property LastModifiedDate() As Date
        Get
            Return _LastModifiedDate
        End Get
        Set(ByVal value As Date)
            _LastModifiedDate = value
        End Set
    End Property
    Private _LastModifiedDate As Date

    Public Overridable Shadows Property LastModifiedByAppUserID() As Integer
        Get
            Return _LastModifiedByAppUserID
        End Get
        Set(ByVal value As Integer)
            _LastModifiedByAppUserID = value
        End Set
    End Property
    Private _LastModifiedByAppUserID As Integer

    Public Overridable Property ServerConflictType() As String
        Get
            Return _ServerConflictType
        End Get
        Set(ByVal value As String)
            _ServerConflictType = value
        End Set
    End Property
    Private _ServerConflictType As String

    Public Overridable Property ClientConflictType() As String
        Get
            Return _ClientConflictType
        End Get
        Set(ByVal value As String)
            _ClientConflictType = value
        End Set
    End Property
    Private _ClientConflictType As String

#End Region

#Region "Navigation Properties"

    Public Overridable Property Checkout() As Checkout
        Get
            Return _checkout
        End Get
        Set(ByVal value As Checkout)
            ' The ReferenceEquals guard makes assigning the same Checkout instance again a no-op,
            ' so no fixup or collection change happens.
            If Not ReferenceEquals(_checkout, value) Then
                Dim previousValue As Checkout = _checkout
                ' The field is set before the fixup runs because FixupCheckout reads Me.Checkout
                ' as the new value and uses previousValue only to unlink the old one.
                _checkout = value
                FixupCheckout(previousValue)
            End If
        End Set
    End Property
    Private _checkout As Checkout

#End Region

#Region "Association Fixup"

    Private Sub FixupCheckout(previousValue As Checkout)
        ' The Contains checks keep a conflict from being removed from, or added to, a collection
        ' twice when the link is reassigned.
        If previousValue IsNot Nothing AndAlso previousValue.SynchronizationConflicts.Contains(Me) Then
            previousValue.SynchronizationConflicts.Remove(Me)
        End If

        If Me.Checkout IsNot Nothing Then
            If Not Me.Checkout.SynchronizationConflicts.Contains(Me) Then
                Me.Checkout.SynchronizationConflicts.Add(Me)
            End If
            ' Copies the new checkout's key into CheckoutID. The CheckoutID setter then sees a
            ' matching Checkout.ID and keeps the link. Setting Checkout to Nothing leaves
            ' CheckoutID at its old value.
            If Not Object.Equals(CheckoutID, Me.Checkout.ID) Then
                CheckoutID = Me.Checkout.ID
            End If
        End If
    End Sub

#End Region

End Class
