Option Strict On
Option Explicit On

Imports System.Runtime.Serialization
Imports System.Collections.Generic

<DataContract()> _
Partial Public Class RiskContact
    Inherits Contact

#Region " Fields & Construction "

    Private _IndividualID As Integer
    <DataMember()> _
     Public Property IndividualID() As Integer
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer)
            _IndividualID = value
        End Set
    End Property

    Public Property Individual() As Individual
        Get
            If Me.IndividualID <> 0 Then
                If m_Individual Is Nothing Then
                    m_Individual = DataServicesFactory.GetFamilyDataservice().GetIndividual(Me.IndividualID)
                Else
                    If m_Individual.IsWoman Then
                        m_Individual = Cache.Retrieve(Of Woman)(Me.IndividualID)
                    Else
                        m_Individual = Cache.Retrieve(Of Child)(Me.IndividualID)
                    End If
                End If
            End If
            Return m_Individual
        End Get
        Set(ByVal value As Individual)
            m_Individual = value
            If value IsNot Nothing Then
                Me.IndividualID = value.ID
            End If
        End Set
    End Property
    Private m_Individual As Individual

    ''' <summary>
    ''' Property to check/set whether the individual is eligible for assignment of this risk Contact
    ''' </summary>
    <DataMember()> _
    Public Property IsEligible() As Boolean
        Get
            ' Every read replaces the stored value with the result of CheckEligiblity, which
            ' returns True. A value assigned through the setter never survives a read.
            m_IsEligible = CheckEligiblity()
            Return m_IsEligible
        End Get
        Set(ByVal value As Boolean)
            m_IsEligible = value
        End Set
    End Property
    Private m_IsEligible As Boolean

    ''' <summary>
    ''' Collection of lists of riskfactor ids; to show the risk contact details
    ''' </summary>
    <DataMember()> _
    Public Property RiskContactDetails() As List(Of RiskContactDetail)
        Get
            Return m_RiskContactDetails
        End Get
        Set(ByVal value As List(Of RiskContactDetail))
            m_RiskContactDetails = value
        End Set
    End Property
    ''' <summary>
    ''' Starts empty rather than Nothing, so Add and Contains work on a new contact.
    ''' </summary>
    Private m_RiskContactDetails As New List(Of RiskContactDetail)

    ''' <summary>
    ''' Collection of Risk Contact DetailIDs to be removed, so that it can use the collection to delete if necessary
    ''' </summary>	
    Private m_RemovedRiskContactDetails As New List(Of Integer)

#End Region

#Region " Exposed Functions/Properties "

    ''' <summary>
    ''' Function to add risk Contact detail
    ''' </summary>
    ''' <param name="RiskContactDetail"></param>
    Public Sub AddRiskContactDetail(ByVal RiskContactDetail As RiskContactDetail)
        Me.RiskContactDetails.Add(RiskContactDetail)
        ' Stamps the detail with the contact's ID as it is now. For an unsaved contact,
        ' SaveRiskContact stamps it again once the ID is known.
        RiskContactDetail.RiskContactID = Me.ID
    End Sub

    ''' <summary>
    ''' Function to remove risk Contact detail
    ''' </summary>
    ''' <param name="RiskContactDetail"></param>
    Public Sub RemoveRiskContactDetail(ByVal RiskContactDetail As RiskContactDetail)
        ' Only details already in the list are removed and recorded. Nothing and unknown details
        ' are ignored.
        If Not RiskContactDetail Is Nothing Then
            If Me.m_RiskContactDetails.Contains(RiskContactDetail) Then
                Me.m_RiskContactDetails.Remove(RiskContactDetail)

                'Add the removed risk detailID to the removed collection for deleting it later
                If Me.m_RemovedRiskContactDetails Is Nothing Then
                    Me.m_RemovedRiskContactDetails = New List(Of Integer)
                End If
                ' Each detail ID is recorded once, even if the same detail is removed more than
                ' once.
                If Not Me.m_RemovedRiskContactDetails.Contains(RiskContactDetail.ID) Then
                    Me.m_RemovedRiskContactDetails.Add(RiskContactDetail.ID)
                End If
            End If
        End If
    End Sub

    Public Sub SaveRiskContact()
        'AddingRiskContactDetailIDs will be appended by the newly added RiskContactDetailIDs' 
        'RemovedRiskContactDetailIDs will be appended by the deleted RiskContactDetailIDs' 
        'This values will be updated to the ScannedDocument object in Data service layer
        Dim AddingRiskContactDetailIDs As New List(Of Integer)
        Dim RemovedRiskContactDetailIDs As New List(Of Integer)
        ' Me.Individual must not be Nothing here. The data service fills both ID lists.
        Me.ID = DataServicesFactory.GetCertificationDataService().AddOrUpdateRiskContact(Me, Me.Individual.ID, AddingRiskContactDetailIDs, RemovedRiskContactDetailIDs)
        If AddingRiskContactDetailIDs.Count > 0 Then
            ' New IDs are matched, in order, to the details that have no ID yet.
            Dim NewIndex As Integer = 0
            For i As Integer = 0 To RiskContactDetails.Count - 1
                RiskContactDetails(i).RiskContactID = Me.ID
                If RiskContactDetails(i).ID = 0 AndAlso NewIndex < AddingRiskContactDetailIDs.Count Then
                    RiskContactDetails(i).ID = AddingRiskContactDetailIDs(NewIndex)
                    NewIndex += 1
                End If
            Next
        End If
        If RemovedRiskContactDetailIDs.Count > 0 Then
            For Each RemovedID As Integer In RemovedRiskContactDetailIDs
                m_RemovedRiskContactDetails.Remove(RemovedID)
            Next
        End If
    End Sub

    Public Shared Function GetAvailableRiskCode(ByVal WICCategoryCodeID As Integer, ByVal IndividualID As Integer, ByVal DateOfBirth As Date) As List(Of RiskFactor)
        Dim AgeInMonths As Integer
        Dim AgeInYears As Integer
        Dim CurAge As New Age(DateOfBirth, TormevoDate.Today.Date)
        AgeInYears = CurAge.AgeInYears
        AgeInMonths = CurAge.FoodAgeInMonths
        ' Matching uses FoodAgeInMonths, and both age bounds are inclusive. For example, 18 months
        ' matches a range of 12 to 24. Factors with assignment type 1 are never offered. Every
        ' factor that reaches the last two tests must have a RiskCode, because "And" evaluates
        ' both sides.
        Return (From _Item In RiskFactor.RiskFactors Where _Item.WICCategoryID = WICCategoryCodeID AndAlso _
                   _Item.RiskAgeCategory.HighValue >= AgeInMonths AndAlso _Item.RiskAgeCategory.LowValue <= AgeInMonths AndAlso _
                   _Item.RiskCode.IsActive And _Item.RiskFactorAssignmentTypeID <> 1 Select _Item).ToList
    End Function

    Public Shared Function RefreshRiskContactDetailsList(ByVal RiskContactID As Integer) As RiskContact
        Return DataServicesFactory.GetCertificationDataService().GetRiskContactByID(RiskContactID)
    End Function

    Public Shared Function GetAllRiskContacts(ByVal IndividualID As Integer) As IList(Of RiskContact)
        Return DataServicesFactory.GetCertificationDataService().GetAllRiskContacts(Individualid)
    End Function

    Public Shared Function GetRiskContactHistory(ByVal IndividualID As Integer) As List(Of Tuple(Of RiskContact, Date, Date, Integer))
        Return DataServicesFactory.GetCertificationDataService().GetRiskContactHistory(Individualid)
    End Function
    Public Shared Function GetAssignedRiskContactDetails(ByVal IndividualID As Integer) As List(Of RiskContactDetail)
        Return DataServicesFactory.GetCertificationDataService().GetAssignedRiskContactDetails(IndividualId).ToList
    End Function

    ''' <summary>
    ''' Gets the default riskfactor based on wic category and age
    ''' </summary>
    ''' <param name="WiCCategoryCodeID"></param>
    ''' <param name="DateOfBirth"></param>
    Public Shared Function GetDefaultRiskFactor(ByVal WiCCategoryCodeID As Integer, ByVal DateOfBirth As Date) As RiskFactor
        Dim AgeInMonths, AgeInYears As Integer
        Dim CurAge As New Age(DateOfBirth, TormevoDate.Today.Date)
        AgeInYears = CurAge.AgeInYears
        ' This uses AgeInMonths, not the FoodAgeInMonths used in GetAvailableRiskCode, so the two
        ' can pick different age ranges for the same birth date.
        AgeInMonths = CurAge.AgeInMonths
        ' "Not LowValue > AgeInMonths" is an inclusive lower bound. When ranges overlap, the first
        ' match in RiskFactorDefaults order wins. Returns Nothing when none match.
        Return (From _Item In RiskFactorDefault.RiskFactorDefaults Where _Item.WICCategoryID = WiCCategoryCodeID _
        AndAlso _Item.RiskAgeCategory.HighValue >= AgeInMonths AndAlso Not _Item.RiskAgeCategory.LowValue > AgeInMonths _
        Select _Item.RiskFactor).FirstOrDefault
    End Function

    ''' <summary>
    ''' Gets the presumptive eligibility riskfactor
    ''' </summary>
    Public Shared Function GetPresumptiveRiskFactor() As RiskFactor
        ' Matches on Code alone, so a factor with any SubCode qualifies. Returns Nothing if none
        ' exists.
        Return (From _Item In RiskFactor.RiskFactors Where _Item.RiskCode.Code = "503" Select _Item).FirstOrDefault
    End Function

    Private Function CheckEligiblity() As Boolean
        Return True
    End Function

    'Pull  RiskContactHistory for CarePlan functionality
    Public Shared Function GetRiskContactHistoryForCarePlan(ByVal Individual As Individual) As List(Of RiskContact)
#Region "Variable Declaration and Assignment"

        ' Individual must not be Nothing.
        Dim RCHistory As List(Of Tuple(Of RiskContact, Date, Date, Integer)) = GetRiskContactHistory(Individual.ID)
        Dim RCList As List(Of RiskContact) = GetAllRiskContacts(Individual.ID).ToList
        Dim RCHistoryForCarePlan As New List(Of RiskContact)

#End Region

        ' With no contacts at all, an empty list is returned.
        If RCList.Any Then
            If RCHistory IsNot Nothing Then

                Dim NewCertStart As Date = Nothing
                Dim NewCertEnd As Date = Nothing

                'Is the RC within a current cert? add RC WHERE RC.ID=Individual.ActiveCert.RC.ID
                If Individual.ActiveCertification IsNot Nothing Then
                    NewCertStart = Individual.ActiveCertification.StartDate
                    NewCertEnd = Individual.ActiveCertification.EndDate
                    ' First throws if the active certification's RiskContactID is not among this
                    ' individual's contacts.
                    RCHistoryForCarePlan.Add(RCList.Where(Function(x) x.ID = Individual.ActiveCertification.RiskContactID.GetValueOrDefault()).First)
                Else
                    'Get last RC -> Get the associated CertID -> GetCertWhere ID=CertID and Get it's StartDate & EndDate
                    Dim LastRC = RCHistory.OrderBy(Function(y) y.Item2).Last
                    NewCertStart = LastRC.Item2
                    NewCertEnd = LastRC.Item3
                    RCHistoryForCarePlan.Add(RCList.Where(Function(x) x.ID = LastRC.Item1.ID).First)
                End If

                'store all the other RCs between the cert.start and cert.end into the RCHistoryList for care plan
                'do not duplicate a RC within the cert if it was already added to the list.
                Dim AdditionalRootList = RCList.Where(Function(x) Not x.ID = RCHistoryForCarePlan.First.ID AndAlso
                                                          x.ContactDate >= NewCertStart AndAlso
                                                          x.ContactDate <= NewCertEnd).ToList

                If AdditionalRootList.Any Then
                    RCHistoryForCarePlan.AddRange(AdditionalRootList)
                End If

            Else ' The client does not have a cert, thus no RC History
                RCHistoryForCarePlan.AddRange(RCList)
            End If
            ' The final sort is by ContactDate, so the anchor contact is not necessarily first.
            RCHistoryForCarePlan = RCHistoryForCarePlan.OrderBy(Function(x) x.ContactDate).ToList
        End If

        Return RCHistoryForCarePlan
    End Function

#End Region

End Class
