' Holds one individual's name, email, birth date and organizational fields as a serializable data
' contract, and hands persistence off to the security data service. Each stored field is a plain
' backing variable exposed through a property marked as a data member, so it travels when the
' object is serialized. Setters store values as given, without checks. Save writes the current
' instance, while the shared GetPersonByID returns an instance built by the service.
Imports Tormevo.Framework
Imports System.ServiceModel
Imports System.Runtime.Serialization

''' <summary>
''' A Person is any individual within the Tormevo System.  In many cases a person is 
''' also a login but in some cases a person maybe something like a vendor or another
''' entity that we have a contact record for.  This object stores only the basic data about 
''' an individual.  Most user information will be in a login derived object.
''' </summary>  
<Serializable()>
<DataContract()>
Public Class Person
    Inherits ModelBase


    Private m_Prefix As String
    <DataMember()>
    Public Property Prefix As String
        Get
            Return m_Prefix
        End Get
        Set(ByVal value As String)
            m_Prefix = value
        End Set
    End Property
    Private m_FirstName As String
    <DataMember()>
    Public Property FirstName As String
        Get
            Return m_FirstName
        End Get
        Set(ByVal value As String)
            m_FirstName = value
        End Set
    End Property
    Private m_MiddleName As String
    <DataMember()>
    Public Property MiddleName As String
        Get
            Return m_MiddleName
        End Get
        Set(ByVal value As String)
            m_MiddleName = value
        End Set
    End Property
    Private m_LastName As String
    <DataMember()>
    Public Property LastName As String
        Get
            Return m_LastName
        End Get
        Set(ByVal value As String)
            m_LastName = value
        End Set
    End Property

    ''' <summary>
    ''' Built on each read from FirstName and LastName only, skipping prefix, middle name and
    ''' suffix. It is not a data member, so it is not serialized. VB treats a Nothing string as
    ''' empty when concatenating, so FirstName Nothing with LastName "Smith" gives " Smith".
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return m_FirstName & " " & m_LastName
        End Get
    End Property

    Private m_Suffix As String
    <DataMember()>
    Public Property Suffix As String
        Get
            Return m_Suffix
        End Get
        Set(ByVal value As String)
            m_Suffix = value
        End Set
    End Property


    Private m_EmailAddress As String
    <DataMember()>
    Public Property EmailAddress As String
        Get
            Return m_EmailAddress
        End Get
        Set(ByVal value As String)
            m_EmailAddress = value
        End Set
    End Property


    ''' <summary>
    ''' Nullable, so an unknown birth date stays Nothing instead of taking a default DateTime value.
    ''' </summary>
    Private m_DateOfBirth As DateTime?
    <DataMember()>
    Public Property DateOfBirth As DateTime?
        Get
            Return m_DateOfBirth
        End Get
        Set(ByVal value As DateTime?)
            m_DateOfBirth = value
        End Set
    End Property

    Private _Division As String
    '   Organizational memberships
    <DataMember()>
    Public Property Division As String
        Get
            Return _Division
        End Get
        Set(ByVal value As String)
            _Division = value
        End Set
    End Property

    Private _Department As String
    <DataMember()>
    Public Property Department As String
        Get
            Return _Department
        End Get
        Set(ByVal value As String)
            _Department = value
        End Set
    End Property

    Private _Manager As String
    <DataMember()>
    Public Property Manager As String
        Get
            Return _Manager
        End Get
        Set(ByVal value As String)
            _Manager = value
        End Set
    End Property


    ''' <summary>
    ''' Gets a security data service from the factory on each call and passes this whole instance to
    ''' SaveOrUpdatePerson, returning that call's integer result unchanged.
    ''' </summary>
    Public Function Save() As Integer
        Dim DSF As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return DSF.SaveOrUpdatePerson(Me)
    End Function

    ''' <summary>
    ''' Shared, so no instance is needed. It gets a fresh security data service and passes the
    ''' UserID argument straight to the service's GetPersonByID.
    ''' </summary>
    Public Shared Function GetPersonByID(UserID As Integer) As Person
        Dim DSF As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return DSF.GetPersonByID(UserID)
    End Function
End Class
