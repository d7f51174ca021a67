' Models a nutrition education topic: subject, description, type, whether it is active or aimed at
' the family, and its methods, categories and providers. Each child collection's setter points
' every child back at this topic, so a child reached through its topic can find its parent. The
' type is stored as an ID and resolved from configuration on first read. Reads come from the
' cached topic list, while saving goes through the care plan data service and takes the children
' back from its result.
Imports Tormevo.Common.Logging
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionEducationTopic
    Inherits ModelBase
#Region "Private Variables"
#End Region

#Region "Contract Properties"
    <DataMember()>
    Property IsFamilyTopic As Boolean

    <DataMember()>
    Property IsActive As Boolean

    <DataMember()>
    Property Subject As String

    <DataMember()>
    Property Description As String

    <DataMember()>
    Property NutritionEducationTypeID As Integer

    ''' <summary>
    ''' Not a data member, so only the type ID is serialized and the object is rebuilt from
    ''' configuration on first read; Single throws unless exactly one configured type matches.
    ''' </summary>
    Public Property Type As Lookup.NutritionEducationType
        Get
            If (m_Type Is Nothing AndAlso NutritionEducationTypeID <> 0) Then
                m_Type = Configuration.Current.NutritionEducationTypes.Where(Function(_Item) _Item.ID = NutritionEducationTypeID).Single()
            End If
            Return m_Type
        End Get
        Set(value As Lookup.NutritionEducationType)
            m_Type = value
            If (value Is Nothing) Then
                ' Nothing converts to 0 for an Integer, which the getter reads as no type.
                NutritionEducationTypeID = Nothing
            Else
                NutritionEducationTypeID = value.ID
            End If
        End Set
    End Property
    Private m_Type As Lookup.NutritionEducationType

    <DataMember()>
    Public Property NutritionEducationTopicMethods As List(Of NutritionEducationTopicMethod)
        Get
            Return m_NutritionEducationTopicMethods
        End Get
        Set(value As List(Of NutritionEducationTopicMethod))
            m_NutritionEducationTopicMethods = value
            ' Assigning Nothing leaves the field empty and skips the loop; otherwise each child's
            ' topic is set to this one.
            If not (m_NutritionEducationTopicMethods is Nothing) then
                For each c As NutritionEducationTopicMethod In m_NutritionEducationTopicMethods
                    c.NutritionEducationTopic = Me
                Next
            End If
        End Set
    End Property
    Private m_NutritionEducationTopicMethods As NEW List(Of NutritionEducationTopicMethod)

    <DataMember()>
    Public Property NutritionEducationTopicCategories As List(Of NutritionEducationTopicCategory)
        Get
            Return m_NutritionEducationTopicCategories
        End Get
        Set(value As List(Of NutritionEducationTopicCategory))
            m_NutritionEducationTopicCategories = value
            If not (m_NutritionEducationTopicCategories is Nothing) then
                For each c As NutritionEducationTopicCategory In m_NutritionEducationTopicCategories
                    c.NutritionEducationTopic = Me
                Next
            End If
        End Set
    End Property
    Private m_NutritionEducationTopicCategories As NEW List(Of NutritionEducationTopicCategory)

    <DataMember()>
    Public Property NutritionEducationTopicProviders As List(Of NutritionEducationTopicProvider)
        Get
            Return m_NutritionEducationTopicProviders
        End Get
        Set(value As List(Of NutritionEducationTopicProvider))
            m_NutritionEducationTopicProviders = value
            If not (m_NutritionEducationTopicProviders is Nothing) then
                For each c As NutritionEducationTopicProvider In m_NutritionEducationTopicProviders
                    c.NutritionEducationTopic = Me
                Next
            End If
        End Set
    End Property
    Private m_NutritionEducationTopicProviders As NEW List(Of NutritionEducationTopicProvider)
#End Region

#Region "Constructors"
#End Region

#Region "Methods"

    Public Shared Function GetNutritionEducationTopics() As IList(Of NutritionEducationTopic)
        ' Returns the cached list stored under key 0; the same list backs the single-topic lookup
        ' below.
        Return Cache.RetrieveList(Of NutritionEducationTopic)(0)
    End Function


    Public Function SaveOrUpdateNutritionEducationTopic() As Boolean
        Try
            Dim objNutritionEducationTopic As New NutritionEducationTopic
            ' The object sent to the data service is this very instance.
            objNutritionEducationTopic = Me
            objNutritionEducationTopic = DataServicesFactory.GetCarePlanDataService().SaveOrUpdateNutritionEducationTopic(objNutritionEducationTopic)
            ' Assigns the fields directly and bypasses the setters, so the returned children are
            ' not re-pointed at this topic here.
            m_NutritionEducationTopicCategories = objNutritionEducationTopic.NutritionEducationTopicCategories
            m_NutritionEducationTopicMethods = objNutritionEducationTopic.NutritionEducationTopicMethods
            m_NutritionEducationTopicProviders = objNutritionEducationTopic.NutritionEducationTopicProviders
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function GetNutritionEducationTopicByID(NutritionEducationTopicID As Integer) As NutritionEducationTopic
         ' Single throws when no cached topic, or more than one, has this ID.
         Return Cache.RetrieveList(Of NutritionEducationTopic)(0).Single(Function(_T) _T.ID = NutritionEducationTopicID)
    End Function
#End Region

End Class
