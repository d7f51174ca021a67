' Represents one family assessment contact: the household answers and yes/no facts recorded for a
' family, linked to it by FamilyID, and saved, loaded and copied through the certification data
' service. Answers are held in AssessmentAnswers and carry the contact's ID in
' FamilyAssessmentContactID. The plain save writes the returned ID onto every answer. The save
' with answers sends filtered copies together with the pending removed IDs, then clears that
' pending list. CopyValuesTo seeds another contact from this one and gives it new answer objects
' rather than shared ones.
Imports Tormevo.Framework
Imports Tormevo.Framework.Formatting
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Partial Public Class FamilyAssessmentContact
    Inherits Contact


    ''' <summary>
    ''' Backing value for FamilyID. An Integer defaults to 0, and the Family getter treats 0 as no
    ''' family to look up.
    ''' </summary>
    Private _FamilyID As Integer
    <DataMember()> _
    Public Property FamilyID() As Integer
        Get
            Return _FamilyID
        End Get
        Set(ByVal value As Integer)
            _FamilyID = value
        End Set
    End Property


    Private m_Family As Family
    ''' <summary>
    ''' The getter reloads from Cache on every read while FamilyID is nonzero, so that
    ''' cached instance replaces any Family assigned through the setter. When FamilyID is 0, the
    ''' getter returns whatever was last assigned.
    ''' </summary>
    Public Property Family() As Family
        Get
            If FamilyID <> Nothing Then
                m_Family = Cache.Retrieve(Of Family)(FamilyID)
            End If

            Return m_Family
        End Get
        Set(ByVal value As Family)
            m_Family = value

            ' Assigning Nothing clears m_Family but leaves FamilyID as it was, so while the old ID
            ' is nonzero the next read of Family loads that family from Cache again.
            If value IsNot Nothing Then
                FamilyID = value.ID
            End If
        End Set
    End Property


    ''' <summary>
    ''' Starts as an empty list. Both save methods and CopyValuesTo enumerate it, so they rely on it
    ''' not being set to Nothing.
    ''' </summary>
    Private m_AssessmentAnswers As New List(Of AssessmentAnswer)
    <DataMember()> _
    Public Property AssessmentAnswers() As List(Of AssessmentAnswer)
        Get
            Return m_AssessmentAnswers
        End Get
        Set(ByVal value As List(Of AssessmentAnswer))
            m_AssessmentAnswers = value
        End Set
    End Property


    ''' <summary>
    ''' This and the other Boolean? fields have three states: True, False, or Nothing when no value
    ''' has been set.
    ''' </summary>
    <DataMember()> _
    Public Property HasSmokerInHouse() As Boolean?
        Get
            Return _HasSmokerInHouse
        End Get
        Set(ByVal value As Boolean?)
            _HasSmokerInHouse = value
        End Set
    End Property
    Private _HasSmokerInHouse As Boolean?

    <DataMember()> _
    Public Property EmployeeConflictOfInterest() As Boolean?
        Get
            Return _EmployeeConflictOfInterest
        End Get
        Set(ByVal value As Boolean?)
            _EmployeeConflictOfInterest = value
        End Set
    End Property
    Private _EmployeeConflictOfInterest As Boolean?

    <DataMember()> _
    Public Property VendorConflictOfInterest() As Boolean?
        Get
            Return _VendorConflictOfInterest
        End Get
        Set(ByVal value As Boolean?)
            _VendorConflictOfInterest = value
        End Set
    End Property
    Private _VendorConflictOfInterest As Boolean?

    Private _SourceOfDrinkingWaterID As Integer?
    <DataMember()>
    Public Property SourceOfDrinkingWaterID As Integer?
        Get
            Return _SourceOfDrinkingWaterID
        End Get
        Set(value As Integer?)
            _SourceOfDrinkingWaterID = value
        End Set
    End Property

    Private _HearAboutWICReferralSourceID As Integer?
    <DataMember()>
    Public Property HearAboutWICReferralSourceID As Integer?
        Get
            Return _HearAboutWICReferralSourceID
        End Get
        Set(value As Integer?)
            _HearAboutWICReferralSourceID = value
        End Set
    End Property

    Private _OutreachCampaignID As Integer?
    <DataMember()>
    Public Property OutreachCampaignID As Integer?
        Get
            Return _OutreachCampaignID
        End Get
        Set(value As Integer?)
            _OutreachCampaignID = value
        End Set
    End Property

    Private _CommentThreadID As Integer?
    <DataMember()>
    Public Property CommentThreadID As Integer?
        Get
            Return _CommentThreadID
        End Get
        Set(value As Integer?)
            _CommentThreadID = value
        End Set
    End Property

    <DataMember()> Public Property HasAdequateHouseholdFoodStorageAndPreparation() As Boolean?
        Get
            Return _HasAdequateHouseholdFoodStorageAndPreparation
        End Get
        Set(value As Boolean?)
            _HasAdequateHouseholdFoodStorageAndPreparation = value
        End Set
    End Property
    Private _HasAdequateHouseholdFoodStorageAndPreparation As Boolean?

    <DataMember()> Public Property HasHouseholdFoodInsecurity() As Boolean?
        Get
            Return _HasHouseholdFoodInsecurity
        End Get
        Set(value As Boolean?)
            _HasHouseholdFoodInsecurity = value
        End Set
    End Property
    Private _HasHouseholdFoodInsecurity As Boolean?

    ''' <summary>
    ''' Unlike the neighbouring flags this is a plain Boolean, so it defaults to False and cannot
    ''' express "not set".
    ''' </summary>
    <DataMember()> Public Property HasCurrentNicotineUse() As Boolean
        Get
            Return _HasCurrentNicotineUse
        End Get
        Set(value As Boolean)
            _HasCurrentNicotineUse = value
        End Set
    End Property
    Private _HasCurrentNicotineUse As Boolean

    ''' <summary>
    ''' Uses no instance state. The first two optional arguments are omitted, so the only filter
    ''' passed is the FamilyAssessment question type.
    ''' </summary>
    Public Function GetFamilyAssessmentQuestions() As List(Of AssessmentQuestion)

        Return DataServicesFactory.GetCertificationDataService().GetAssessmentQuestions(, , QuestionTypeLU.FamilyAssessment)
    End Function

    ''' <summary>
    ''' Saves only the contact row. The service's returned key becomes ID and is then written into
    ''' each in-memory answer, so answers added before the first save, which were stamped with the
    ''' unsaved ID, now point at the stored contact.
    ''' </summary>
    Public Function AddorUpdateFamilyAssessmentContact() As Integer

        ID = DataServicesFactory.GetCertificationDataService().AddOrUpdateFamilyAssessmentContact(Me)

        For Each _AA In AssessmentAnswers
            _AA.FamilyAssessmentContactID = ID
        Next

        Return ID

    End Function

    ''' <summary>
    ''' IDs handed to the save service as answers to remove. The list is replaced after the service
    ''' call returns, so the same IDs are not sent twice; if the call throws, they stay pending for
    ''' the next attempt.
    ''' </summary>
    Private m_RemovedAssessmentAnswerIDs As List(Of Integer) = New List(Of Integer)
    Public Function AddorUpdateFamilyAssessmentContactWithAssessmentAnswers() As Integer

        ' Sends detached copies of only the answers with AssessmentQuestionID > 0, with their ID
        ' kept so the service can match existing rows and DietaryContactID forced to Nothing. For
        ' question IDs 5, 0 and 7, two copies go to the service and the list below is trimmed to
        ' the answers for 5 and 7. Unlike AddorUpdateFamilyAssessmentContact, the returned ID is
        ' not written back into the answers here.
        Dim _AnswersList As List(Of AssessmentAnswer) = New List(Of AssessmentAnswer)(AssessmentAnswers.Where(Function(_AA) _AA.AssessmentQuestionID > 0).Select(Function(_AA) New AssessmentAnswer With {.AssessmentQuestion = _AA.AssessmentQuestion,
                                                                                                                                                                                 .AssessmentQuestionAnswer = _AA.AssessmentQuestionAnswer,
                                                                                                                                                                                 .FreeFormAnswerText = _AA.FreeFormAnswerText,
                                                                                                                                                                                 .FamilyAssessmentContactID = _AA.FamilyAssessmentContactID,
                                                                                                                                                                                 .DietaryContactID = Nothing,
                                                                                                                                                                                 .ID = _AA.ID})).ToList()

        ' only pass _AnswersList
        ' let onlyh the ones with questions entered   DB Determine whick kind of update

        AssessmentAnswers = AssessmentAnswers.Where(Function(_i) _i.AssessmentQuestionID > 0).ToList
        ID = DataServicesFactory.GetCertificationDataService().AddorUpdateFamilyAssessmentContactWithAssessmentAnswers(Me, _AnswersList, m_RemovedAssessmentAnswerIDs)
        m_RemovedAssessmentAnswerIDs = New List(Of Integer)

        Return ID

    End Function

    ''' <summary>
    ''' Shared query with no instance state: the date range and the clinic list go straight to the
    ''' certification data service.
    ''' </summary>
    Public Shared Function GetFamilyAssessmentContactsByDateRangeAndClinicIDList(StartDate As DateTime, EndDate As DateTime, ClinicIDs As List(Of Integer)) As List(Of FamilyAssessmentContact)

        Return DataServicesFactory.GetCertificationDataService().GetFamilyAssessmentContactsByDateRangeAndClinicIDList(StartDate, EndDate, ClinicIDs)

    End Function

    ''' <summary>
    ''' Copies field by field into an existing target. Only the listed members are written, and the
    ''' target's own ID is untouched.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef NewFamilyAssessment As FamilyAssessmentContact)
        ' The comment thread is carried over only from an unlocked source. The target's lock flag
        ' is then copied from the source.
        If Not IsLockedAfterCertification Then
            NewFamilyAssessment.CommentThreadID = Me.CommentThreadID
        End If
        NewFamilyAssessment.EmployeeConflictOfInterest = Me.EmployeeConflictOfInterest
        ' Goes through both Family properties. The source getter returns the cached family when
        ' the source FamilyID is nonzero, and the target setter then takes FamilyID from it. When
        ' the source family is Nothing, the target FamilyID stays as it was.
        NewFamilyAssessment.Family = Me.Family
        NewFamilyAssessment.HasSmokerInHouse = Me.HasSmokerInHouse
        NewFamilyAssessment.HearAboutWICReferralSourceID = Me.HearAboutWICReferralSourceID
        NewFamilyAssessment.IsLockedAfterCertification = Me.IsLockedAfterCertification
        NewFamilyAssessment.SourceOfDrinkingWaterID = Me.SourceOfDrinkingWaterID
        NewFamilyAssessment.HasAdequateHouseholdFoodStorageAndPreparation = Me.HasAdequateHouseholdFoodStorageAndPreparation
        NewFamilyAssessment.HasHouseholdFoodInsecurity = Me.HasHouseholdFoodInsecurity
        ' Associate the answers
        NewFamilyAssessment.AssessmentAnswers = New List(Of AssessmentAnswer)(Me.AssessmentAnswers.Select(Function(_AA) New AssessmentAnswer With {.AssessmentQuestion = _AA.AssessmentQuestion,
                                                                                                                                                      .AssessmentQuestionAnswer = _AA.AssessmentQuestionAnswer,
                                                                                                                                                      .FreeFormAnswerText = _AA.FreeFormAnswerText,
                                                                                                                                                      .FamilyAssessmentContactID = _AA.FamilyAssessmentContactID,
                                                                                                                                                      .DietaryContactID = Nothing})).ToList()
    End Sub


    ''' <summary>
    ''' Stamps the contact's current ID. Before the first save that is the unsaved value, which
    ''' AddorUpdateFamilyAssessmentContact overwrites on every answer after saving.
    ''' </summary>
    Public Sub AddAssessmentAnswer(AssessmentAnswer As AssessmentAnswer)

        AssessmentAnswer.FamilyAssessmentContactID = ID

        AssessmentAnswers.Add(AssessmentAnswer)

    End Sub


End Class
