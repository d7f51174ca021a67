' Holds a hearing for a vendor appeal: scheduling, officer and location details plus lookup-backed
' type, outcome and reason. Assigning VendorAppeal moves the hearing between appeals'
' VendorAppealHearings lists and copies the appeal's ID, while assigning a different
' VendorAppealID drops a loaded appeal that no longer matches. Lookup objects are resolved lazily
' from Configuration.Current by ID.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract>
Public Class VendorAppealHearing
    Inherits ModelBase

    Private _VendorAppealID As Integer
    Private m_HearingType As HearingType
    Private m_HearingOutcome As HearingOutcome
    Private m_HearingReason As HearingReason
    Private _VendorAppeal As VendorAppeal

#Region "Properties"
    <DataMember>
    Public Overridable Property VendorAppealID As Integer
        Get
            Return _VendorAppealID
        End Get
        Set
            ' Example: with VendorAppealID 4 and a loaded appeal whose ID is 4, assigning 9 clears
            ' VendorAppeal, removing this hearing from that appeal's list, then stores 9.
            If Not Object.Equals(_VendorAppealID, Value) Then
                If VendorAppeal IsNot Nothing AndAlso Not Object.Equals(VendorAppeal.ID, Value) Then
                    VendorAppeal = Nothing
                End If
                _VendorAppealID = Value
            End If
        End Set
    End Property
    <DataMember>
    Public Overridable Property RequestedDate As DateTime
    <DataMember>
    Public Overridable Property ScheduledDate As DateTime
    <DataMember>
    Public Overridable Property OfficerID As String
    <DataMember>
    Public Overridable Property OfficerFirstName As String
    <DataMember>
    Public Overridable Property OfficerLastName As String
    <DataMember>
    Public Overridable Property Location As String
    <DataMember>
    Public Overridable Property CommentThreadID As Integer?
    <DataMember>
    Public Property HearingTypeID As Integer
    Public Property HearingType As HearingType
        Get
            ' ID 0 (Integer Nothing) means no type; otherwise the entry is looked up once and
            ' cached, and Single throws when there is no entry with that ID or more than one.
            If m_HearingType Is Nothing AndAlso HearingTypeID <> Nothing Then
                m_HearingType = Configuration.Current.HearingTypes.Where(Function(_Item) _Item.ID = HearingTypeID).Single
            End If
            Return m_HearingType
        End Get
        Set
            ' Nothing stores ID 0, which the getter reads as unset, so assigning Nothing clears
            ' both the ID and the cached object.
            HearingTypeID = If(Value Is Nothing, 0, Value.ID)
            m_HearingType = Value
        End Set
    End Property
    <DataMember>
    Public Property HearingOutcomeID As Integer?
    Public Property HearingOutcome As HearingOutcome
        Get
            ' A Nothing HearingOutcomeID makes the comparison Nothing, treated as False, so
            ' Nothing and 0 both mean no outcome.
            If m_HearingOutcome Is Nothing AndAlso HearingOutcomeID <> 0 Then
                m_HearingOutcome = Configuration.Current.HearingOutcomes.Where(Function(_Item) _Item.ID = HearingOutcomeID).Single
            End If
            Return m_HearingOutcome
        End Get
        Set
            ' Clearing stores a Nothing ID rather than 0.
            If Value Is Nothing Then
                HearingOutcomeID = Nothing
            Else
                HearingOutcomeID = Value.ID
            End If
            m_HearingOutcome = Value
        End Set
    End Property
    <DataMember>
    Public Property HearingReasonID As Integer
    Public Property HearingReason As HearingReason
        Get
            ' Same lookup rule as HearingType, with 0 meaning no reason.
            If m_HearingReason Is Nothing AndAlso HearingReasonID <> Nothing Then
                m_HearingReason = Configuration.Current.HearingReasons.Where(Function(_Item) _Item.ID = HearingReasonID).Single
            End If
            Return m_HearingReason
        End Get
        Set
            HearingReasonID = If(Value Is Nothing, 0, Value.ID)
            m_HearingReason = Value
        End Set
    End Property
#End Region

#Region "Navigation Properties"

    Public Overridable Property VendorAppeal As VendorAppeal
        Get
            Return _VendorAppeal
        End Get
        Set
            ' Acts only on a change of reference; the field is set before the fixup so it sees the
            ' new appeal.
            If Not (_VendorAppeal Is Value) Then
                Dim previousValue = _VendorAppeal
                _VendorAppeal = Value
                FixupVendorAppeal(previousValue)
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Removes this hearing from the old appeal's list, adds it to the new one if absent and copies
    ''' the ID; setting VendorAppeal to Nothing leaves VendorAppealID unchanged.
    ''' </summary>
    Private Sub FixupVendorAppeal(previousValue As VendorAppeal)
        If previousValue IsNot Nothing AndAlso previousValue.VendorAppealHearings.Contains(Me) Then
            previousValue.VendorAppealHearings.Remove(Me)
        End If

        If VendorAppeal IsNot Nothing Then
            If Not VendorAppeal.VendorAppealHearings.Contains(Me) Then
                VendorAppeal.VendorAppealHearings.Add(Me)
            End If
            If Not Object.Equals(VendorAppealID, VendorAppeal.ID) Then
                VendorAppealID = VendorAppeal.ID
            End If
        End If
    End Sub

#Region "Methods"

    Public Shared Function Save(VendorAppealHearing As VendorAppealHearing) As VendorAppealHearing
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateAppealHearing(VendorAppealHearing)
    End Function
    Public Shared Function GetVendorAppealHearings(VendorAppealID As Integer) As List(Of VendorAppealHearing)
        Return DataServicesFactory.GetVendorDataservice.GetVendorAppealHearings(VendorAppealID)
    End Function

#End Region

End Class
