' Describes a clinic's staff role built on an AppRole, optionally numbered by SequenceNumber to
' tell several roles of the same kind apart. Setting AppRole keeps AppRoleID in step, and Name
' combines the role's name with the number. All fields except Name are serialized.
Imports System.Runtime.Serialization

<DataContract>
Public Class GenericStaffRole
    Inherits Model.ModelBase

#Region "Fields"

    Private m_AppRoleID As Integer
    Private m_SequenceNumber As Integer
    Private m_ClinicID As Integer
    Private m_IsActive As Boolean
    Private m_AppRole As AppRole

#End Region

#Region "Properties"

    <DataMember()>
    Public Property AppRoleID As Integer
        Get
            Return m_AppRoleID
        End Get
        Set(ByVal value As Integer)
            m_AppRoleID = value
        End Set
    End Property

    <DataMember()>
    Public Property SequenceNumber As Integer
        Get
            Return m_SequenceNumber
        End Get
        Set(ByVal value As Integer)
            m_SequenceNumber = value
        End Set
    End Property

    <DataMember()>
    Public Property ClinicID As Integer
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer)
            m_ClinicID = value
        End Set
    End Property

    <DataMember()>
    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As Boolean)
            m_IsActive = value
        End Set
    End Property

    <DataMember()>
    Public Property AppRole As AppRole
        Get
            Return m_AppRole
        End Get
        Set(value As AppRole)
            m_AppRole = value
            ' Assigning Nothing clears the object but keeps the previous AppRoleID.
            If value IsNot Nothing Then m_AppRoleID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Reads the AppRole object directly, so it requires AppRole to be set; AppRoleID alone is not
    ''' enough. Not a data member, so it is rebuilt after deserialization.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            ' For a role named "Clerk" with SequenceNumber 2 this gives "Clerk 2"; 0 or a negative
            ' number gives just "Clerk".
            If m_SequenceNumber > 0 Then
                Return m_AppRole.Name & " " & m_SequenceNumber
            Else
                Return m_AppRole.Name
            End If
        End Get
    End Property

#End Region

End Class
