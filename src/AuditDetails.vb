Imports System.Runtime.Serialization

<DataContract>
Public Class AuditDetails
    ''' <summary>
    ''' These are the backing fields for the properties below. DataContract serializes through the
    ''' DataMember properties, not these fields, so the property names define the contract.
    ''' </summary>
    Private m_CreatedDate As DateTime
    Private m_LastModifiedDate As DateTime
    Private m_CreatedByAppUserID As Integer
    Private m_LastModifiedByAppUserID As Integer
    Private m_CreatedByUser As String
    Private m_LastModifiedByUser As String

    ''' <summary>
    ''' DateTime is a value type, so an unset date reads as DateTime.MinValue rather than Nothing.
    ''' The setter stores the value as given, Kind included, with no conversion.
    ''' </summary>
    <DataMember()>
    Public Property CreatedDate As DateTime
        Get
            Return m_CreatedDate
        End Get
        Set(value As DateTime)
            m_CreatedDate = value
        End Set
    End Property

    <DataMember()>
    Public Property LastModifiedDate As DateTime
        Get
            Return m_LastModifiedDate
        End Get
        Set(value As DateTime)
            m_LastModifiedDate = value
        End Set
    End Property

    ''' <summary>
    ''' User IDs default to 0 when never set. Each ID and its matching user name string are stored
    ''' separately, and nothing here keeps them in agreement.
    ''' </summary>
    <DataMember()>
    Public Property CreatedByAppUserID As Integer
        Get
            Return m_CreatedByAppUserID
        End Get
        Set(value As Integer)
            m_CreatedByAppUserID = value
        End Set
    End Property

    <DataMember()>
    Public Property LastModifiedByAppUserID As Integer
        Get
            Return m_LastModifiedByAppUserID
        End Get
        Set(value As Integer)
            m_LastModifiedByAppUserID = value
        End Set
    End Property

    <DataMember()>
    Public Property CreatedByUser As String
        Get
            Return m_CreatedByUser
        End Get
        Set(value As String)
            m_CreatedByUser = value
        End Set
    End Property

    <DataMember()>
    Public Property LastModifiedByUser As String
        Get
            Return m_LastModifiedByUser
        End Get
        Set(value As String)
            m_LastModifiedByUser = value
        End Set
    End Property


End Class
