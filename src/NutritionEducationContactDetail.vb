' Models one topic-method line within a nutrition education contact, with its status, appointment,
' completion and missed dates and an optional comment thread. The topic method and the status are
' stored as IDs and resolved to objects on first read: the topic method through the care plan data
' service, the status from the configured lookup list. Their setters keep the ID in step with the
' object. Static methods save, delete and query details through the care plan data service, keyed
' by individual, a list of individuals, parent contact or detail ID.
Imports Tormevo.Common.Logging
Imports System.Runtime.Serialization

Public Class NutritionEducationContactDetail
    Inherits ModelBase

#Region "Private Variables"

#End Region

#Region "Contract Properties"
    <DataMember()>
    Property NutritionEducationContactID As Integer

    <DataMember()>
    Property NutritionEducationTopicMethodID As Integer

    ''' <summary>
    ''' Nullable so that a detail can exist without a status; the status property maps a null ID to
    ''' Nothing.
    ''' </summary>
    <DataMember()>
    Property NutritionEducationStatusID As Nullable(Of Integer)

    ''' <summary>
    ''' Back-reference to the owning contact, held in memory only and never loaded by this class.
    ''' </summary>
    Public Property NutritionEducationContact As NutritionEducationContact
        Get
            Return m_NutritionEducationContact
        End Get
        Set(value As NutritionEducationContact)
            m_NutritionEducationContact = value
        End Set
    End Property
    Private m_NutritionEducationContact As NutritionEducationContact


    <DataMember()>
    Public Property NutritionEducationTopicMethod As NutritionEducationTopicMethod
        Get
            ' Loads once and keeps the result; an ID of 0 means no topic method and returns
            ' Nothing.
            If m_NutritionEducationTopicMethod Is Nothing AndAlso NutritionEducationTopicMethodID <> 0 Then
                Dim c As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
                m_NutritionEducationTopicMethod = c.GetNutritionEducationTopicMethodByID(NutritionEducationTopicMethodID)
            End If

            Return m_NutritionEducationTopicMethod
        End Get
        Set(value As NutritionEducationTopicMethod)
            m_NutritionEducationTopicMethod = value
            ' Assigning Nothing clears the held object but keeps the old ID, so the next read
            ' fetches the same topic method again by that ID.
            If Not value Is Nothing Then
                NutritionEducationTopicMethodID = value.ID
            End If
        End Set
    End Property
    Private m_NutritionEducationTopicMethod As NutritionEducationTopicMethod


<DataMember()>
    Public Property CommentThreadID As Nullable(Of Integer)
        Get
            Return m_CommentThreadID
        End Get
        Set(value As Nullable(Of Integer))
            m_CommentThreadID = value
        End Set
    End Property
    Private m_CommentThreadID As Nullable(Of Integer)

    <DataMember()>
    Public Property AppointmentDate As Nullable(Of DateTime)
        Get
            Return m_AppointmentDate
        End Get
        Set(value As Nullable(Of DateTime))
            m_AppointmentDate = value
        End Set
    End Property
    Private m_AppointmentDate As Nullable(Of DateTime)

    <DataMember()>
    Public Property NutritionEducationStatus As Lookup.NutritionEducationStatus
        Get
            ' With a null ID the comparison yields Nothing, which If treats as false, so no lookup
            ' runs; Single throws unless exactly one configured status has this ID.
            If m_Status Is Nothing AndAlso
                NutritionEducationStatusID <> 0 Then
                m_Status = Configuration.Current.NutritionEducationStatuses.Where(Function(_Item) _Item.ID = NutritionEducationStatusID).Single()
            End If
            Return m_Status
        End Get
        Set(value As Lookup.NutritionEducationStatus)
            m_Status = value
            If value Is Nothing Then
                ' Setting Nothing empties the nullable ID, unlike the topic method setter, so the
                ' status stays cleared on later reads.
                NutritionEducationStatusID = Nothing
            Else
                NutritionEducationStatusID = value.ID
            End If
        End Set
    End Property
    Private m_Status As Lookup.NutritionEducationStatus

    <DataMember()>
    Public Property CompletionDate As Nullable(Of DateTime)
        Get
            Return m_CompletionDate
        End Get
        Set(value As Nullable(Of DateTime))
            m_CompletionDate = value
        End Set
    End Property
    Private m_CompletionDate As Nullable(Of DateTime)

    <DataMember()>
    Public Property MissedDate As Nullable(Of DateTime)
        Get
            Return m_MissedDate
        End Get
        Set(value As Nullable(Of DateTime))
            m_MissedDate = value
        End Set
    End Property
    Private m_MissedDate As Nullable(Of DateTime)

    ''' <summary>
    ''' Held only in memory; nothing here fills it from an ID.
    ''' </summary>
    Public Property Individual As Individual
        Get
            Return m_Individual
        End Get
        Set(value As Individual)
            m_Individual = value
        End Set
    End Property
    Private m_Individual As Individual

#End Region

#Region "Constructors"
#End Region

#Region "Methods"
    ''' <summary>
    ''' The individual's ID travels beside the detail, and the data service's integer result is
    ''' returned unchanged.
    ''' </summary>
    Public Shared Function SaveOrUpdateNutritionEducationContactDetail(neContactDetail As NutritionEducationContactDetail, IndividualID As Integer) As Integer
        Dim CarePlanData As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
        Return CarePlanData.SaveOrUpdateNutritionEducationContactDetail(neContactDetail, IndividualID)
    End Function

    Public Shared Function DeleteNutritionEducationContactDetail(neContactDetailID As Integer) As Boolean
        Dim CarePlanData As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
        Return CarePlanData.DeleteNutritionEducationContactDetail(neContactDetailID)
    End Function

    ''' <summary>
    ''' Returns the details for every listed individual in one call rather than one query per
    ''' individual.
    ''' </summary>
    Public Shared Function GetNutritionEducationContactDetailsByFamily(IndividualIDs As List(Of Integer)) As IList(Of NutritionEducationContactDetail)
        Dim CarePlanData As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
        Return CarePlanData.GetNutritionEducationContactDetailsByFamily(IndividualIDs)
    End Function

    Public Shared Function GetNutritionEducationContactDetailsByIndividual(IndividualID As Integer) As IList(Of NutritionEducationContactDetail)
        Dim CarePlanData As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
        Return CarePlanData.GetNutritionEducationContactDetailsByIndividual(IndividualID)
    End Function

    ''' <summary>
    ''' Takes a contact detail ID, not a topic ID, and lets the data service find the topic behind
    ''' that detail.
    ''' </summary>
    Public Shared Function GetNutritionEducationTopic(CotactDetailID As Integer) As NutritionEducationTopic
        Dim CarePlanData As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
        Return CarePlanData.GetNutritionEducationTopic(CotactDetailID)
    End Function

    Public Shared Function GetNutritionEducationContactDetailsByNutritionEducationContactID(NutritionEducationContactID As Integer) As IList(Of NutritionEducationContactDetail)
        Dim CarePlanData As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
        Return CarePlanData.GetNutritionEducationContactDetailsByNutritionEducationContactID(NutritionEducationContactID)
    End Function
    ''' <summary>
    ''' Despite the plural name, returns a single detail for one detail ID.
    ''' </summary>
    Public Shared Function GetNutritionEducationContactDetailsByContactDetailID(NutritionEducationContactDetailID As Integer) As NutritionEducationContactDetail
        Dim CarePlanData As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()
        Return CarePlanData.GetNutritionEducationContactDetailsByContactDetailID(NutritionEducationContactDetailID)
    End Function

#End Region

End Class
