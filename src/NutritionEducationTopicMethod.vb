' Links a nutrition education topic to a method from the configured lookup, stored as the two IDs
' that are serialized. Both objects are resolved on first read, the topic from the cached topic
' list and the method from configuration, and each setter keeps its ID in step. The static lookups
' share one care plan data service, obtained when the type is first used.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionEducationTopicMethod
    Inherits ModelBase

#Region "Private Variables"
    ''' <summary>
    ''' Created once per type, so every call to the static methods below goes to this same instance.
    ''' </summary>
    Private Shared m_DataService As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
#End Region

#Region "Contract Properties"
    <DataMember()>
    Property NutritionEducationTopicID As Integer

    Public Property NutritionEducationTopic As NutritionEducationTopic
        Get
            If( m_NutritionEducationTopic Is Nothing AndAlso NutritionEducationTopicID <> 0 ) Then
                ' Single throws unless exactly one cached topic has this ID.
                m_NutritionEducationTopic = Cache.RetrieveList(Of NutritionEducationTopic)(0).Single( Function( _T) _T.ID = NutritionEducationTopicID )
            End If
            Return m_NutritionEducationTopic
        End Get
        Set( value As NutritionEducationTopic )
            m_NutritionEducationTopic = value
            If( Not value Is Nothing ) Then
                ' Assigning Nothing keeps the old topic ID, so the next read resolves the same
                ' topic again.
                NutritionEducationTopicID = value.ID
            End If
        End Set
    End Property
    Private m_NutritionEducationTopic As NutritionEducationTopic

    <DataMember()>
    Property MethodID As Integer

    Public Property Method() As Lookup.Method
        Get
            If( m_Method Is Nothing AndAlso MethodID <> 0 ) Then
                m_Method = Configuration.Current.Methods.Where(Function( _Item) _Item.ID = MethodID).Single()
            End If
            Return m_Method
        End Get
        Set( value As Lookup.Method )
            m_Method = value
            If( value Is Nothing ) Then
                MethodID = Nothing
            Else
                MethodID = value.ID
            End If
        End Set
    End Property
    Private m_Method As Lookup.Method
#End Region

#Region "Constructors"
#End Region

#Region "Methods"
    Public Shared Function GetNutritionEducationTopicMethodByID(NutritionEducationTopicMethodID as Integer) As NutritionEducationTopicMethod
        Return m_DataService.GetNutritionEducationTopicMethodByID(NutritionEducationTopicMethodID)
    End Function

    Public Shared Function GetNutritionEducationTopicByClassMethodID(NutritionEducationTopicMethodID As Integer) As NutritionEducationTopic
        Return m_DataService.GetNutritionEducationTopicByClassMethodID(NutritionEducationTopicMethodID)
    End Function

#End Region

End Class
