' Describes a color scheme by its display order, name and description. A shared GetAll returns
' every scheme from the security data service.
Imports Tormevo.Framework.Helper
Imports System.Runtime.Serialization

<DataContract()>
Public Class ctColorScheme
    Inherits ModelBase

    ''' <summary>
    ''' DisplayOrder is stored as given. GetAll does not sort by it, so any ordering comes from the
    ''' service.
    ''' </summary>
    Private m_DisplayOrder As Integer
    Private m_SchemeName As String
    Private m_Description As String

    <DataMember()>
    Public Property DisplayOrder() As Integer
        Get
            Return m_DisplayOrder
        End Get
        Set(ByVal value As Integer)
            m_DisplayOrder = value
        End Set
    End Property

    <DataMember()>
    Public Property SchemeName() As String
        Get
            Return m_SchemeName
        End Get
        Set(ByVal value As String)
            m_SchemeName = value
        End Set
    End Property

    <DataMember()>
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    Public Shared Function GetAll() As IList(Of ctColorScheme)
        Return DataServicesFactory.GetSecurityDataservice.GetColorSchemes
    End Function

End Class
