' Models a nutrition education class event: its capacity figures, topic, clinic, language and
' staff, and lists of assets, attendees and special needs. Thin shared and instance methods
' forward to the appointment data service. Staff and topic are looked up lazily from their IDs and
' cached, while the child lists are created empty on first read. ActualCapacity and
' ActualMaxCapacity hold back OpenAccessSlots unless the class date falls inside the clinic's
' open-access window. They cache that window length in a field the two properties share.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class NutritionEducationClass
    Inherits EventBase

#Region " persisted properties "

    <DataMember()>
    Public Property TopicID As Integer

    <DataMember()>
    Public Property ClinicID As Integer

    <DataMember()>
    Public Property Capacity As Integer

    <DataMember()>
    Public Property MaximumCapacity As Integer

    <DataMember()>
    Public Property OpenAccessSlots As Integer

    <DataMember()>
    Public Property CanHandleHighRisk As Boolean

    <DataMember()>
    Public Property CanBeBookedOnline As Boolean

    <DataMember()>
    Public Property lkLanguageSpokenID As Integer

    Public ReadOnly Property LanguageSpoken As Lookup.LanguageSpoken
        Get
            ' Single requires exactly one configured language with this ID. No match, or several
            ' matches, raise an exception.
            Return Configuration.Current.LanguagesSpoken.Where(Function(_L) _L.ID = lkLanguageSpokenID).Single
        End Get
    End Property

    <DataMember()>
    Public Property ctNutritionEducationClassModeID As Integer

    <DataMember()>
    Public Property WICStaffID As Integer?

    <DataMember()>
    Public Property CalendarResourceClassFamilyDetails As List(Of CalendarResourceClassFamilyQuickInfo) = New List(Of CalendarResourceClassFamilyQuickInfo)

    Private m_WICStaff As WICStaff
    Public Property WICStaff As WICStaff
        Get
            ' Loaded once from the data service, and only when WICStaffID holds a positive value.
            ' The setter keeps WICStaffID in step, and assigning Nothing leaves the ID as it was.
            If m_WICStaff Is Nothing AndAlso Me.WICStaffID.HasValue AndAlso Me.WICStaffID.Value > 0 Then
                m_WICStaff = DataServicesFactory.GetAppointmentDataService.GetWICStaffByID(Me.WICStaffID.Value)
            End If

            Return m_WICStaff
        End Get
        Set(value As WICStaff)

            m_WICStaff = value
            If m_WICStaff IsNot Nothing Then Me.WICStaffID = m_WICStaff.ID

        End Set
    End Property

    Private m_NutritionEducationTopic As NutritionEducationTopic
    Public Property NutritionEducationTopic As NutritionEducationTopic
        Get
            ' For an Integer, Nothing is 0, so the topic is loaded from the cached list whenever
            ' TopicID is non-zero. Single throws unless exactly one cached topic has that ID.
            If m_NutritionEducationTopic Is Nothing AndAlso Me.TopicID <> Nothing Then
                m_NutritionEducationTopic = Cache.RetrieveList(Of NutritionEducationTopic)(0).Single(Function(_T) _T.ID = Me.TopicID)
            End If
            Return m_NutritionEducationTopic
        End Get
        Set(value As NutritionEducationTopic)
            m_NutritionEducationTopic = value
            If value IsNot Nothing Then Me.TopicID = value.ID
        End Set
    End Property

    Private m_NutritionEducationClassAssets As List(Of NutritionEducationClassAsset)
    <DataMember()>
    Public Property NutritionEducationClassAssets As List(Of NutritionEducationClassAsset)
        Get
            If m_NutritionEducationClassAssets Is Nothing Then
                Dim list As New List(Of NutritionEducationClassAsset)
                m_NutritionEducationClassAssets = list
            End If
            Return m_NutritionEducationClassAssets
        End Get
        Set(value As List(Of NutritionEducationClassAsset))
            m_NutritionEducationClassAssets = value
        End Set
    End Property

    Private m_NutritionEducationClassAttendees As List(Of NutritionEducationClassAttendee)
    <DataMember()>
    Public Property NutritionEducationClassAttendees As List(Of NutritionEducationClassAttendee)
        Get
            If m_NutritionEducationClassAttendees Is Nothing Then
                Dim list As New List(Of NutritionEducationClassAttendee)
                m_NutritionEducationClassAttendees = list
            End If
            Return m_NutritionEducationClassAttendees
        End Get
        Set(value As List(Of NutritionEducationClassAttendee))
            m_NutritionEducationClassAttendees = value
        End Set
    End Property

    Public ReadOnly Property NutritionEducationClassFamilyIDs As List(Of Integer)
        Get
            If NutritionEducationClassAttendees Is Nothing Then
                Return Nothing
            Else
                ' Takes families from all attendees, whatever their status. Attendees from
                ' families 7, 7 and 9 yield [7, 9].
                Return (From _Item In NutritionEducationClassAttendees Select _Item.FamilyID).Distinct.ToList
            End If
        End Get
    End Property

    Public ReadOnly Property ScheduledAttendees As List(Of NutritionEducationClassAttendee)
        Get
            If NutritionEducationClassAttendees Is Nothing Then
                Return Nothing
            Else
                ' Keeps attendees whose ctNutritionEducationStatusID is 1 and builds a new list on
                ' each read, so edits to the result do not reach the attendee list.
                Return (From _Item In NutritionEducationClassAttendees Where _Item.ctNutritionEducationStatusID = 1 Select _Item).ToList
            End If
        End Get
    End Property

    Private m_NutritionEducationClassSpecialNeeds As List(Of NutritionEducationClassSpecialNeed)
    <DataMember()>
    Public Property NutritionEducationClassSpecialNeeds As List(Of NutritionEducationClassSpecialNeed)
        Get
            If m_NutritionEducationClassSpecialNeeds Is Nothing Then
                Dim list As New List(Of NutritionEducationClassSpecialNeed)
                m_NutritionEducationClassSpecialNeeds = list
            End If
            Return m_NutritionEducationClassSpecialNeeds
        End Get
        Set(value As List(Of NutritionEducationClassSpecialNeed))
            m_NutritionEducationClassSpecialNeeds = value
        End Set
    End Property

    Public ReadOnly Property IsReadyAfterOpenAcess As Boolean
        Get
            ' With no status-1 attendees, the class counts as ready. Otherwise the number of
            ' distinct families among all attendees is taken from MaximumCapacity, and the rest
            ' must exceed OpenAccessSlots. For example, a maximum of 20 with 5 families and 10
            ' open-access slots gives 15 > 10, which is true; 12 families gives 8, which is false.
            If Me.ScheduledAttendees IsNot Nothing AndAlso Me.ScheduledAttendees.Count > 0 Then
                Dim currentNumberOverCapacity = Me.NutritionEducationClassFamilyIDs.Count
                Return (Me.MaximumCapacity - currentNumberOverCapacity) > Me.OpenAccessSlots
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Caches the clinic's open-access window length for both capacity properties. It is filled
    ''' only for clinics in open-access operation. While it is empty or 0, the clinic configuration
    ''' is read again on each call.
    ''' </summary>
    Private m_OpenAccessWindowNumberOfDays As Integer?
    Public ReadOnly Property ActualCapacity As Integer
        Get
            If Not m_OpenAccessWindowNumberOfDays.HasValue OrElse m_OpenAccessWindowNumberOfDays.Value = 0 Then
                Dim clinic = ClinicConfiguration.GetClinicConfiguration(Me.ClinicID)
                If Not clinic.IsOpenAccessOperation = True Then
                    ' A clinic not in open-access operation gets the plain Capacity, with no date
                    ' check.
                    Return Me.Capacity
                Else
                    m_OpenAccessWindowNumberOfDays = clinic.OpenAccessWindowNumberOfDays
                End If
            End If

            ' Whole days from today to the scheduled date, negative for past classes.
            Dim diff As Long = DateDiff(DateInterval.Day, TormevoDate.Today.Date, Me.ScheduledDate)

            ' Inside the window, from today through the window length, all places are offered.
            ' Before today or beyond the window, the open-access slots are held back. Capacity 20
            ' with 5 open-access slots and a 3-day window gives 20 for a class in 2 days, and 15
            ' for a class in 10 days or yesterday.
            If diff >= 0 AndAlso diff <= m_OpenAccessWindowNumberOfDays.Value Then
                Return Me.Capacity
            Else
                Return Me.Capacity - Me.OpenAccessSlots
            End If
        End Get
    End Property

    Public ReadOnly Property ActualMaxCapacity As Integer
        Get
            If Not m_OpenAccessWindowNumberOfDays.HasValue OrElse m_OpenAccessWindowNumberOfDays.Value = 0 Then
                Dim clinic = ClinicConfiguration.GetClinicConfiguration(Me.ClinicID)
                If Not clinic.IsOpenAccessOperation = True Then
                    Return Me.MaximumCapacity
                Else
                    m_OpenAccessWindowNumberOfDays = clinic.OpenAccessWindowNumberOfDays
                End If
            End If

            Dim diff As Long = DateDiff(DateInterval.Day, TormevoDate.Today.Date, Me.ScheduledDate)
            If diff >= 0 AndAlso diff <= m_OpenAccessWindowNumberOfDays.Value Then
                Return Me.MaximumCapacity
            Else
                ' Subtracts the same reduction that ActualCapacity applies, which is
                ' OpenAccessSlots outside the window. A maximum of 25 with capacity 20 and 5
                ' slots, for a class in 10 days, gives 25 - (20 - 15) = 20.
                Return Me.MaximumCapacity - (Me.Capacity - Me.ActualCapacity)
            End If
        End Get
    End Property

#End Region

#Region " Methods - Get data "

    ''' <summary>
    ''' Instance method that ignores this object's own state and returns the class fetched by the
    ''' given ID.
    ''' </summary>
    Public Function GetNutritionEducationClass(ByVal NutritionEducationClassID As Integer) As NutritionEducationClass
        Return DataServicesFactory.GetAppointmentDataService.GetNutritionEducationClass(NutritionEducationClassID)
    End Function

#End Region

#Region " Methods - AddUpdateDelete "

    Public Function UpdateNutritionEducationClass(ByVal NutritionEducationClassID As Integer, ByVal ctNutritionEducationClassModeID As Integer) As NutritionEducationClass
        Return DataServicesFactory.GetAppointmentDataService.UpdateNutritionEducationClass(NutritionEducationClassID, ctNutritionEducationClassModeID)
    End Function

    ''' <summary>
    ''' The optional class ID defaults to Nothing, which an Integer receives as 0, and is passed on
    ''' to the data service as 0.
    ''' </summary>
    Public Shared Function CancelNutritionEducationClassForFamily(ByVal FamilyID As Integer, ByVal IndividualIDs As List(Of Integer), Optional NutritionEducationClassID As Integer = Nothing) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().CancelNutritionEducationClassForFamily(FamilyID, IndividualIDs, NutritionEducationClassID)
    End Function

    Public Shared Function IsNutritionEducationClassScheduledForFamily(ByVal FamilyID As Integer) As Boolean

        Return DataServicesFactory.GetAppointmentDataService().IsNutritionEducationClassScheduledForFamily(FamilyID)

    End Function

    Public Shared Function NutritionEducationClassScheduledForFamilyClinic(ByVal FamilyID As Integer, ByVal ClinicID As Integer) As List(Of Integer)

        Return DataServicesFactory.GetAppointmentDataService().NutritionEducationClassScheduledForFamilyClinic(FamilyID, ClinicID)

    End Function

    Public Shared Function CancelNutritionEducationClassForFamilyClinic(ByVal FamilyID As Integer, ByVal ClassIDs As List(Of Integer)) As Boolean

        Return DataServicesFactory.GetAppointmentDataService().CancelNutritionEducationClassForFamilyClinic(FamilyID, ClassIDs)

    End Function

    Public Shared Function SaveOrUpdateNutritionEducationClassAttendee(ByVal NutritionEducationClassAttendees As List(Of NutritionEducationClassAttendee)) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().SaveOrUpdateNutritionEducationClassAttendee(NutritionEducationClassAttendees)
    End Function

#End Region

End Class
