Imports System.Runtime.Serialization

Imports Tormevo.Framework
Imports Tormevo.Logging

''' <summary>
''' A class for storing the care plan goals specifically assigned to an individual or family for a certification period.
''' </summary>
<DataContract()>
Public Class CarePlanGoalAssigned
    Inherits ModelBase

#Region " Properties "
    ''' <summary>
    ''' The ID of the individual to whom the CarePlanGoalAssigned belongs.
    ''' </summary>
    <DataMember()>
    Public Property IndividualID As Nullable(Of Integer)

    ''' <summary>
    ''' The ID of the code care plan goal assigned to the individual.
    ''' </summary>
    <DataMember()>
    Public Property CarePlanGoalID As Integer

    ''' <summary>
    ''' The ID of the code care plan goal outcome
    ''' </summary>
    <DataMember()>
    Public Property CarePlanGoalOutcomeID As Integer

    ''' <summary>
    ''' The individual to whom the CarePlanGoalAssigned belongs.
    ''' </summary>
    Public Property Individual As Individual
        Get
            ' Loads the individual from the data service only on the first read with a nonzero
            ' ID, then keeps it; changing IndividualID alone later does not reload it.
            If m_Individual Is Nothing AndAlso IndividualID.HasValue AndAlso IndividualID <> 0 Then
                m_Individual = DataServicesFactory.GetFamilyDataservice().GetIndividual(IndividualID.Value)
            End If
            Return m_Individual
        End Get
        Set(value As Individual)
            m_Individual = value
            ' Assigning Nothing clears the kept individual but leaves IndividualID as it was,
            ' so the next read loads the individual again from that ID.
            If value IsNot Nothing Then
                IndividualID = value.ID
            End If
        End Set
    End Property
    Private m_Individual As Individual

    ''' <summary>
    ''' Not a data member and never loaded on demand; only the family fetch methods or
    ''' CopyValuesTo fill it, and setting it leaves FamilyID unchanged.
    ''' </summary>
    Public Property Family As Family
        Get
            Return m_Family
        End Get
        Set(value As Family)
            m_Family = value
        End Set
    End Property
    Private m_Family As Family

    ''' <summary>
    ''' The ID of the family to whom the CarePlanGoalAssigned belongs.
    ''' </summary>
    <DataMember()> _
    Public Property FamilyID() As Nullable(Of Integer)
        Get
            Return m_FamilyID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_FamilyID = value
        End Set
    End Property
    Private m_FamilyID As Nullable(Of Integer)

    ''' <summary>
    ''' The care plan goal that is assigned.
    ''' </summary>
    <DataMember()>
    Public Property CarePlanGoal() As CarePlanGoal
        Get
            Return m_CarePlanGoal
        End Get
        Set(ByVal value As CarePlanGoal)
            m_CarePlanGoal = value
            ' Assigning Nothing keeps the previous CarePlanGoalID.
            If Not value Is Nothing Then
                CarePlanGoalID = value.ID
            End If
        End Set
    End Property
    Private m_CarePlanGoal As CarePlanGoal

    <DataMember>
    Public Property Description As String

    Public Overridable Property CarePlanGoalOutcome() As Lookup.CarePlanGoalOutcome
        Get
            ' Comparing an Integer with Nothing compares it with zero, so an ID of 0 means no
            ' outcome. Single throws when the configured outcomes hold no match, or more than
            ' one, for the ID.
            If m_CarePlanGoalOutcome Is Nothing AndAlso CarePlanGoalOutcomeID <> Nothing Then
                m_CarePlanGoalOutcome = (From _Item In Configuration.Current.CarePlanGoalOutcomes Where _Item.ID = CarePlanGoalOutcomeID).Single
            End If
            Return m_CarePlanGoalOutcome
        End Get
        Set(ByVal value As Lookup.CarePlanGoalOutcome)
            ' Nothing is rejected, so an outcome cannot be cleared through this property once
            ' set.
            If Not value Is Nothing Then
                m_CarePlanGoalOutcome = value
                CarePlanGoalOutcomeID = value.ID
            Else
                Throw New ValidationExceptions.DataElementRequired()
            End If
        End Set
    End Property
    Private m_CarePlanGoalOutcome As Lookup.CarePlanGoalOutcome

    ''' <summary>
    ''' Date the goal was created by the case manager for the individual.
    ''' </summary>
    <DataMember()>
    Public Property AssignedDate As DateTime

    ''' <summary>
    ''' Date when the individual expects to achieve the outcome.
    ''' </summary>
    <DataMember()>
    Public Property TargetDate As Nullable(Of DateTime)

    ''' <summary>
    ''' Date the outcome reported.
    ''' </summary>
    <DataMember()>
    Public Property OutcomeDate As Nullable(Of DateTime)
#End Region

    ''' <summary>
    ''' Individual must not be Nothing. Attaching the passed individual saves one data service
    ''' load per item and also sets each IndividualID to Individual.ID.
    ''' </summary>
    Public Shared Function GetCarePlanGoalAssignedForIndividual(ByVal Individual As Individual) As IList(Of CarePlanGoalAssigned)
        Dim items As IList(Of CarePlanGoalAssigned)
        items = DataServicesFactory.GetCarePlanDataService().GetCarePlanGoalAssigns(Individual.ID)
        For Each item As CarePlanGoalAssigned In items
            item.Individual = Individual
        Next
        Return items
    End Function

    ''' <summary>
    ''' These items are not linked to an individual object; each one loads its own on the first
    ''' read of Individual.
    ''' </summary>
    Public Shared Function GetCarePlanGoalAssignsForCertificationPeriod(ByVal IndividualID As Integer, ByVal CertificationId As Nullable(Of Integer)) As IList(Of CarePlanGoalAssigned)
        Dim Items As IList(Of CarePlanGoalAssigned)
        Items = DataServicesFactory.GetCarePlanDataService().GetCarePlanGoalAssignsForCertificationPeriod(IndividualID, CertificationId)
        Return Items
    End Function

    ''' <summary>
    ''' Family must not be Nothing. Each item's FamilyID stays as the data service returned it.
    ''' </summary>
    Public Shared Function GetCarePlanGoalAssignedForFamily(ByVal Family As Family) As IList(Of CarePlanGoalAssigned)
        Dim items As IList(Of CarePlanGoalAssigned)
        items = DataServicesFactory.GetCarePlanDataService().GetCarePlanGoalFamilyAssigns(Family.ID)
        For Each item As CarePlanGoalAssigned In items
            item.Family = Family
        Next
        Return items
    End Function

    Public Shared Function AddOrUpdateCarePlanGoalAssigned(ByVal CarePlanGoalAssigned As CarePlanGoalAssigned) As Integer
        Return DataServicesFactory.GetCarePlanDataService().AddOrUpdateCarePlanGoalAssigned(CarePlanGoalAssigned)
    End Function

    Public Shared Function AddOrUpdateCarePlanGoalAssignedAll(ByRef CarePlanGoalAssigned As List(Of CarePlanGoalAssigned)) As Boolean
        Return DataServicesFactory.GetCarePlanDataService().AddOrUpdateCarePlanGoalAssignedAll(CarePlanGoalAssigned)
    End Function

    Public Shared Function AddOrUpdateCarePlanGoalAssigns(ByVal CarePlanGoalAssigned As List(Of CarePlanGoalAssigned)) As Boolean
        Return DataServicesFactory.GetCarePlanDataService().AddOrUpdateCarePlanGoalAssigns(CarePlanGoalAssigned)
    End Function

    ''' <summary>
    ''' Deletes by the passed ID only; this instance's own ID is not used.
    ''' </summary>
    Public Function DeleteCarePlanGoalAssigned(CarePlanGoalAssignedID As Integer) As Boolean
        Return DataServicesFactory.GetCarePlanDataService().DeleteCarePlanGoalAssigned(CarePlanGoalAssignedID)
    End Function

    Public Function Save() As Integer
        Return DataServicesFactory.GetCarePlanDataService().AddOrUpdateCarePlanGoalAssigned(Me)
    End Function

    Public Shared Function GetCarePlanGoalAssignedHistoryForIndividual(ByVal Individual As Individual) As IList(Of CarePlanGoalAssigned)
        Dim items As IList(Of CarePlanGoalAssigned)
        items = DataServicesFactory.GetCarePlanDataService().GetCarePlanGoalAssignsHistoryForIndividual(Individual.ID)
        For Each item As CarePlanGoalAssigned In items
            item.Individual = Individual
        Next
        Return items
    End Function

    Public Shared Function GetCarePlanGoalAssignedHistoryForFamily(ByVal Family As Family) As IList(Of CarePlanGoalAssigned)
        Dim items As IList(Of CarePlanGoalAssigned)
        items = DataServicesFactory.GetCarePlanDataService().GetCarePlanGoalAssignsHistoryForFamily(Family.ID)
        For Each item As CarePlanGoalAssigned In items
            item.Family = Family
        Next
        Return items
    End Function

    ''' <summary>
    ''' Copy the current record to a new record.
    ''' </summary>
    ''' <param name="NewCarePlanGoalAssigned"></param>
    Public Sub CopyValuesTo(ByRef NewCarePlanGoalAssigned As CarePlanGoalAssigned)
        ' The parameter is ByRef, so the instance created here replaces the caller's Nothing.
        If NewCarePlanGoalAssigned Is Nothing Then
            ' This should not happen but just in case...
            NewCarePlanGoalAssigned = New Model.CarePlanGoalAssigned()
        End If

        ' Copy ModelBase portion of values
        NewCarePlanGoalAssigned.ID = ID
        NewCarePlanGoalAssigned.OutcomeDate = OutcomeDate
        NewCarePlanGoalAssigned.AssignedDate = AssignedDate
        NewCarePlanGoalAssigned.TargetDate = TargetDate
        NewCarePlanGoalAssigned.Description = Description
        NewCarePlanGoalAssigned.LastModifiedDate = LastModifiedDate
        NewCarePlanGoalAssigned.CreatedByAppUser = CreatedByAppUser
        NewCarePlanGoalAssigned.CreatedDate = CreatedDate
        NewCarePlanGoalAssigned.CarePlanGoal = CarePlanGoal
        ' The outcome object is copied only when this record has one (CarePlanGoalOutcomeID is
        ' 0 and none was assigned means no outcome), and Single can throw for an ID not in the
        ' configured outcomes.
        Dim Outcome As Lookup.CarePlanGoalOutcome = CarePlanGoalOutcome
        If Outcome IsNot Nothing Then
            NewCarePlanGoalAssigned.CarePlanGoalOutcome = Outcome
        End If
        NewCarePlanGoalAssigned.Family = Family
        ' Reading Individual may call the data service; when it is Nothing the copy's
        ' IndividualID is not touched here.
        NewCarePlanGoalAssigned.Individual = Individual
        ' The IDs are copied after the objects so they match this record even where an object
        ' was Nothing.
        NewCarePlanGoalAssigned.FamilyID = FamilyID
        NewCarePlanGoalAssigned.IndividualID = IndividualID
        NewCarePlanGoalAssigned.CarePlanGoalID = CarePlanGoalID
        NewCarePlanGoalAssigned.CarePlanGoalOutcomeID = CarePlanGoalOutcomeID
        NewCarePlanGoalAssigned.CreatedByAppUserID = CreatedByAppUserID
        NewCarePlanGoalAssigned.LastModifiedByAppUserID = LastModifiedByAppUserID
    End Sub
End Class
