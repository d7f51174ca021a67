' Models a referral made for one individual. ReferralContact holds the individual and a list of
' ReferralContactDetail entries, each naming an organization with its result, refusal reason,
' notification date and follow-up. Persistence and searches go through the care plan data service,
' and the individual comes from the family data service or the cache. Each detail points back to
' its contact, but that back-reference is not a data member, so serializing a contact with its
' details does not loop. Lookup objects on a detail are resolved from their IDs on first read,
' using the current configuration's lists.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup


<DataContract()>
Public Class ReferralContact
    Inherits Contact


    ''' <summary>
    ''' Gives a new contact an empty detail list so AddReferralContactDetail works straight away.
    ''' The data contract serializer does not run this constructor, so a deserialized contact gets
    ''' its list only from the serialized data.
    ''' </summary>
    Public Sub New()
        m_ReferralContactDetail = New List(Of ReferralContactDetail)
    End Sub

    <DataMember()>
    Public Property IndividualID As Integer
        Get
            Return _IndividualID
        End Get
        Set(value As Integer)
            _IndividualID = value
        End Set
    End Property
    Private _IndividualID As Integer

    ''' <summary>
    ''' Gets or sets the related Individual object.
    ''' </summary>
    Public Property Individual As Individual
        Get
            ' With IndividualID 0, nothing is loaded and whatever was set is returned, possibly
            ' Nothing. With a nonzero ID, the first read loads from the family data service. Every
            ' later read replaces the held object with the cached Woman or Child for that ID,
            ' chosen by IsWoman on the object held before, so an object given to the setter is
            ' also replaced on its next read.
            If (IndividualID <> 0) Then

                If (m_Individual Is Nothing) Then

                    m_Individual = DataServicesFactory.GetFamilyDataservice().GetIndividual(IndividualID)

                Else

                    If (m_Individual.IsWoman) Then

                        m_Individual = Cache.Retrieve(Of Woman)(IndividualID)

                    Else

                        m_Individual = Cache.Retrieve(Of Child)(IndividualID)

                    End If
                End If

            End If

            Return m_Individual

        End Get

        Set(ByVal value As Individual)
            m_Individual = value

        End Set
    End Property
    Private m_Individual As Individual


    ''' <summary>
    ''' Gets or sets the reference of the Referral
    ''' </summary>
    <DataMember()>
    Public Property ReferralContactDetails As List(Of ReferralContactDetail)
        Get
            Return m_ReferralContactDetail
        End Get
        Set(value As List(Of ReferralContactDetail))
            m_ReferralContactDetail = value
        End Set
    End Property
    Private m_ReferralContactDetail As List(Of ReferralContactDetail)


    ''' <summary>
    ''' Get the list Referred Organizaitons 
    ''' </summary>
    Public Shared Function GetListOfReferredOrganization(ByVal HomeLatitude As Nullable(Of Decimal),
                ByVal HomeLongitude As Nullable(Of Decimal), ByVal ClinicLatitude As Nullable(Of Decimal),
                ByVal ClinicLongitude As Nullable(Of Decimal), ByVal ProgramID As Nullable(Of Integer),
                ByVal Miles As Nullable(Of Integer), ByVal SearchType As String, ByVal CountyID As Nullable(Of Integer), ByVal ZipCode As String) As IList(Of Organization)

        ' All nine arguments are passed to the service unchanged, and no search rule, such as how
        ' Miles, SearchType, CountyID and ZipCode combine, is applied here.
        Return DataServicesFactory.GetCarePlanDataService().GetListOfReferredOrganization(HomeLatitude, HomeLongitude,
                  ClinicLatitude, ClinicLongitude, ProgramID, Miles, SearchType, CountyID, ZipCode)
    End Function

    ''' <summary>
    ''' Saves the list of Referral Contact
    ''' </summary>
    ''' <param name="ReferralContacts">List of Referral Contacts to be Saved</param>
    Public Shared Function SaveReferralContact(ReferralContacts As List(Of ReferralContact)) As Boolean
        ' Saves the whole list in one service call and returns the service's Boolean result.
        Return DataServicesFactory.GetCarePlanDataService.SaveOrUpdateReferralContact(ReferralContacts)
    End Function
    ''' <summary>
    ''' Adds a new referral contact detail to the collection
    ''' </summary>
    ''' <param name="referralContactDetail">ReferralContactDetail to add</param>
    Public Sub AddReferralContactDetail(ByVal referralContactDetail As ReferralContactDetail)
        ' Sets the detail's back-reference before adding it. AddReferalContact does not copy this
        ' contact's ID into ReferralContactID; the ID is passed separately when the detail is
        ' saved.
        referralContactDetail.AddReferalContact(Me)
        Me.m_ReferralContactDetail.Add(referralContactDetail)
    End Sub
    ''' <summary>
    ''' Get Referal Contact details
    ''' </summary>
    ''' <returns>Rerferal Contact</returns>
    Public Function GetReferralContact() As ReferralContact
        ' Loads a separate copy of this contact from the service by ID; this instance is not
        ' changed.
        Return DataServicesFactory.GetCarePlanDataService().GetReferalContact(Me.ID)
    End Function
    ''' <summary>
    ''' Get Referal History for a given Family
    ''' </summary>
    ''' <param name="IndividualIDs">Individuals of teh Family</param>
    ''' <returns>Rerferal Contacts</returns>
    Public Shared Function GetFamilyReferralHistory(ByVal IndividualIDs As List(Of Integer)) As IList(Of ReferralContact)
        ' Returns referrals for all the given individual IDs in one service call.
        Return DataServicesFactory.GetCarePlanDataService().GetReferralContactHistory(IndividualIDs)
    End Function
    ''' <summary>
    ''' Saves or Update a Referral Contact Detail
    ''' </summary>
    ''' <param name="_ReferralContactDetail">Referral COntact Detail</param>
    Public Function SaveOrUpdateReferralContactDetail(ByVal _ReferralContactDetail As ReferralContactDetail, ByVal _ReferralContactId As Integer) As Integer
        ' Uses no state of this instance: the contact ID comes from the argument, and the return
        ' is the service's Integer result.
        Return DataServicesFactory.GetCarePlanDataService.SaveOrUpdateReferralContactDetail(_ReferralContactDetail, _ReferralContactId)
    End Function

    ''' <summary>
    ''' Deletes Referral Contact Detail
    ''' </summary>
    Public Shared Function DeleteReferralContactDetail(ByVal ReferralContactDetailID As Integer) As Boolean
        ' Shared and keyed by detail ID only, so a detail can be removed without loading its
        ' contact.
        Return DataServicesFactory.GetCarePlanDataService.DeleteReferralContactDetail(ReferralContactDetailID)
    End Function

End Class

<DataContract()>
Public Class ReferralContactDetail
    Inherits ModelBase

    Public Sub New()

    End Sub
    <DataMember()>
    Public Property ReferralContactID As Integer
        Get
            Return _ReferralContactID
        End Get
        Set(value As Integer)
            _ReferralContactID = value
        End Set
    End Property
    Private _ReferralContactID As Integer


    ''' <summary>
    ''' Gets or sets the reference of the Referral
    ''' </summary>
    Public Property ReferralContact As ReferralContact
        Get
            Return m_ReferralContact
        End Get
        Set(value As ReferralContact)
            m_ReferralContact = value
            ' A null contact leaves ReferralContactID unchanged, so clearing the object keeps the
            ' old ID.
            If (m_ReferralContact IsNot Nothing) Then ReferralContactID = m_ReferralContact.ID
        End Set
    End Property
    Private m_ReferralContact As ReferralContact


    <DataMember()> _
    Public Property OrganizationID As Integer
        Get
            Return _OrganizationID
        End Get
        Set(value As Integer)
            _OrganizationID = value
        End Set
    End Property
    Private _OrganizationID As Integer

    <DataMember()> _
    Public Property Organization As Organization
        Get
            Return m_Organization
        End Get
        Set(ByVal value As Organization)
            m_Organization = value
            ' Same rule as ReferralContact: the ID follows a non-null organization, and Nothing
            ' clears only the object.
            If (Not value Is Nothing) Then
                OrganizationID = value.ID
            End If
        End Set
    End Property
    Private m_Organization As Organization


    <DataMember()> _
    Public Property ReferralResultID As Integer?
        Get
            Return _ReferralResultID
        End Get
        Set(value As Integer?)
            _ReferralResultID = value
        End Set
    End Property
    Private _ReferralResultID As Integer?

    ''' <summary>
    ''' Gets or sets the id of the ReferralRefusedReason 
    ''' </summary>
    ''' <value>Identifier of ReferralRefusedReason</value>
    ''' <returns>Identifier of ReferralRefusedReason</returns>

    <DataMember()> _
    Public Property ReferralRefusedReasonID As Integer?
        Get
            Return _ReferralRefusedReasonID
        End Get
        Set(value As Integer?)
            _ReferralRefusedReasonID = value
        End Set
    End Property
    Private _ReferralRefusedReasonID As Integer?


    ''' <summary>
    ''' Gets or sets the ReferralResult
    ''' </summary>
    Public Property ReferralResult As Tormevo.Model.Lookup.ReferralResult
        Get
            ' ReferralResultID is nullable, so when it is Nothing the comparison with 0 gives
            ' Nothing and the lookup is skipped, as it is for 0. Otherwise, for ID 3 for example,
            ' Single picks the one configured result with ID 3 and throws if none or several
            ' match. Once held, the object is kept even if ReferralResultID changes later.
            If (m_ReferralResult Is Nothing AndAlso ReferralResultID <> 0) Then
                m_ReferralResult = (From _Item In Configuration.Current.ReferralResult Where _Item.ID = ReferralResultID).Single()
            End If

            Return m_ReferralResult

        End Get

        Set(ByVal value As Tormevo.Model.Lookup.ReferralResult)
            m_ReferralResult = value
            If (value Is Nothing) Then
                ' Clearing the object clears the ID too, unlike the Organization and
                ' ReferralContact setters.
                ReferralResultID = Nothing
            Else
                ReferralResultID = value.ID
            End If

        End Set
    End Property

    Private m_ReferralResult As Tormevo.Model.Lookup.ReferralResult

    ''' <summary>
    ''' Gets or sets the ReferralRefusedReason
    ''' </summary>
    Public Property ReferralRefusedReason As Tormevo.Model.Lookup.ReferralRefusedReason
        Get
            ' Resolved the same way as ReferralResult, but from the configured refused reasons.
            If (m_ReferralRefusedReason Is Nothing AndAlso ReferralRefusedReasonID <> 0) Then
                m_ReferralRefusedReason = (From _Item In Configuration.Current.ReferralRefusedReason Where _Item.ID = ReferralRefusedReasonID).Single()
            End If

            Return m_ReferralRefusedReason

        End Get

        Set(ByVal value As Tormevo.Model.Lookup.ReferralRefusedReason)
            m_ReferralRefusedReason = value
            If (value IsNot Nothing) Then
                ReferralRefusedReasonID = value.ID
            Else
                ReferralRefusedReasonID = Nothing
            End If
        End Set
    End Property

    Private m_ReferralRefusedReason As Tormevo.Model.Lookup.ReferralRefusedReason

    <DataMember()>
    Public Property NotificationDate As Date
        Get
            Return m_NotificationDate
        End Get
        Set(value As Date)
            m_NotificationDate = value
        End Set
    End Property
    Private m_NotificationDate As Date

    <DataMember()>
    Public Property FollowUpDate As Date?
        Get
            Return m_FollowUpDate
        End Get
        Set(value As Date?)
            m_FollowUpDate = value
        End Set
    End Property
    Private m_FollowUpDate As Date?


    <DataMember()>
    Public Property FollowUpResult As String
        Get
            Return m_FollowUpResult
        End Get
        Set(value As String)
            m_FollowUpResult = value
        End Set
    End Property
    Private m_FollowUpResult As String


    <DataMember()>
    Public Property CommentThreadID As Integer?
        Get
            Return _CommentThreadID
        End Get
        Set(value As Integer?)
            _CommentThreadID = value
        End Set
    End Property
    Private _CommentThreadID As Integer?

    Public Sub AddReferalContact(ByVal ReferralContact As ReferralContact)
        ' Sets only the object field, so ReferralContactID keeps its value, unlike an assignment
        ' through the ReferralContact property.
        Me.m_ReferralContact = ReferralContact
    End Sub

End Class
