' Models a social contact record for a woman by extending SocialContact with a woman ID and a flag
' for dietary supplements taken during pregnancy. A new instance starts stamped with the logged-in
' user and today's date. The Woman property resolves the woman from the cache through WomanID.
' SaveWomanSocialContact writes the record through the certification data service and takes back
' the new IDs. CopyValuesTo pushes this record's values onto another instance.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class WomanSocialContact
	Inherits SocialContact

	''' <summary>
	''' Defaults the contact staff to the logged-in user and the contact date to TormevoDate.Today.
	''' </summary>
	Public Sub New()
		MyBase.New()
		Me.ContactStaffAppUser = AppUser.LoggedInUser
		Me.ContactDate = TormevoDate.Today
	End Sub
	Private m_WomanID As Integer
	<DataMember()>
	Public Property WomanID As Integer
		Get
			Return m_WomanID
		End Get
		Set(ByVal value As Integer)
			m_WomanID = value
		End Set
	End Property
	Private m_IsDietarySupplementTakenDuringPregnancy As Boolean
	<DataMember()>
	Public Property IsDietarySupplementTakenDuringPregnancy As Boolean
		Get
			Return m_IsDietarySupplementTakenDuringPregnancy
		End Get
		Set(ByVal value As Boolean)
			m_IsDietarySupplementTakenDuringPregnancy = value
		End Set
	End Property

	Private m_Woman As Woman
	Public Property Woman As Woman
		Get
			' WomanID is an Integer, so comparing it with Nothing tests against 0. Any nonzero ID
			' reads the cache again on every get, while 0 returns whatever m_Woman last held.
			If WomanID <> Nothing Then
				m_Woman = Cache.Retrieve(Of Woman)(WomanID)
			End If
			Return m_Woman
		End Get
		Set(ByVal value As Woman)
			' Only the ID is stored, and the getter fetches the object again from the cache. A
			' Nothing value is refused with ArgumentException.
			If value IsNot Nothing Then
				Me.WomanID = value.ID
			Else
				Throw New ArgumentException()
			End If
		End Set
	End Property

	Public Sub SaveWomanSocialContact()
		Dim newDocumentIds As New List(Of Integer)()
		' The service returns the record's ID and is given newDocumentIds to fill. The loop
		' matches IDs to ScannedDocuments by position, so the list needs one entry per document in
		' the same order, or the list indexer throws.
		Me.ID = DataServicesFactory.GetCertificationDataService().AddOrUpdateWomanSocialContact(Me, Me.WomanID, newDocumentIds)
		For i As Integer = 0 To Me.ScannedDocuments.Count - 1
			Me.ScannedDocuments(i).ID = newDocumentIds(i)
		Next
	End Sub

	Public Sub CopyValuesTo(ByRef WomanSocialContactObj As WomanSocialContact)
		With WomanSocialContactObj
			.ID = Me.ID
			.ContactDate = Me.ContactDate
			.ContactStaffAppUserID = Me.ContactStaffAppUserID
			.IsLockedAfterCertification = Me.IsLockedAfterCertification
			.CreatedByAppUserID = Me.CreatedByAppUserID
			.CreatedDate = Me.CreatedDate
			.LastModifiedByAppUserID = Me.LastModifiedByAppUserID
			.LastModifiedDate = Me.LastModifiedDate
			.WomanID = Me.WomanID
			' Skipped if Me.Woman is Nothing, for example when WomanID is 0 and nothing is cached.
			If Me.Woman IsNot Nothing Then
				.Woman = Me.Woman
			End If
			.IsDietarySupplementTakenDuringPregnancy = Me.IsDietarySupplementTakenDuringPregnancy
			' This reads the target's lock flag, which was set from this record a few lines above.
			' As a result, the comment thread IDs are copied only when this record itself is not
			' locked after certification.
			If Not WomanSocialContactObj.IsLockedAfterCertification Then
				.WICStaffEcoSocialDataRelatedCommentThreadID = Me.WICStaffEcoSocialDataRelatedCommentThreadID
				.EcoSocialAssessmentCommentThreadID = Me.EcoSocialAssessmentCommentThreadID
			End If
			.IsCaretakerLimitedInAbilityToFeed = Me.IsCaretakerLimitedInAbilityToFeed
			.IsMaternalIntellectualDisability = Me.IsMaternalIntellectualDisability
			.IsParentGaurdianLimitedInAbilityToFeed = Me.IsParentGaurdianLimitedInAbilityToFeed
			.IsParticipantAbused = Me.IsParticipantAbused
			.IsParticipantLimitedInAbilityToFeed = Me.IsParticipantLimitedInAbilityToFeed
			If Me.ScannedDocuments IsNot Nothing Then
				For Each scannedDoc As ContactScannedDocument In Me.ScannedDocuments
					' Appends the same document instances, so documents the target already holds
					' are kept and not added twice.
					If Not .ScannedDocuments.Contains(scannedDoc) Then
						.ScannedDocuments.Add(scannedDoc)
					End If
				Next
			End If
		End With
	End Sub

End Class
