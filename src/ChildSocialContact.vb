' Holds a child's social contact answers: nullable yes/no fields, two lookup choices stored as IDs
' and resolved lazily from the configuration, and the child, which is reloaded from the cache once
' the contact is saved. The derived flags read the child and its family. IsDyadEstablished also
' writes the two WIC answers while it checks the mother's WIC participation.
' SaveChildSocialContact sends the record to the certification data service and copies the
' returned IDs back onto the contact and its scanned documents, matched by position. CopyValuesTo
' pushes this record's values into another instance.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ChildSocialContact
    Inherits SocialContact

    ''' <summary>
    ''' A new contact starts with the logged-in user as contact staff and today's date, and callers
    ''' may overwrite both.
    ''' </summary>
    Public Sub New()
        ContactStaffAppUser = AppUser.LoggedInUser
        ContactDate = Tormevo.Model.TormevoDate.Today
    End Sub
#Region " Custom Properties "

#Region " TVVideoViewing "

    Private m_lkTVVideoViewingID As Integer
    Private m_TVVideoViewing As Lookup.TVVideoViewing
    <DataMember()> _
    Public Property lkTVVideoViewingID As Integer
        Get
            Return m_lkTVVideoViewingID
        End Get
        Set(ByVal value As Integer)
            ' Changing the ID drops the cached lookup so the getter resolves it again, while
            ' setting the same ID keeps the cache.
            If m_lkTVVideoViewingID <> value Then m_TVVideoViewing = Nothing
            m_lkTVVideoViewingID = value
        End Set
    End Property
    Public Property TVVideoViewing As Lookup.TVVideoViewing
        Get
            ' Comparing an Integer with Nothing compares it with 0, so an ID of 0 yields Nothing.
            ' Single throws if the configuration has no entry with the ID, or more than one.
            If lkTVVideoViewingID <> Nothing AndAlso m_TVVideoViewing Is Nothing Then
                m_TVVideoViewing = Configuration.Current.TVVideoViewing.Where(Function(x) x.ID = Me.lkTVVideoViewingID).Single
            End If
            Return m_TVVideoViewing
        End Get
        Set(ByVal value As Lookup.TVVideoViewing)
            ' Setting Nothing clears only the cached object and leaves the ID, so the next get
            ' resolves the old ID again.
            m_TVVideoViewing = value
            If Not m_TVVideoViewing Is Nothing Then
                m_lkTVVideoViewingID = m_TVVideoViewing.ID
            End If
        End Set
    End Property

#End Region

    Private m_lkPhysicalActivityID As Integer
    Private m_PhysicalActivity As Lookup.PhysicalActivity
    <DataMember()> _
    Public Property lkPhysicalActivityID As Integer
        Get
            Return m_lkPhysicalActivityID
        End Get
        Set(ByVal value As Integer)
            ' Same rule as the TVVideoViewing ID: a changed ID drops the cached lookup.
            If m_lkPhysicalActivityID <> value Then m_PhysicalActivity = Nothing
            m_lkPhysicalActivityID = value
        End Set
    End Property
    Public Property PhysicalActivity As Lookup.PhysicalActivity
        Get
            ' An ID of 0 gives Nothing. Single throws when the ID is missing from the
            ' configuration or appears twice.
            If lkPhysicalActivityID <> Nothing AndAlso m_PhysicalActivity Is Nothing Then
                m_PhysicalActivity = Configuration.Current.PhysicalActivity.Where(Function(x) x.ID = Me.lkPhysicalActivityID).Single
            End If
            Return m_PhysicalActivity
        End Get
        Set(ByVal value As Lookup.PhysicalActivity)
            ' Setting Nothing keeps the ID, so the next get brings the same lookup back.
            m_PhysicalActivity = value
            If Not m_PhysicalActivity Is Nothing Then
                m_lkPhysicalActivityID = m_PhysicalActivity.ID
            End If
        End Set
    End Property
#End Region

#Region " Child Social Contact Properties "

    Private m_Child As Child
    Public Property Child As Child
        Get
            ' For a saved contact (ID not 0) with a positive ChildID, every get fetches the child
            ' from Cache again and replaces any object set directly. Otherwise it returns whatever
            ' was last set, which may be Nothing.
            If ID <> 0 AndAlso m_ChildID > 0 Then
                m_Child = Cache.Retrieve(Of Child)(ChildID)
            End If
            Return m_Child
        End Get
        Set(ByVal value As Child)
            ' Setting a child also sets ChildID, and setting Nothing leaves ChildID unchanged.
            m_Child = value
            If m_Child IsNot Nothing Then
                m_ChildID = m_Child.ID
            End If
        End Set
    End Property

    Private m_ChildID As Integer
    <DataMember()> _
    Public Property ChildID As Integer
        Get
            Return m_ChildID
        End Get
        Set(ByVal value As Integer)
            ' Changing the ID does not clear m_Child, so an unsaved contact still returns the
            ' object set earlier.
            m_ChildID = value
        End Set
    End Property


    Private m_IsParticipantInDayCare As Boolean? = Nothing
    <DataMember()> _
    Public Property IsParticipantInDayCare As Boolean?
        Get
            Return m_IsParticipantInDayCare
        End Get
        Set(ByVal value As Boolean?)
            m_IsParticipantInDayCare = value
        End Set
    End Property

    Private m_WasMotherWICEligibleButDidNotParticipate As Boolean? = Nothing
    <DataMember()> _
    Public Property WasMotherWICEligibleButDidNotParticipate As Boolean?
        Get
            Return m_WasMotherWICEligibleButDidNotParticipate
        End Get
        Set(ByVal value As Boolean?)
            m_WasMotherWICEligibleButDidNotParticipate = value
        End Set
    End Property

    Private m_DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy As Boolean? = Nothing
    <DataMember()> _
    Public Property DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy As Boolean?
        Get
            Return m_DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy
        End Get
        Set(ByVal value As Boolean?)
            m_DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy = value
        End Set
    End Property


    Private m_WasMotherWICParticipantDuringPregnancy As Boolean? = Nothing
    <DataMember()> _
    Public Property WasMotherWICParticipantDuringPregnancy As Boolean?
        Get
            Return m_WasMotherWICParticipantDuringPregnancy
        End Get
        Set(ByVal value As Boolean?)
            m_WasMotherWICParticipantDuringPregnancy = value
        End Set
    End Property


    ''' <summary>
    ''' Gives True only when the child's pregnancy outcome names a woman in the child's family and
    ''' the child reports that she took part in WIC during that pregnancy. Reading this property can
    ''' overwrite both stored WIC answers. It needs a non-null Child.
    ''' </summary>
    Public ReadOnly Property IsDyadEstablished() As Boolean
        Get

            ' Reading Child first is what fills m_Child, which the later lines use directly.
            ' The mother is the woman of the family whose pregnancy the outcome records.
            If (Me.Child.PregnancyOutcome IsNot Nothing) Then
                ' If the outcome has no Pregnancy, MotherID becomes 0 and no exception is thrown.
                Dim MotherID As Integer = If(m_Child.PregnancyOutcome.Pregnancy?.WomanID, 0)
                ' SingleOrDefault gives Nothing when no woman matches, which makes the result
                ' False. It throws if two women in the family share the ID.
                Dim Mother As Woman = m_Child.Family.AllIndividuals.Where(Function(_Individual) _Individual.IsWoman AndAlso _Individual.ID = MotherID).Select(Function(_Individual) DirectCast(_Individual, Woman)).SingleOrDefault
                If Mother Is Nothing Then
                    Return False
                Else
                    If (Me.m_Child.PregnancyOutcome.PregnancyID.HasValue) Then
                        Dim result As Boolean = Me.m_Child.FindWhetherMotherWasWicParticipantDuringPregnancy(Mother.ID, Me.m_Child.PregnancyOutcome.PregnancyID.Value)

                        ' A True result records the mother as a participant and not merely
                        ' eligible. A False result leaves both stored answers as they were.
                        If (result = True) Then
                            m_WasMotherWICEligibleButDidNotParticipate = False
                            m_WasMotherWICParticipantDuringPregnancy = result
                        End If

                        Return result
                    Else
                        If (Me.m_WasMotherWICEligibleButDidNotParticipate.HasValue = False) Then
                            m_WasMotherWICEligibleButDidNotParticipate = Nothing
                        End If

                        ' With no PregnancyID, participation cannot be checked, so the dyad counts
                        ' as not established.
                        Return False
                    End If

                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Any non-null homeless status on the family counts, whatever it holds. Child and its Family
    ''' must both be set.
    ''' </summary>
    Public ReadOnly Property IsChildHomeLess() As Boolean
        Get

            If (Me.Child.Family.HomelessStatus IsNot Nothing) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsChildMigrant() As Boolean
        Get

            ' Same test as homelessness, applied to the family's migrant status.
            If (Me.Child.Family.MigrantStatus IsNot Nothing) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsChildInFosterCare() As Boolean
        Get

            If (Me.Child.IsFosterChild) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The loop assumes the service has added one ID per scanned document, in the same order as
    ''' ScannedDocuments. A shorter list throws. The returned value becomes this contact's ID.
    ''' </summary>
    Public Sub SaveChildSocialContact()

        Dim ListOfScanDocumentID As New List(Of Integer)
        Me.ID = DataServicesFactory.GetCertificationDataService().AddOrUpdateSocialContact(Me, ChildID, ListOfScanDocumentID)

        For i = 0 To Me.ScannedDocuments.Count - 1

            Me.ScannedDocuments(i).ID = ListOfScanDocumentID(i)
        Next
    End Sub

    ''' <summary>
    ''' Copies this record onto ChildSocialContactObj. The child is carried as ChildID only, and
    ''' scanned documents are added to the target's list rather than replacing it.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef ChildSocialContactObj As Model.ChildSocialContact)


        With ChildSocialContactObj
            .ID = Me.ID
            .ContactDate = Me.ContactDate
            ' The staff and audit fields are copied as IDs, not as user objects.
            .ContactStaffAppUserID = ContactStaffAppUserID
            .IsLockedAfterCertification = Me.IsLockedAfterCertification


            .CreatedByAppUserID = CreatedByAppUserID
            .CreatedDate = CreatedDate
            .LastModifiedByAppUserID = LastModifiedByAppUserID
            .LastModifiedDate = LastModifiedDate


            .ChildID = ChildID

            .IsParticipantInDayCare = Me.IsParticipantInDayCare
            .DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy = Me.DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy
            ' These go through the lookup getters, so the target's IDs are set from the resolved
            ' objects. The IDs are then copied as well, so a source ID of 0 clears the target's
            ' selection.
            .TVVideoViewing = Me.TVVideoViewing
            .PhysicalActivity = Me.PhysicalActivity
            .lkTVVideoViewingID = Me.lkTVVideoViewingID
            .lkPhysicalActivityID = Me.lkPhysicalActivityID
            .WasMotherWICEligibleButDidNotParticipate = Me.WasMotherWICEligibleButDidNotParticipate
            .WasMotherWICParticipantDuringPregnancy = Me.WasMotherWICParticipantDuringPregnancy
            ' The check reads the target's lock flag, which was just set from this record, so
            ' comment thread IDs are copied only when this record is not locked after
            ' certification.
            If Not ChildSocialContactObj.IsLockedAfterCertification Then

                .WICStaffEcoSocialDataRelatedCommentThreadID = Me.WICStaffEcoSocialDataRelatedCommentThreadID
                .EcoSocialAssessmentCommentThreadID = Me.EcoSocialAssessmentCommentThreadID
            End If

            .IsCaretakerLimitedInAbilityToFeed = Me.IsCaretakerLimitedInAbilityToFeed
            .IsMaternalIntellectualDisability = Me.IsMaternalIntellectualDisability
            .IsParentGaurdianLimitedInAbilityToFeed = Me.IsParentGaurdianLimitedInAbilityToFeed
            .IsParticipantAbused = Me.IsParticipantAbused
            .IsParticipantLimitedInAbilityToFeed = Me.IsParticipantLimitedInAbilityToFeed

            If (Not Me.ScannedDocuments Is Nothing) Then
                ' Each document must be a ContactScannedDocument, or the cast throws. Documents the
                ' target already holds are not added twice.
                For Each scandocument As Tormevo.Model.ContactScannedDocument In Me.ScannedDocuments
                    If Not .ScannedDocuments.Contains(scandocument) Then
                        .ScannedDocuments.Add(scandocument)
                    End If
                Next
            End If

        End With
    End Sub

#End Region

End Class
