' Holds a proxy person's names, dates and comment thread link as a data contract. FullName formats
' the first, middle and last names through Individual.FormatName. CopyObject and CopyValuesTo copy
' one proxy's values, including the ID and audit fields, into another instance.
#Region "Using"

Imports System.Runtime.Serialization

#End Region

<DataContract()> _
Public Class Proxy
    Inherits ModelBase

#Region "Public Properties"

    <DataMember()> _
    Public Property FirstName() As String
        Get
            Return Me.m_FirstName
        End Get
        Set(ByVal value As String)
            Me.m_FirstName = value
        End Set
    End Property
    Private m_FirstName As String

    <DataMember()> _
    Public Property MiddleName() As String
        Get
            Return Me.m_MiddleName
        End Get
        Set(ByVal value As String)
            Me.m_MiddleName = value
        End Set
    End Property
    Private m_MiddleName As String

    <DataMember()> _
    Public Property LastName() As String
        Get
            Return Me.m_LastName
        End Get
        Set(ByVal value As String)
            Me.m_LastName = value
        End Set
    End Property
    Private m_LastName As String

    <DataMember()> _
    Public Property AliasName() As String
        Get
            Return Me.m_AliasName
        End Get
        Set(ByVal value As String)
            Me.m_AliasName = value
        End Set
    End Property
    Private m_AliasName As String

    <DataMember()> _
    Public Property MaidenName() As String
        Get
            Return Me.m_MaidenName
        End Get
        Set(ByVal value As String)
            Me.m_MaidenName = value
        End Set
    End Property
    Private m_MaidenName As String

    <DataMember()> _
    Public Property AssignedDate() As Date?
        Get
            Return Me.m_AssignedDate
        End Get
        Set(ByVal value As Date?)
            Me.m_AssignedDate = value
        End Set
    End Property
    Private m_AssignedDate As Date?

    <DataMember()> _
    Public Property DateOfBirth() As Date?
        Get
            Return Me.m_DateOfBirth
        End Get
        Set(ByVal value As Date?)
            Me.m_DateOfBirth = value
        End Set
    End Property
    Private m_DateOfBirth As Date?

    ''' <summary>
    ''' Nullable, so a proxy with no comment thread carries Nothing rather than 0.
    ''' </summary>
    <DataMember()> _
    Public Property CommentThreadID() As System.Nullable(Of Integer)
        Get
            Return Me.m_CommentThreadID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Me.m_CommentThreadID = value
        End Set
    End Property
    Private m_CommentThreadID As System.Nullable(Of Integer)

#End Region

#Region "Constructors"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The Date argument becomes a non-null AssignedDate, while the alias, maiden name, birth date
    ''' and comment thread stay unset.
    ''' </summary>
    Public Sub New(ByVal FirstName As String, ByVal MiddleName As String, ByVal LastName As String, ByVal assignedDate As Date)

        Me.FirstName = FirstName
        Me.MiddleName = MiddleName
        Me.LastName = LastName
        Me.AssignedDate = assignedDate

    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' AliasName and MaidenName take no part in the result.
    ''' </summary>
    Public Function FullName() As String

        Return Individual.FormatName(Me.FirstName, Me.MiddleName, Me.LastName)

    End Function
    ''' <summary>
    ''' ToObj is ByRef, so the caller's variable itself can change. A null source sets it to
    ''' Nothing, a null target is replaced by a new Proxy, and an existing target is filled in
    ''' place, so other references to it see the new values.
    ''' </summary>
    Public Shared Sub CopyObject(ByVal FromObj As Proxy, ByRef ToObj As Proxy)

        If Not FromObj Is Nothing Then
            If ToObj Is Nothing Then
                ToObj = New Proxy
            End If
            FromObj.CopyValuesTo(ToObj)
        Else
            ToObj = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Reads this proxy's backing fields directly and writes them through the target's properties,
    ''' copying the ID and audit fields too, so the target ends up representing the same record. The
    ''' target must not be Nothing, which CopyObject checks before calling.
    ''' </summary>
    Public Sub CopyValuesTo(ByVal TargetProxy As Proxy)
        With TargetProxy
            .ID = Me.ID
            .FirstName = Me.m_FirstName
            .MiddleName = Me.m_MiddleName
            .LastName = Me.m_LastName
            .AliasName = Me.m_AliasName
            .MaidenName = Me.m_MaidenName
            .AssignedDate = Me.m_AssignedDate
            .DateOfBirth = Me.m_DateOfBirth
            .CommentThreadID = Me.m_CommentThreadID
            .CreatedByAppUserID = Me.CreatedByAppUserID
            .CreatedByAppUser = Me.CreatedByAppUser
            .CreatedDate = Me.CreatedDate
            .LastModifiedByAppUserID = Me.LastModifiedByAppUserID
            .LastModifiedByAppUser = Me.LastModifiedByAppUser
            .LastModifiedDate = Me.LastModifiedDate
        End With
    End Sub
#End Region


End Class
