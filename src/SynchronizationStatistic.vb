''' <summary>
''' Per-table counters from synchronizing a checkout: total, applied, failed and pending changes,
''' plus inserts, updates and deletes. Every counter is nullable, so an uncounted figure stays
''' Nothing instead of 0. It shadows ModelBase's ID and audit properties, with nullable
''' last-modified fields here. It keeps a two-way link to a Checkout through that checkout's
''' SynchronizationStatistics collection. Assigning Checkout relinks the object and syncs
''' CheckOutID, and assigning a different CheckOutID drops a Checkout that no longer matches.
''' </summary>
Public Class SynchronizationStatistic
    Inherits ModelBase

#Region "Primitive Properties"

    ''' <summary>
    ''' Shadows ModelBase.ID, so a reference typed as ModelBase sees the base value instead; the
    ''' shadowed audit properties below work the same way.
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

    Public Overridable Property CheckOutID() As Integer
        Get
            Return _checkOutID
        End Get
        Set(ByVal value As Integer)
            ' An unchanged value returns at once, which stops the setter and FixupCheckout from
            ' calling each other again.
            If Not Object.Equals(_checkOutID, value) Then
                ' Example: with Checkout.ID 3, setting CheckOutID to 3 does nothing. Setting it to
                ' 4 sets Checkout to Nothing, which removes this statistic from checkout 3's
                ' collection, and then stores 4.
                If Me.Checkout IsNot Nothing AndAlso Not Object.Equals(Me.Checkout.ID, value) Then
                    Me.Checkout = Nothing
                End If
                _checkOutID = value
            End If
        End Set
    End Property
    Private _checkOutID As Integer

    Public Overridable Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property
    Private _TableName As String

    ''' <summary>
    ''' Nothing means not counted, and no code here checks that applied, failed and pending add up
    ''' to TotalChanges.
    ''' </summary>
    Public Overridable Property TotalChanges() As Nullable(Of Integer)
        Get
            Return _TotalChanges
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _TotalChanges = value
        End Set
    End Property
    Private _TotalChanges As Nullable(Of Integer)

    Public Overridable Property ChangesApplied() As Nullable(Of Integer)
        Get
            Return _ChangesApplied
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _ChangesApplied = value
        End Set
    End Property
    Private _ChangesApplied As Nullable(Of Integer)

    Public Overridable Property ChangesFailed() As Nullable(Of Integer)
        Get
            Return _ChangesFailed
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _ChangesFailed = value
        End Set
    End Property
    Private _ChangesFailed As Nullable(Of Integer)

    Public Overridable Property ChangesPending() As Nullable(Of Integer)
        Get
            Return _ChangesPending
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _ChangesPending = value
        End Set
    End Property
    Private _ChangesPending As Nullable(Of Integer)

    Public Overridable Property Deletes() As Nullable(Of Integer)
        Get
            Return _Deletes
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _Deletes = value
        End Set
    End Property
    Private _Deletes As Nullable(Of Integer)

    Public Overridable Property Inserts() As Nullable(Of Integer)
        Get
            Return _Inserts
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _Inserts = value
        End Set
    End Property
    Private _Inserts As Nullable(Of Integer)

    Public Overridable Property Updates() As Nullable(Of Integer)
        Get
            Return _Updates
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _Updates = value
        End Set
    End Property
    Private _Updates As Nullable(Of Integer)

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

    ''' <summary>
    ''' Nullable here, unlike CreatedDate, so a statistic that was never modified can leave both
    ''' last-modified fields as Nothing.
    ''' </summary>
    Public Overridable Shadows Property LastModifiedDate() As Nullable(Of Date)
        Get
            Return _LastModifiedDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            _LastModifiedDate = value
        End Set
    End Property
    Private _LastModifiedDate As Nullable(Of Date)

    Public Overridable Shadows Property LastModifiedByAppUserID() As Nullable(Of Integer)
        Get
            Return _LastModifiedByAppUserID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _LastModifiedByAppUserID = value
        End Set
    End Property
    Private _LastModifiedByAppUserID As Nullable(Of Integer)

#End Region

#Region "Navigation Properties"

    Public Overridable Property Checkout() As Checkout
        Get
            Return _checkout
        End Get
        Set(ByVal value As Checkout)
            ' Reassigning the same instance is skipped by reference, so the fixup runs only on a
            ' real change of checkout.
            If Not ReferenceEquals(_checkout, value) Then
                Dim previousValue As Checkout = _checkout
                ' The new value must be stored first, because FixupCheckout reads Me.Checkout as
                ' the target and previousValue as the checkout to unlink from.
                _checkout = value
                FixupCheckout(previousValue)
            End If
        End Set
    End Property
    Private _checkout As Checkout

#End Region

#Region "Association Fixup"

    Private Sub FixupCheckout(previousValue As Checkout)
        ' Removes this statistic from the old checkout only if it is listed there, so an old
        ' checkout that never held it is left as is.
        If previousValue IsNot Nothing AndAlso previousValue.SynchronizationStatistics.Contains(Me) Then
            previousValue.SynchronizationStatistics.Remove(Me)
        End If

        ' A Nothing checkout skips linking, and CheckOutID keeps whatever key it already had.
        If Me.Checkout IsNot Nothing Then
            If Not Me.Checkout.SynchronizationStatistics.Contains(Me) Then
                Me.Checkout.SynchronizationStatistics.Add(Me)
            End If
            ' Syncs the key to the new checkout. Because Checkout.ID then equals the value, the
            ' CheckOutID setter keeps the link instead of clearing it.
            If Not Object.Equals(CheckOutID, Me.Checkout.ID) Then
                CheckOutID = Me.Checkout.ID
            End If
        End If
    End Sub

#End Region

End Class
