' Holds one outreach organization search result as a flat record of ID, name, type name, website
' address and comments. Each property only stores and returns its backing field, with no
' validation, lookup or service call. The class is marked both Serializable and DataContract, so
' it can be sent through DataContractSerializer or through binary serialization.
Imports Tormevo.Framework.Services.Logging
Imports Tormevo.Framework.Validators
Imports System.Runtime.Serialization

''' <summary>
''' DataContractSerializer writes only the DataMember properties, while binary serialization writes
''' the m_ backing fields.
''' </summary>
<Serializable(), DataContract()>
Public Class OutreachOrganizationSearchResults
    Inherits ModelBase


    ''' <summary>
    ''' Gets or sets the ID.
    ''' </summary>
    <DataMember()>
    Public Property OutreachOrganizationID() As Integer
        Get
            Return m_OutreachOrganizationID
        End Get
        Set(ByVal value As Integer)
            m_OutreachOrganizationID = value
        End Set
    End Property
    ''' <summary>
    ''' A class-level Dim is Private, so this field is reachable only through the property.
    ''' </summary>
    Dim m_OutreachOrganizationID As Integer


    ''' <summary>
    ''' Gets or sets the Name.
    ''' </summary>
    <DataMember()>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property
    ''' <summary>
    ''' Strings default to Nothing, so an unset Name reads back as Nothing, not an empty string.
    ''' </summary>
    Dim m_Name As String


    ''' <summary>
    ''' Gets or sets the OutreachOrganizationTypeName.
    ''' </summary>
    <DataMember()>
    Public Property OutreachOrganizationTypeName() As String
        Get
            Return m_OutreachOrganizationTypeName
        End Get
        Set(ByVal value As String)
            m_OutreachOrganizationTypeName = value
        End Set
    End Property
    Dim m_OutreachOrganizationTypeName As String


    ''' <summary>
    ''' Gets or sets the WebsiteURL.
    ''' </summary>
    <DataMember()>
    Public Property WebsiteURL() As String
        Get
            Return m_WebsiteURL
        End Get
        Set(ByVal value As String)
            m_WebsiteURL = value
        End Set
    End Property
    Dim m_WebsiteURL As String

    ''' <summary>
    ''' Gets or sets the Comments.
    ''' </summary>
    <DataMember()>
    Public Property Comments() As String
        Get
            Return m_Comments
        End Get
        Set(ByVal value As String)
            m_Comments = value
        End Set
    End Property
    Dim m_Comments As String

End Class
