' Model for a family's appointment request. It holds the requested time frame, the appointment
' made type, three move flags, preferred times of day and weekdays, and a completion flag.
' Read-only properties draw on three caches, each filled on first use: the Family from Cache by
' FamilyID, the made type from Configuration.Current, and the time frame list from the appointment
' data service. FamilyWicID, IndividualName, ClinicID and PGname all read through FamilyModel, so
' FamilyID must name a family that Cache can return.
Imports System.Collections.Generic
Imports System.ComponentModel.DataAnnotations
Imports Tormevo.Framework.Logging
Imports System.ComponentModel

Public Class TelehealthApptRequest
    Inherits ModelBase

    Public Property FamilyID As Integer
    ''' <summary>
    ''' Nullable. With no individual, IndividualName returns an empty string without touching the
    ''' family.
    ''' </summary>
    Public Property IndividualID As Integer?
    Public Property AppointmentID As Integer?
    Public Property ctApptRequestedTimeFrameID As Integer
    Public Property ctAppointmentMadeTypeID As Integer
    Public Property MovedWithinCounty As Boolean
    Public Property MovedWithinNC As Boolean
    Public Property MovedToNewState As Boolean

    Public Property ApptEarlyMorning As Boolean
    Public Property ApptLateMorning As Boolean
    Public Property ApptEarlyAfternoon As Boolean
    Public Property ApptLateAfternoon As Boolean
    Public Property ApptMonday As Boolean
    Public Property ApptTuesday As Boolean
    Public Property ApptWednesday As Boolean
    Public Property ApptThursday As Boolean
    Public Property ApptFriday As Boolean
    Public Property ApptSaturday As Boolean

    Public Property IsCompleted As Boolean


    Public Overridable Property ctApptRequestedTimeFrame As ctApptRequestedTimeFrame
    Private m_FamilyModel As Family
    Private m_AppointmentMadeType As AppointmentMadeType
    Public ReadOnly Property FamilyModel As Family
        Get
            If (m_FamilyModel Is Nothing) Then
                ' Retrieved once. Later reads reuse m_FamilyModel unless the retrieve returned
                ' Nothing.
                m_FamilyModel = Cache.Retrieve(Of Family)(FamilyID)
            End If

            Return m_FamilyModel
        End Get
    End Property

    Public ReadOnly Property FamilyWicID As String
        Get
            Return FamilyModel.WicId
        End Get
    End Property

    Public ReadOnly Property IndividualName As String
        Get
            If IndividualID Is Nothing Then
                Return String.Empty
            End If

            ' Searches only the living individuals. SingleOrDefault gives Nothing when none
            ' matches and throws if more than one has the ID.
            Return (From x In FamilyModel.LivingIndividuals
                    Where x.ID = IndividualID.Value
                    Select x.FullName).SingleOrDefault()
        End Get
    End Property


    Public ReadOnly Property AppointmentMadeType As AppointmentMadeType
        Get
            If (m_AppointmentMadeType Is Nothing) Then
                ' An ID of zero or less leaves the type as Nothing. Otherwise Single requires
                ' exactly one configured type with that ID.
                If ctAppointmentMadeTypeID > 0 Then
                    m_AppointmentMadeType = (From _Item In Configuration.Current.AppointmentMadeTypes
                                Where _Item.ID = Me.ctAppointmentMadeTypeID).Single
                End If
            End If
            Return m_AppointmentMadeType
        End Get
    End Property

    Private m_ctApptRequestedTimeFrameList As List(Of ctApptRequestedTimeFrame)
    Private ReadOnly Property AppointmentTimeFrameList As List(Of ctApptRequestedTimeFrame)
        Get
            If (m_ctApptRequestedTimeFrameList Is Nothing) Then
                ' Fetched once per instance and then reused by AppointmentTimeFrame.
                m_ctApptRequestedTimeFrameList = DataServicesFactory.GetAppointmentDataService().GetAppointmentTimeFrameList()
            End If
            Return m_ctApptRequestedTimeFrameList
        End Get
    End Property

    Public ReadOnly Property AppointmentTimeFrame As String
        Get
            If Not AppointmentTimeFrameList Is Nothing Then
                ' Returns the description of the entry whose ID equals ctApptRequestedTimeFrameID.
                ' The empty-string branch applies only when the list itself is Nothing.
                Return ((From x In AppointmentTimeFrameList
                            Where x.ID = Me.ctApptRequestedTimeFrameID).SingleOrDefault).Description
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property ClinicID As Integer
        Get
            Return FamilyModel.ClinicID
        End Get
    End Property

    Public ReadOnly Property PGname As String
        Get
            Return FamilyModel.ParentGuardian1.FullName
        End Get
    End Property

End Class
