' Two link models tie a nutrition education topic to a WIC category and to a provider. Each keeps
' an integer ID, which is a data member, next to an object reference, which is not. Assigning a
' non-null object copies its ID into the integer, while assigning Nothing leaves the ID as it was.
' The category and the provider are loaded lazily on first read, from the configured category list
' or from the care-plan data service, but only when the ID is not zero.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class NutritionEducationTopicCategory
    Inherits ModelBase

    <DataMember()> Public Property NutritionEducationTopicID() As Int32
        Get
            Return m_NutritionEducationTopicID
        End Get
        Set(value As Int32)
            m_NutritionEducationTopicID = value
        End Set
    End Property
    Private m_NutritionEducationTopicID As Int32

    ''' <summary>
    ''' Setting NutritionEducationTopicID directly does not touch this reference, so the two can
    ''' disagree until the topic is assigned again.
    ''' </summary>
    Public Property NutritionEducationTopic() As NutritionEducationTopic
        Get
            Return m_NutritionEducationTopic
        End Get
        Set(value As NutritionEducationTopic)
            m_NutritionEducationTopic = value
            If value IsNot Nothing Then
                m_NutritionEducationTopicID = m_NutritionEducationTopic.ID
            End If
        End Set
    End Property
    Private m_NutritionEducationTopic As NutritionEducationTopic

    Private _ctWICCategoryID As Integer
    <DataMember()> Public Property ctWICCategoryID() As Integer
        Get
            Return _ctWICCategoryID
        End Get
        Set(value As Integer)
            _ctWICCategoryID = value
        End Set
    End Property

    Public Property WicCategory As Lookup.WICCategory
        Get
            ' Comparing an Integer with Nothing compares it with 0, so ID 0 skips the lookup and
            ' returns Nothing. Single throws if no category, or more than one, has the ID. The
            ' result is cached: with ID 3, the first read searches and later reads return the
            ' cached category even if ctWICCategoryID changes.
            If m_WICCategory Is Nothing AndAlso Me.ctWICCategoryID <> Nothing Then
                m_WICCategory = Configuration.Current.WICCategories.Where(Function(_Item) _Item.ID = Me.ctWICCategoryID).Single
            End If
            Return m_WICCategory
        End Get
        Set(value As Lookup.WICCategory)
            m_WICCategory = value
            If value IsNot Nothing Then
                Me.ctWICCategoryID = value.ID
            End If
        End Set
    End Property
    Private m_WICCategory As Lookup.WICCategory

End Class

<DataContract()>
Public Class NutritionEducationTopicProvider
    Inherits ModelBase

    <DataMember()> Public Property ExternalCode() As String
        Get
            Return _ExternalCode
        End Get
        Set(value As String)
            _ExternalCode = value
        End Set
    End Property
    Private _ExternalCode As String
    <DataMember()> Public Property NutritionEducationTopicID() As Integer
        Get
            Return _NutritionEducationTopicID
        End Get
        Set(value As Integer)
            _NutritionEducationTopicID = value
        End Set
    End Property
    Private _NutritionEducationTopicID As Integer
    Public Property NutritionEducationTopic() As NutritionEducationTopic
        Get
            Return m_NutritionEducationTopic
        End Get
        Set(value As NutritionEducationTopic)
            m_NutritionEducationTopic = value
            If value IsNot Nothing Then
                ' Goes through the ID property, so the reference and the ID agree after any
                ' non-null assignment.
                NutritionEducationTopicID = value.ID
            End If
        End Set
    End Property
    Private m_NutritionEducationTopic As NutritionEducationTopic
    <DataMember()> Public Property NutritionalEducationProviderID() As Integer
        Get
            Return _NutritionalEducationProviderID
        End Get
        Set(value As Integer)
            _NutritionalEducationProviderID = value
        End Set
    End Property
    Private _NutritionalEducationProviderID As Integer
    Public Property Provider() As NutritionalEducationProvider
        Get
            ' A provider ID of 0 skips the lookup. Otherwise the first read queries the data
            ' service and caches the result. If the service returns Nothing, the field stays
            ' Nothing and every later read queries again.
            If m_Provider Is Nothing AndAlso Me.NutritionalEducationProviderID <> Nothing Then
                m_Provider = DataServicesFactory.GetCarePlanDataService().GetNutritionalEducationProviderByID(Me.NutritionalEducationProviderID)
            End If
            Return m_Provider
        End Get
        Set(value As NutritionalEducationProvider)
            m_Provider = value
            If value IsNot Nothing Then
                Me.NutritionalEducationProviderID = value.ID
            End If
        End Set
    End Property
    Private m_Provider As NutritionalEducationProvider
End Class
