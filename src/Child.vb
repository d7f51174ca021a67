' Models a child participant on top of Individual, with gender kept as a one-letter string, a WIC
' category derived from age, a lazily created list of scanned documents and a pregnancy outcome
' resolved on demand. The PregnancyOutcome getter is the hub for the outcome. It reads through the
' cache when an outcome ID is known and otherwise asks the family data service by this child's ID.
' Every non-null result is linked back to this child and stored in Application.PregnancyOutcome.
' The remaining methods hand work to the certification or family data services and update
' in-memory links after the call returns.
Option Strict Off
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

<Serializable()>
<KnownType(GetType(Gender))>
<KnownType(GetType(WicCategory))>
<DataContract()>
Public Class Child
    Inherits Individual
    Public Overridable Property ChildAnthropometricContacts As List(Of ChildAnthropometricContact)
    <DataMember()>
    Public Property GenderValue As String

    Public Property Gender As Gender
        Get
            ' Any stored value other than exactly "M", including Nothing or "m", reads as F, so
            ' reading and writing back normalises GenderValue to "M" or "F".
            Return If(GenderValue = "M", Model.Gender.M, Model.Gender.F)
        End Get
        Set(value As Gender)
            GenderValue = If(value = Model.Gender.M, "M", "F")
        End Set
    End Property

    Public ReadOnly Property WicCategory As WicCategory
        Get
            Dim daysInYearToDetermineInfantWicCategory As Integer = Age.GetDaysInYearToDetermineInfantWicCategory(DateOfBirth)
            ' The child is an infant while the days from birth to now are below the threshold that
            ' Age returns for this birth date; from that day on the child is category C.
            If DateDiff(DateInterval.Day, Me.DateOfBirth, TormevoDateTime.Now) < daysInYearToDetermineInfantWicCategory Then
                Return Model.WicCategory.I
            Else
                Return Model.WicCategory.C
            End If
        End Get
    End Property

    Public Function WicCategoryForDateReference(dateReference As Date) As WicCategory
        Dim cat As WicCategory
        ' Same infant test as WicCategory, but measured against the given date instead of now:
        ' the first year's length counts whatever today's date is.
        Dim daysInYearToDetermineInfantWicCategory As Integer = CInt(DateDiff(DateInterval.Day, DateOfBirth, DateOfBirth.AddYears(1)))
        If DateDiff(DateInterval.Day, Me.DateOfBirth, dateReference) < daysInYearToDetermineInfantWicCategory Then
            cat = Model.WicCategory.I
        ElseIf DateDiff(DateInterval.Day, Me.DateOfBirth, dateReference) < 1826 Then
            cat = Model.WicCategory.C
        End If
        Return cat
    End Function

    Private m_ScannedDocuments As List(Of ChildScannedDocument)
    <DataMember()>
    Public Property ScannedDocuments() As IList(Of ChildScannedDocument)
        Get
            ' The list is created on first read so callers never see Nothing;
            ' RemoveScannedDocument relies on this before touching the field.
            If (m_ScannedDocuments Is Nothing) Then
                m_ScannedDocuments = New List(Of ChildScannedDocument)()
            End If
            Return m_ScannedDocuments
        End Get
        Private Set(value As IList(Of ChildScannedDocument))
            ' A copy of the incoming list is stored, so later changes to the caller's list are not
            ' seen; Nothing becomes an empty list.
            If (value IsNot Nothing) Then
                m_ScannedDocuments = value.ToList()
            Else
                m_ScannedDocuments = New List(Of ChildScannedDocument)()
            End If
        End Set
    End Property

    <XmlIgnore()>
    Private m_PregnancyOutcome As PregnancyOutcome
    <XmlIgnore()>
    Private m_PregnancyOutcomeID As Integer?
    Public Property PregnancyOutcome As PregnancyOutcome
        Get
            ' This runs on every read, not only the first. A known ID goes through the cache;
            ' otherwise the family service is asked by this child's ID each time until it returns
            ' an outcome.
            If m_PregnancyOutcomeID.HasValue AndAlso m_PregnancyOutcomeID > 0 Then
                ' The id has been set, resolve it from cache
                m_PregnancyOutcome = Cache.Retrieve(Of PregnancyOutcome)(m_PregnancyOutcomeID.Value)
            Else
                Dim dataSvc = DataServicesFactory.GetFamilyDataservice()
                m_PregnancyOutcome = dataSvc.GetPregnancyOutcome(ID)

                If Not m_PregnancyOutcome Is Nothing Then
                    m_PregnancyOutcomeID = m_PregnancyOutcome.ID
                End If
            End If

            ' Each non-null read points the outcome's Child back at this object and overwrites the
            ' shared Application.PregnancyOutcome, so merely reading this property changes that
            ' shared value.
            If Not m_PregnancyOutcome Is Nothing Then
                m_PregnancyOutcome.Child = Me
                Application.PregnancyOutcome = m_PregnancyOutcome
            End If
            Return m_PregnancyOutcome
        End Get
        Set(value As PregnancyOutcome)
            m_PregnancyOutcome = value
            ' An outcome without a positive ID clears the stored ID, so the next read queries the
            ' family service by child ID instead of returning the assigned object. An outcome with
            ' an ID is replaced on the next read by whatever the cache returns for that ID.
            If Not m_PregnancyOutcome Is Nothing AndAlso m_PregnancyOutcome.ID > 0 Then
                ' If the PregnancyOutcome object has an ID, update the PregnancyOutcomeID
                m_PregnancyOutcomeID = m_PregnancyOutcome.ID
            Else
                m_PregnancyOutcomeID = Nothing
            End If
        End Set
    End Property

    Public ReadOnly Property CanBeAutoDYADLinked As Boolean
        Get
            'The matching PO must be outside of the WIC Participation Category Date Range
            If Not PregnancyOutcome Is Nothing Then
                ' Each reference to PregnancyOutcome here runs the full getter lookup again; a
                ' child with no outcome found counts as linkable.
                If Not PregnancyOutcome.CanBeAutoDYADLinked Then
                    Return False
                End If
            End If

            Return True
        End Get
    End Property

    Public ReadOnly Property WeeksOfGestation As Integer
        Get
            ' Returns 0 both when no outcome is found and when the outcome has no gestation weeks
            ' recorded.
            If Not PregnancyOutcome Is Nothing Then
                If PregnancyOutcome.WeeksGestation.HasValue Then
                    Return PregnancyOutcome.WeeksGestation.Value
                End If
            End If
            Return 0
        End Get
    End Property

    Public Overrides ReadOnly Property IsCategorilyEligible() As Boolean
        Get
            ' True only while today is strictly before the fifth birthday; on the birthday itself
            ' the difference is 0, so the result is False.
            Return DateDiff(DateInterval.Day, TormevoDate.Today.Date, DateOfBirth.AddYears(5)) > 0
        End Get
    End Property

    Public Sub CopyValuesTo(ByRef ChildObj As Child)
        ' ByRef lets a Nothing target be replaced by a new Child, which the caller receives back.
        If ChildObj Is Nothing Then ChildObj = New Child
        With ChildObj
            .ID = Me.ID
            .AliasName = Me.AliasName
            .CommentThreadID = Me.CommentThreadID
            .CreatedByAppUserID = Me.CreatedByAppUserID
            .CreatedByAppUser = Me.CreatedByAppUser
            .CreatedByUser = Me.CreatedByUser
            .CreatedDate = Me.CreatedDate
            .DateOfBirth = Me.DateOfBirth
            .DeceasedDate = Me.DeceasedDate
            .EthnicityID = Me.EthnicityID
            .Ethnicity = Me.Ethnicity
            .FamilyID = Me.FamilyID
            .FirstName = Me.FirstName
            .FosterCareEntryDate = Me.FosterCareEntryDate
            .FosterIncomeContact = Me.FosterIncomeContact
            ' The copy goes through the Gender property, so a source GenderValue other than "M"
            ' arrives as "F" on the copy.
            .Gender = Me.Gender
            ' A new list is built here and for ScannedDocuments below, but both hold the same
            ' element instances as the source.
            .IndividualRaces = New List(Of IndividualRace)(Me.IndividualRaces.Select(Function(_IR) _IR))
            .InitialApplicationDate = Me.InitialApplicationDate
            .InitialContactDate = Me.InitialContactDate
            .IsDisqualified = Me.IsDisqualified
            .IsFosterChild = Me.IsFosterChild
            .IsImmunizationConsent = Me.IsImmunizationConsent
            .IsOnlineApplicant = Me.IsOnlineApplicant
            .IsPhysicalPresence = Me.IsPhysicalPresence
            .IsRaceObserved = Me.IsRaceObserved
            .LastModifiedByAppUserID = Me.LastModifiedByAppUserID
            .LastModifiedByAppUser = Me.LastModifiedByAppUser
            .LastModifiedByUser = Me.LastModifiedByUser
            .LastModifiedDate = Me.LastModifiedDate
            .LastName = Me.LastName
            .lkProofOfFosterCareID = Me.lkProofOfFosterCareID
            .lkSpecialNeedID = Me.lkSpecialNeedID
            .MedicaidNumber = Me.MedicaidNumber
            .MiddleName = Me.MiddleName
            .OnlineApplicantStatusID = Me.OnlineApplicantStatusID
            .OnlineApplicantStatus = Me.OnlineApplicantStatus
            .ParticipantID = Me.ParticipantID
            .PhysicalPresencelkExceptionReasonID = Me.PhysicalPresencelkExceptionReasonID
            .PhysicalPresenceExReason = Me.PhysicalPresenceExReason
            ' Reading this runs the PregnancyOutcome getter, which may call the data service and
            ' updates Application.PregnancyOutcome.
            .PregnancyOutcome = Me.PregnancyOutcome
            .ProofOfFosterCare = Me.ProofOfFosterCare
            .ScannedDocuments = New List(Of ChildScannedDocument)(Me.ScannedDocuments.Select(Function(_CS) _CS))
            .SSNE = Me.SSNE
            .Suffix = Me.Suffix
            .SpecialNeed = Me.SpecialNeed
        End With
    End Sub

    Public Overridable Sub AddScannedDocument(scannedDoc As ChildScannedDocument)
        ' The back-reference is set before adding; a Nothing document throws here.
        scannedDoc.Child = Me
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(scannedDoc As ChildScannedDocument)
        ' Reading ScannedDocuments first guarantees that m_ScannedDocuments exists before Remove
        ' is called on the field.
        If scannedDoc Is Nothing OrElse Not ScannedDocuments.Contains(scannedDoc) Then
            Return
        End If
        m_ScannedDocuments.Remove(scannedDoc)
    End Sub

    Public Function AddOrUpdateAnthropometricContact(Contact As ChildAnthropometricContact) As Integer
        Dim newDocIDs As New List(Of Integer)
        Dim svc = DataServicesFactory.GetCertificationDataService
        ' The service fills newDocIDs with IDs for newly stored documents, and these are copied
        ' onto Contact.ScannedDocuments by position. There must be at least one ID per document,
        ' in the same order, or indexing throws ArgumentOutOfRangeException.
        Dim ContactID As Integer = svc.AddOrUpdateAnthropometricContact(ID, Contact, newDocIDs)
        If newDocIDs.Count > 0 Then
            For i As Integer = 0 To Contact.ScannedDocuments.Count - 1
                Contact.ScannedDocuments(i).ID = newDocIDs(i)
            Next
        End If
        Return ContactID
    End Function

    Public Function GetAnthropometricContactHistory() As List(Of ChildAnthropometricContactHistoryItem)
        Dim dataSvc = DataServicesFactory.GetCertificationDataService()
        Dim contactList = dataSvc.GetAnthropometricContactHistoryForChild(ID)
        ' Each history item's contact is pointed back at this child, which requires every item to
        ' have a non-null Contact.
        For Each item In contactList
            item.Contact.Child = Me
        Next
        Return contactList
    End Function

    Public Sub RemoveAnthropometricContact(ID As Integer)
        Dim svc = DataServicesFactory.GetCertificationDataService
        svc.RemoveAnthropometricContact(ID)
    End Sub

    Public Sub DeleteBloodworkContact(ID As Integer)
        Dim svc = DataServicesFactory.GetCertificationDataService
        svc.DeleteBloodworkContact(ID)
    End Sub

    Public Sub DeleteLeadTestContact(ID As Integer)
        Dim svc = DataServicesFactory.GetCertificationDataService
        svc.DeleteLeadTestContact(ID)
    End Sub

    Public Function UpdateChild() As Boolean
        Dim dataSvc = DataServicesFactory.GetFamilyDataservice()
        ' Saves this child under its FamilyID and passes on the service's Boolean result.
        Return dataSvc.UpdateChild(Me, FamilyID)
    End Function

    Public Sub LinkPregnancyOutcome(PregnancyOutcomeObj As PregnancyOutcome)
        Dim dataSvc = DataServicesFactory.GetFamilyDataservice()
        ' The link is persisted before the in-memory fields change, so if the service call throws,
        ' this object is left as it was. Storing the ID makes later reads resolve through the
        ' cache.
        dataSvc.LinkPregnancyOutcomeForChild(ID, PregnancyOutcomeObj.ID)
        PregnancyOutcomeObj.ChildID = Me.ID
        m_PregnancyOutcome = PregnancyOutcomeObj
        m_PregnancyOutcomeID = PregnancyOutcomeObj.ID
    End Sub

    Public Sub UnlinkPregnancyOutcome(PregnancyOutcomeObj As PregnancyOutcome)
        Dim dataSvc = DataServicesFactory.GetFamilyDataservice()
        dataSvc.UnlinkPregnancyOutcomeForChild(ID, PregnancyOutcomeObj.ID)
        ' Clearing both fields makes the next read ask the family service by child ID again.
        m_PregnancyOutcome = Nothing
        m_PregnancyOutcomeID = Nothing
    End Sub

    Public Function FindWhetherMotherWasWicParticipantDuringPregnancy(WomanID As Integer, ChildPregnancyID As Integer) As Boolean
        Dim svc = DataServicesFactory.GetCertificationDataService()
        Return svc.FindWhetherMotherWasWicParticipantDuringPregnancy(WomanID, ChildPregnancyID)
    End Function

    Public Sub UpdatePregnancyOutcomeGestationalAge(PregnancyOutcomeID As Integer, WeeksGestation As Integer?)
        Dim dataSvc = DataServicesFactory.GetFamilyDataservice()
        dataSvc.UpdatePregnancyOutcomeGestationalAge(PregnancyOutcomeID, WeeksGestation)
    End Sub

    Public Shared Function LoadChild(ID As Integer) As Child
        Dim dataSvc = DataServicesFactory.GetFamilyDataservice()
        ' Returns whatever the family service loads for the ID; nothing is cached here.
        Return dataSvc.GetChild(ID)
    End Function

End Class
