' Holds an integer low and high value with a description. It is built on ModelBase rather than
' LookupBase, so it has no name, display order or active flag. The shared RiskAgeCategories list
' is fetched from the certification data service on first read and then reused. The setters accept
' any values, so nothing keeps LowValue at or below HighValue.
Imports System.Runtime.Serialization
Imports System.Collections.Generic

Namespace Lookup
<DataContract()>
<Serializable()> _
Public Class RiskAgeCategory
    Inherits ModelBase

    Private m_LowValue As Integer
    Private m_HighValue As Integer
    Private m_Description As String
    Private Shared m_RiskAgeCategories As IList(Of RiskAgeCategory)

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property LowValue() As Integer
        Get
            Return m_LowValue
        End Get
        Set(ByVal Value As Integer)
            m_LowValue = Value
        End Set
    End Property

    <DataMember()> _
    Public Property HighValue() As Integer
        Get
            Return m_HighValue
        End Get
        Set(ByVal Value As Integer)
            m_HighValue = Value
        End Set
    End Property

    <DataMember()> _
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property

    Public Shared ReadOnly Property RiskAgeCategories() As IList(Of RiskAgeCategory)
        Get
            ' If the data service returns Nothing, the cache stays unset, so the next read fetches
            ' again instead of reusing an empty result.
            If m_RiskAgeCategories Is Nothing Then
                Dim dataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
                m_RiskAgeCategories = dataService.GetRiskAgeCategories()
            End If
            Return m_RiskAgeCategories
        End Get
    End Property
End Class
End Namespace
