' Carries integer low and high bounds, a description and an IsActive flag for one food age
' category, deriving from ModelBase. Two shared members read the categories from the certification
' data service. One is a property that loads once and then returns its cached list; the other is a
' function that queries again on every call. Nothing resets the cache, so the two can differ if
' the underlying data changes while the process runs.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class FoodAgeCategory
        Inherits ModelBase

        <DataMember()> Public Property LowValue() As Integer
            Get
                Return m_LowValue
            End Get
            Set(ByVal value As Integer)
                m_LowValue = value
            End Set
        End Property
        Private m_LowValue As Integer
        <DataMember()> Public Property HighValue() As Integer
            Get
                Return m_HighValue
            End Get
            Set(ByVal value As Integer)
                m_HighValue = value
            End Set
        End Property
        Private m_HighValue As Integer
        <DataMember()> Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(ByVal value As String)
                m_Description = value
            End Set
        End Property
        Private m_Description As String
        <DataMember()> Public Property IsActive() As Boolean
            Get
                Return m_IsActive
            End Get
            Set(ByVal value As Boolean)
                m_IsActive = value
            End Set
        End Property
        Private m_IsActive As Boolean

        Public Shared ReadOnly Property FoodAgeCategories() As System.Collections.Generic.IList(Of FoodAgeCategory)
            Get
                ' Only Nothing marks the cache empty, so if the service returns Nothing, the next
                ' read queries it again.
                If m_FoodAgeCategories Is Nothing Then
                    Dim ds As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
                    m_FoodAgeCategories = ds.GetFoodAgeCategories()
                End If
                Return m_FoodAgeCategories
            End Get
        End Property
        ''' <summary>
        ''' A shared field: one list for the whole process, handed by reference to every reader.
        ''' </summary>
        Private Shared m_FoodAgeCategories As IList(Of FoodAgeCategory)

        ''' <summary>
        ''' get the food age categories from the database
        ''' </summary>
        Public Shared Function GetFoodAgeCategories() As IList(Of FoodAgeCategory)
            ' use the CertificationDS version to reduce active/inactive param duplication btwn the two services
            Dim ds As ICertificationDataService = DataServicesFactory.GetCertificationDataService
            ' ToList returns a new List on each call, independent of the cached one.
            Return ds.GetFoodAgeCategories().ToList
        End Function
    End Class
End Namespace
