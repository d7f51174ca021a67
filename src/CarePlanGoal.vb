' Holds one care plan goal and hands each read, save and delete straight to the care plan data
' service, apart from the individual lookup, which goes to the family data service. Family is left
' out of the data contract; its setter writes FamilyID, which is what gets serialized. Save and
' the shared AddCarePlanGoal reach the same data service call, one for this instance and one for a
' goal passed in.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class CarePlanGoal
    Inherits ModelBase

    Private m_ID As Integer
    <DataMember()>
    Public Overrides Property ID As Integer
        Get
            Return m_ID
        End Get
        Set(value As Integer)
            m_ID = value
        End Set
    End Property

    Private m_Name As String
    <DataMember()>
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    Private m_DisplayOrder As Integer
    <DataMember()>
    Public Property DisplayOrder As Integer
        Get
            Return m_DisplayOrder
        End Get
        Set(value As Integer)
            m_DisplayOrder = value
        End Set
    End Property

    Private m_Family As Family
    Public Property Family() As Family
        Get
            Return m_Family
        End Get
        Set(value As Family)
            m_Family = value
            ' Assigning Nothing also clears FamilyID, so object and key stay in step through this
            ' setter; setting FamilyID directly leaves Family untouched.
            FamilyID = If(value Is Nothing, CType(Nothing, Integer?), value.ID)
        End Set
    End Property

    Private m_IsActive As Boolean
    <DataMember()>
    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(value As Boolean)
            m_IsActive = value
        End Set
    End Property

    Private m_CanApplyToFamily As Boolean
    <DataMember()>
    Public Property CanApplyToFamily As Boolean
        Get
            Return m_CanApplyToFamily
        End Get
        Set(ByVal value As Boolean)
            m_CanApplyToFamily = value
        End Set
    End Property


    Private m_WicCategories As List(Of WicCategory)
    <DataMember()>
    Public Overridable Property WicCategories As List(Of WicCategory)
        Get
            Return m_WicCategories
        End Get
        Set(ByVal value As List(Of WicCategory))
            m_WicCategories = value
        End Set
    End Property

    Private _FamilyID As Integer?
    ' Property FamilyID to allow for model serialization. 
    <DataMember()>
    Public Property FamilyID As Integer?
        Get
            Return _FamilyID
        End Get
        Set(ByVal value As Integer?)
            _FamilyID = value
        End Set
    End Property

    ''' <summary>
    ''' Reads from the family data service rather than the care plan one.
    ''' </summary>
    Public Shared Function GetIndividuals(FamilyID As Integer) As IList(Of Individual)
        Return DataServicesFactory.GetFamilyDataservice.GetIndividuals(FamilyID)
    End Function


    Public Shared Function GetCarePlanGoals(CanApplyToFamily As Boolean) As IList(Of CarePlanGoal)
        Return DataServicesFactory.GetCarePlanDataService.GetCarePlanGoals(CanApplyToFamily)
    End Function


    Public Shared Function GetCarePlanGoalsByFamily(FamilyID As Integer) As IList(Of CarePlanGoal)
        Return DataServicesFactory.GetCarePlanDataService.GetCarePlanGoalsByFamily(FamilyID)
    End Function

    Public Shared Function AddCarePlanGoal(AddFreeFormGoal As CarePlanGoal) As Integer
        Return DataServicesFactory.GetCarePlanDataService.AddCarePlanGoal(AddFreeFormGoal)
    End Function

    ''' <summary>
    ''' Uses the same AddCarePlanGoal call as the shared method and returns its Integer result.
    ''' </summary>
    Public Function Save() As Integer
        Return DataServicesFactory.GetCarePlanDataService.AddCarePlanGoal(Me)
    End Function

    Public Shared Function GetCarePlanGoal(CarePlanGoalID As Integer) As CarePlanGoal
        Return DataServicesFactory.GetCarePlanDataService.GetCarePlanGoal(CarePlanGoalID)
    End Function

    Public Function Delete() As Boolean
        ' Deletes by ID through the free-form goal delete, so the goal's ID must be set; a goal
        ' never saved passes its default ID of 0.
        Return DataServicesFactory.GetCarePlanDataService.DeleteFreeFormGoal(Me.ID)
    End Function

End Class
