' Base for contacts that carry collected lab or biochemical data, adding the individual, referral
' source, collector and collection date. Each related object sits beside its ID. Getters load the
' object lazily from the cache, the lookup configuration or the active users. Setters write the
' object's ID back, so the serialized ID members stay current. Within this class only the ID, date
' and comment-thread members are serialized, and the object properties are resolved again from
' those IDs when read.
Imports Tormevo.Resources
Imports Tormevo.Model.Lookup
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports Tormevo.Web.Common.DataServices

''' <summary>
''' This entity relates to lab results, blood results, bio chemical information, and drug tests
''' </summary>
''' <remarks></remarks>
<DataContract()> _
Public MustInherit Class BioChemicalContact
	Inherits Contact

	Protected Sub New()
	End Sub

	Private m_IndividualID As Integer
	<DataMember()> _
	Public Property IndividualID As Integer
		Get
			Return m_IndividualID
		End Get
		Set(value As Integer)
			m_IndividualID = value
		End Set
	End Property

	Private m_Individual As Individual
	Public Property Individual As Individual
		Get
			' Loads on first use when an ID is set, trying the cache as a Child first and then as
			' a Woman. If neither holds the ID, the result stays Nothing and the lookup repeats on
			' the next get.
			If (m_Individual Is Nothing) AndAlso (m_IndividualID <> 0) Then
                m_Individual = Cache.Retrieve(Of Child)(m_IndividualID)
                If m_Individual Is Nothing Then
                    m_Individual = Cache.Retrieve(Of Woman)(m_IndividualID)
                End If
            End If
            Return m_Individual
        End Get
        Set(ByVal value As Individual)
            m_Individual = value
            ' Assigning Nothing clears the object but leaves IndividualID unchanged, so the next
            ' get reloads it from the cache.
            If (m_Individual IsNot Nothing) Then
                m_IndividualID = m_Individual.ID
            End If
        End Set
	End Property

	Private m_lkBioChemicalReferralSourceID As System.Nullable(Of Integer)
	''' <summary>
	''' BioChemicalReferralSource of this contact.
	''' </summary>
	''' <value>The lkBioChemicalReferralSources primary key of this contact.</value>
	<DataMember()> _
	Public Property lkBioChemicalReferralSourceID As System.Nullable(Of Integer)
		Get
			Return m_lkBioChemicalReferralSourceID
		End Get
		Set(value As System.Nullable(Of Integer))
			m_lkBioChemicalReferralSourceID = value
		End Set
	End Property

	Private m_ReferralSource As BioChemicalReferralSource
	Public Property ReferralSource As BioChemicalReferralSource
		Get
			' An ID of Nothing or 0 skips the lookup. Otherwise Single needs exactly one
			' configured referral source with that ID and throws if there are none or several.
			If (m_lkBioChemicalReferralSourceID IsNot Nothing) AndAlso (m_lkBioChemicalReferralSourceID <> 0) Then
				If (m_ReferralSource Is Nothing) Then m_ReferralSource = Configuration.Current.BioChemicalReferralSources.Where(Function(x) x.ID = lkBioChemicalReferralSourceID).Single
			End If
			Return m_ReferralSource
		End Get
		Set(value As BioChemicalReferralSource)
			m_ReferralSource = value
			m_lkBioChemicalReferralSourceID = If(m_ReferralSource Is Nothing, CType(Nothing, Integer?), m_ReferralSource.ID)
		End Set
	End Property


	<DataMember()> _
	Public Property CollectedDate As System.Nullable(Of Date)

	<DataMember()> _
	Public Property CollectedByAppUserID As System.Nullable(Of Integer)

	Private m_CollectedByAppUser As AppUser
	Public Property CollectedByAppUser As AppUser
		Get
			If CollectedByAppUserID IsNot Nothing Then

                ' Nothing is cached here. Every get first searches the current clinic's active
                ' users. If the ID is not among them, it fetches the user through AppUser.GetUser.
                ' SingleOrDefault throws if the list holds the ID twice.
                Dim user As AppUser =
                    (From _Item In Clinic.ActiveUsersInCurrentClinic _
                    Where _Item.ID = CollectedByAppUserID).SingleOrDefault

                If user Is Nothing Then
                    m_CollectedByAppUser = AppUser.GetUser(CollectedByAppUserID.Value)
                Else
                    m_CollectedByAppUser = user
                End If
            Else
            End If
			Return m_CollectedByAppUser
		End Get
		Set(value As AppUser)
            m_CollectedByAppUser = value
            If value IsNot Nothing Then
                CollectedByAppUserID = value.ID
            Else
                CollectedByAppUserID = Nothing
            End If
		End Set
	End Property

	''' <summary>
	''' This represents the history comments from the outreach process
	''' </summary>
	''' <remarks></remarks>
	<DataMember()> _
	Public Property CommentThreadID As System.Nullable(Of Integer)

    Private Function GetIndividual() As Individual
        ' Only a saved contact with a positive ID is looked up in the certification data service;
        ' a new contact gives Nothing.
        If ID > 0 Then
            Return DataServicesFactory.GetCertificationDataService.GetIndividualByBioChemicalContactID(ID)
        Else
            Return Nothing
        End If
    End Function

End Class
