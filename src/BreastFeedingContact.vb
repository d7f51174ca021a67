' Holds one breastfeeding contact for a woman or a child, with nullable lookup IDs, formula and
' diaper counts, and its list of complications, and wraps the certification data service for
' loading, saving and deleting these records. Each lookup property resolves its ID lazily against
' the lists in Configuration.Current and caches the result, and its setter writes the ID back, so
' the ID is the value that persists. The display properties turn stored values into Yes/No or
' amount text. The instance methods that touch complications act only once the contact has a
' nonzero ID, which Save assigns from the data service.
Imports Tormevo.DataServices

<System.Runtime.Serialization.DataContract()>
Public Class BreastFeedingContact
    Inherits Contact

#Region " Properties "

    <System.Runtime.Serialization.DataMember()>
    Public Property BreastFeedingFrequencyID As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property BreastFeedingStoppedReasonID As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property PregnancyOutcomeID As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property BreastFeedingStoppedAgeID As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property SupplementGivenAgeID As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property ChildID As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property WomanID As Integer?

    <System.Runtime.Serialization.DataMember()>
    Public Property FormulaAmountInOunces As Decimal?

    <System.Runtime.Serialization.DataMember()>
    Public Property IsBreastfeeding As Boolean
        Get
            Return m_IsBreastfeeding
        End Get
        Set(value As Boolean)
            m_IsBreastfeeding = value
        End Set
    End Property
    Private m_IsBreastfeeding As Boolean

    Public ReadOnly Property IsBreastfeedingDisplay As String
        Get
            Return If(IsBreastfeeding, "Yes", "No")
        End Get
    End Property

    ''' <summary>
    ''' Reads "No" both when no amount was recorded and when the amount is zero or negative, so it
    ''' cannot tell those cases apart; IsGivingFormula can.
    ''' </summary>
    Public ReadOnly Property IsGivingFormulaDisplay As String
        Get
            Return If(FormulaAmountInOunces.HasValue AndAlso FormulaAmountInOunces > 0, "Yes", "No")
        End Get
    End Property

    ''' <summary>
    ''' Has three states: Nothing when FormulaAmountInOunces is unset, otherwise True only for
    ''' amounts above zero, e.g. 0 gives False and 2.5 gives True.
    ''' </summary>
    Public ReadOnly Property IsGivingFormula As Boolean?
        Get
            Return If(FormulaAmountInOunces.HasValue, FormulaAmountInOunces > 0, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Math.Round on a Decimal rounds half to even, so 3.456 shows as "3.46 oz." and 2.125 as "2.12
    ''' oz."; unset or non-positive amounts give an empty string.
    ''' </summary>
    Public ReadOnly Property FormulaAmountDisplay As String
        Get
            Return If(FormulaAmountInOunces.HasValue AndAlso FormulaAmountInOunces.Value > 0, Math.Round(FormulaAmountInOunces.Value, 2).ToString & " oz.", String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' A null ID makes the comparison Nothing, which If treats as False, so no lookup runs and the
    ''' cached value, possibly Nothing, is returned. Single throws when no configured frequency, or
    ''' more than one, has the ID.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Property Frequency As Lookup.BreastFeedingFrequency
        Get
            ' Once cached, the object is not refreshed if BreastFeedingFrequencyID is later
            ' changed directly; only the setter keeps the two in step.
            If BreastFeedingFrequencyID > 0 AndAlso m_Frequency Is Nothing Then
                m_Frequency = (From x In Configuration.Current.BreastfeedingFrequencies
                        Where x.ID = BreastFeedingFrequencyID.Value).Single
            End If

            Return m_Frequency
        End Get
        Set(value As Lookup.BreastFeedingFrequency)
            ' Setting Nothing also clears the ID, so after any set Frequency and
            ' BreastFeedingFrequencyID agree.
            m_Frequency = value
            Me.BreastFeedingFrequencyID = If(m_Frequency Is Nothing, CType(Nothing, Integer?), m_Frequency.ID)
        End Set
    End Property
    Private m_Frequency As Lookup.BreastFeedingFrequency

    ''' <summary>
    ''' Uses the same lazy lookup as Frequency, against BreastFeedingStoppedAges; unlike Frequency
    ''' it carries no DataMember, so only BreastFeedingStoppedAgeID is serialized and the object is
    ''' rebuilt from it on first read.
    ''' </summary>
    Public Property BreastFeedingStoppedAge As Lookup.BreastFeedingStoppedAge
        Get
            If BreastFeedingStoppedAgeID > 0 AndAlso m_BreastFeedingStoppedAge Is Nothing Then
                m_BreastFeedingStoppedAge = (From x In Configuration.Current.BreastFeedingStoppedAges
                        Where x.ID = BreastFeedingStoppedAgeID).Single
            End If

            Return m_BreastFeedingStoppedAge
        End Get
        Set(value As Lookup.BreastFeedingStoppedAge)
            m_BreastFeedingStoppedAge = value
            Me.BreastFeedingStoppedAgeID = If(m_BreastFeedingStoppedAge Is Nothing, CType(Nothing, Integer?), m_BreastFeedingStoppedAge.ID)
        End Set
    End Property
    Private m_BreastFeedingStoppedAge As Lookup.BreastFeedingStoppedAge

    ''' <summary>
    ''' Resolved the same way from SupplementGivenAges; an ID of zero or below is treated as no
    ''' selection.
    ''' </summary>
    Public Property SupplementGivenAge As Lookup.SupplementGivenAge
        Get
            If SupplementGivenAgeID > 0 AndAlso m_SupplementGivenAge Is Nothing Then
                m_SupplementGivenAge = (From x In Configuration.Current.SupplementGivenAges
                        Where x.ID = SupplementGivenAgeID).Single
            End If

            Return m_SupplementGivenAge
        End Get
        Set(value As Lookup.SupplementGivenAge)
            m_SupplementGivenAge = value
            Me.SupplementGivenAgeID = If(m_SupplementGivenAge Is Nothing, CType(Nothing, Integer?), m_SupplementGivenAge.ID)
        End Set
    End Property
    Private m_SupplementGivenAge As Lookup.SupplementGivenAge

    ''' <summary>
    ''' Resolved from BreastfeedingStoppedReasons; the setter mirrors the chosen reason's ID into
    ''' BreastFeedingStoppedReasonID.
    ''' </summary>
    Public Property StoppedReason As Lookup.BreastFeedingStoppedReason
        Get
            If BreastFeedingStoppedReasonID > 0 AndAlso m_StoppedReason Is Nothing Then
                m_StoppedReason = (From x In Configuration.Current.BreastfeedingStoppedReasons
                        Where x.ID = BreastFeedingStoppedReasonID.Value).Single
            End If

            Return m_StoppedReason
        End Get
        Set(value As Lookup.BreastFeedingStoppedReason)
            m_StoppedReason = value
            Me.BreastFeedingStoppedReasonID = If(m_StoppedReason Is Nothing, CType(Nothing, Integer?), m_StoppedReason.ID)
        End Set
    End Property
    Private m_StoppedReason As Lookup.BreastFeedingStoppedReason

    ''' <summary>
    ''' Has three states: Nothing means not recorded, which stays distinct from False.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Property EverBreastfed As Boolean?
        Get
            Return m_EverBreastfed
        End Get
        Set(value As Boolean?)
            m_EverBreastfed = value
        End Set
    End Property
    Private m_EverBreastfed As Boolean? = Nothing

    <System.Runtime.Serialization.DataMember()>
    Public Property DataCollectionDate As DateTime?
        Get
            Return m_DataCollectionDate
        End Get
        Set(value As DateTime?)
            m_DataCollectionDate = value
        End Set
    End Property
    Private m_DataCollectionDate As DateTime?
    <System.Runtime.Serialization.DataMember()>
    Public Property NumberofWetDiapers As Integer?
        Get
            Return m_NumberofWetDiapers
        End Get
        Set(value As Integer?)
            m_NumberofWetDiapers = value
        End Set
    End Property
    Private m_NumberofWetDiapers As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Property NumberofStools As Integer?
        Get
            Return m_NumberofStools
        End Get
        Set(value As Integer?)
            m_NumberofStools = value
        End Set
    End Property
    Private m_NumberofStools As Integer?
    ''' <summary>
    ''' The getter replaces a Nothing list with a new empty one, so reads never return Nothing, even
    ''' after the setter is given Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Property BreastFeedingContactComplications As List(Of BreastFeedingContactComplication)
        Get
            If m_BreastFeedingContactComplications Is Nothing Then
                m_BreastFeedingContactComplications = New List(Of BreastFeedingContactComplication)
            End If
            Return m_BreastFeedingContactComplications
        End Get
        Set(value As List(Of BreastFeedingContactComplication))
            m_BreastFeedingContactComplications = value
        End Set
    End Property
    Private m_BreastFeedingContactComplications As List(Of BreastFeedingContactComplication)
#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Stores the link only when the contact already has a database ID; for an unsaved contact (ID
    ''' 0) no data service call is made, so the contact must be saved first.
    ''' </summary>
    Public Sub AddBreastFeedingContactComplication(ByVal bfComplicationID As Integer)
        Dim complication As New BreastFeedingContactComplication()
        If Me.ID <> 0 Then
            Dim dataService = DataServicesFactory.GetCertificationDataService
            complication = dataService.AddBreastfeedingContactComplication(Me.ID, bfComplicationID)
        End If
    End Sub

    ''' <summary>
    ''' Deletes every stored complication link for the given contact ID directly in the data
    ''' service, without touching any in-memory list.
    ''' </summary>
    Public Shared Sub DeleteBrestFeedingContactComplicationsByContactID(ByVal BreastfeedingContactID As Integer)
        Dim dataService = DataServicesFactory.GetCertificationDataService
        dataService.DeleteAllBreastfeedingContactComplications(BreastfeedingContactID)
    End Sub
    Public Shared Function GetBreastFeedingContactForChild(ByVal ChildID As Integer) As BreastFeedingContact
        Dim dataservice = DataServicesFactory.GetCertificationDataService
        Return dataservice.GetBreastfeedingContactForChild(ChildID)
    End Function
    Public Shared Function GetBreastFeedingContactForWoman(ByVal WomanID As Integer) As BreastFeedingContact
        Dim dataservice = DataServicesFactory.GetCertificationDataService
        Return dataservice.GetBreastfeedingContactForWoman(WomanID)
    End Function
    Public Shared Function Load(ByVal BreastFeedingContactID As Integer) As BreastFeedingContact
        Dim dataService = DataServicesFactory.GetCertificationDataService

        Return dataService.GetBreastfeedingContact(BreastFeedingContactID)
    End Function

    ''' <summary>
    ''' IsWoman tells the data service whether IndividualID is to be read as a woman's ID; the list
    ''' comes back unchanged from the data service.
    ''' </summary>
    Public Shared Function LoadByIndividual(ByVal IndividualID As Integer, ByVal IsWoman As Boolean) As List(Of BreastFeedingContact)
        Dim dataService = DataServicesFactory.GetCertificationDataService

        Return dataService.GetBreastfeedingContactsByIndividual(IndividualID, IsWoman)
    End Function

    ''' <summary>
    ''' Looks up a single contact for one individual on ContactDate; LinkedChildID is passed through
    ''' to the data service along with the IsWoman flag.
    ''' </summary>
    Public Shared Function LoadByIndividualAndDate(ByVal IndividualID As Integer, ByVal IsWoman As Boolean, ByVal ContactDate As DateTime, ByVal LinkedChildID As Integer) As BreastFeedingContact
        Dim dataSerivce = DataServicesFactory.GetCertificationDataService

        Return dataSerivce.GetBreastfeedingContactByIndividualAndDate(IndividualID, IsWoman, ContactDate, LinkedChildID)
    End Function

    Public Shared Function LoadLatestContactByIndividual(ByVal IndividualID As Integer, ByVal LinkedChildID As Integer) As BreastFeedingContact
        Dim dataService = DataServicesFactory.GetCertificationDataService

        Return dataService.GetLatestBreastfeedingContactByIndividual(IndividualID, LinkedChildID)
    End Function

    ''' <summary>
    ''' Persists the given contact through AddOrUpdateBreastfeedingContact and records the returned
    ''' ID on this instance, which lets the complication methods below run, since they skip ID 0.
    ''' </summary>
    Public Sub Save(ByVal CurrentBreastFeedingContact As BreastFeedingContact)
        Dim dataService = DataServicesFactory.GetCertificationDataService

        Me.ID = dataService.AddOrUpdateBreastfeedingContact(CurrentBreastFeedingContact)
    End Sub
    ''' <summary>
    ''' This shared variant returns the ID instead of assigning it, so the caller must copy it onto
    ''' the contact itself.
    ''' </summary>
    Public Shared Function AddOrUpdateBreastfeedingContact(ByVal CurrentBreastFeedingContact As BreastFeedingContact) As Integer
        Dim dataService = DataServicesFactory.GetCertificationDataService

        Return dataService.AddOrUpdateBreastfeedingContact(CurrentBreastFeedingContact)
    End Function

    Public Shared Function GetBreastFeedingContactComplications(ByVal BreastFeedingContactID As Integer) As List(Of BreastFeedingContactComplication)
        Dim dataService = DataServicesFactory.GetCertificationDataService

        Return dataService.GetBreastfeedingContactComplications(BreastFeedingContactID)
    End Function
    ''' <summary>
    ''' Deletes from the store the complications in the in-memory list that belong to one side: when
    ''' loaded for a child, those whose complication does not apply to the woman; otherwise those
    ''' that do. E.g. a list holding woman-side complication 4 and child-side complication 7 deletes
    ''' [7] for a child and [4] for a woman.
    ''' </summary>
    Public Sub ClearBreastFeedingContactComplications(ByVal IsLoadedForChild As Boolean)
        If Me.ID <> 0 Then
            Dim complicationsToDelete As List(Of Integer)
            If IsLoadedForChild = True Then
                ' Each item's Complication is read, which resolves from Configuration.Current, so
                ' every item needs a BreastFeedingComplicationID that resolves.
                complicationsToDelete = (From _C In Me.BreastFeedingContactComplications
                               Where _C.Complication.AppliesToWoman = False
                               Select _C.Complication.ID).ToList
            Else
                complicationsToDelete = (From _C In Me.BreastFeedingContactComplications
                               Where _C.Complication.AppliesToWoman = True
                               Select _C.Complication.ID).ToList
            End If

            ' An empty selection, including one from an empty list, makes no data service call.
            ' The IDs sent are lookup complication IDs, scoped to this contact by Me.ID.
            If complicationsToDelete.Any Then
                Dim dataService = DataServicesFactory.GetCertificationDataService
                dataService.DeleteBreastfeedingContactComplications(Me.ID, complicationsToDelete)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list of complication names, with no spaces, in the order of
    ''' BreastFeedingContactComplications; an ID with no match in configuration is skipped and a
    ''' repeated ID repeats its name. The inner loop stops at the first match.
    ''' </summary>
    Private Function GetComplicationList() As String
        Dim complication As New List(Of Lookup.BreastFeedingComplication)
        For Each v As BreastFeedingContactComplication In BreastFeedingContactComplications
            For i As Integer = 0 To Configuration.Current.BreastFeedingComplications.Count - 1
                If v.BreastFeedingComplicationID = Configuration.Current.BreastFeedingComplications(i).ID Then
                    complication.Add(Configuration.Current.BreastFeedingComplications(i))
                    Exit For
                End If
            Next
        Next
        ' An empty list yields an empty string.
        Return String.Join(",", complication.Select(Function(item) item.Name).ToArray())
    End Function

#End Region

End Class
