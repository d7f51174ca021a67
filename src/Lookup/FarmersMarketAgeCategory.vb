' Farmers market age category with low and high values and a description. It inherits ModelBase
' rather than LookupBase, as most lookups here do. Its private shared helper forwards an
' Individual to GetFarmersMarketAgeCategory and returns the result.
Imports System.Runtime.Serialization

Namespace Lookup
<Serializable()>
<DataContract()>
Public Class FarmersMarketAgeCategory
    Inherits ModelBase

#Region "Properties"
    ''' <summary>
    ''' Nothing here checks that LowValue is at most HighValue, or says whether the bounds are
    ''' inclusive.
    ''' </summary>
    <DataMember()>
    Public Property LowValue As Integer
        Get
            Return m_LowValue
        End Get
        Set(value As Integer)
            m_LowValue = value
        End Set
    End Property
    Private m_LowValue As Integer
    <DataMember()>
    Public Property HighValue As Integer
        Get
            Return m_HighValue
        End Get
        Set(value As Integer)
            m_HighValue = value
        End Set
    End Property
    Private m_HighValue As Integer
    <DataMember()>
    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property
    Private m_Description As String
#End Region

#Region "Methods"
    Private Shared Function GetFarmersMarketAgeCategory(ByVal Individual As Individual) As FarmersMarketAgeCategory
        Return Individual.GetFarmersMarketAgeCategory
    End Function
#End Region
End Class
End Namespace
