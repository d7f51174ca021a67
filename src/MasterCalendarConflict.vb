' Gathers, for one calendar date, the items that clash with a master calendar day, in a form that
' can be serialized as a data contract. MasterCalendarConflict holds the Applied lists, which have
' no initializer and start as Nothing, and the clashing lists plus ConflictDescriptions, which
' start empty. Its count properties collapse null or empty lists to Nothing, and HasConflicts is
' built from them. ConflictDescription keeps its start and end times inside a lazily created
' TimespanBase, and its time properties read and write through that object.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract>
Public Class MasterCalendarConflict
    <DataMember>
    Public Property CalendarDate As DateTime
    <DataMember>
    Public Property MasterCalendarDayID As Integer?

    <DataMember>
    Public Property AppliedClinicHours As List(Of MasterCalendarDayClinicHour)
    <DataMember>
    Public Property AppliedMasterCalendarSlots As List(Of MasterCalendarSlot)
    <DataMember>
    Public Property AppliedNutritionEducationClasses As List(Of NutritionEducationClass)
    <DataMember>
    Public Property AppliedMasterCalendarDayAssets As List(Of MasterCalendarDayAsset)

    ''' <summary>
    ''' The initializer runs only on normal construction, because DataContractSerializer skips
    ''' constructors and initializers. A list absent from the payload therefore stays Nothing after
    ''' deserialization, which is why the counts test IsNot Nothing.
    ''' </summary>
    <DataMember>
    Public Property MasterCalendarDayClinicHours As List(Of MasterCalendarDayClinicHour) = New List(Of MasterCalendarDayClinicHour)()
    <DataMember>
    Public Property MasterCalendarSlots As List(Of MasterCalendarSlot) = New List(Of MasterCalendarSlot)()
    <DataMember>
    Public Property MasterCalendarAssets As List(Of MasterCalendarDayAsset) = New List(Of MasterCalendarDayAsset)()
    <DataMember>
    Public Property Appointments As List(Of Appointment) = New List(Of Appointment)()
    <DataMember>
    Public Property Classes As List(Of NutritionEducationClass) = New List(Of NutritionEducationClass)()
    <DataMember>
    Public Property Assets As List(Of Asset) = New List(Of Asset)()
    <DataMember>
    Public Property StaffEvents As List(Of StaffEvent) = New List(Of StaffEvent)()

    <DataMember>
    Public Property ConflictDescriptions As List(Of ConflictDescription) = New List(Of ConflictDescription)()

    ''' <summary>
    ''' Not a DataMember, so it is recomputed on each read and never serialized. An empty list
    ''' yields Nothing rather than 0, so HasValue means "at least one item".
    ''' </summary>
    Public ReadOnly Property AppointmentsCount As Integer?
        Get
            Return If(Appointments IsNot Nothing AndAlso Appointments.Count > 0, New Integer?(Appointments.Count), New Integer?())
        End Get
    End Property
    Public ReadOnly Property ClassesCount As Integer?
        Get
            Return If(Classes IsNot Nothing AndAlso Classes.Count > 0, New Integer?(Classes.Count), New Integer?())
        End Get
    End Property
    Public ReadOnly Property StaffEventsCount As Integer?
        Get
            Return If(StaffEvents IsNot Nothing AndAlso StaffEvents.Count > 0, New Integer?(StaffEvents.Count), New Integer?())
        End Get
    End Property
    Public ReadOnly Property AssetsCount As Integer?
        Get
            Return If(Assets IsNot Nothing AndAlso Assets.Count > 0, New Integer?(Assets.Count), New Integer?())
        End Get
    End Property
    Public ReadOnly Property MasterCalendarDayClinicHoursCount As Integer?
        Get
            Return If(MasterCalendarDayClinicHours IsNot Nothing AndAlso MasterCalendarDayClinicHours.Count > 0, New Integer?(MasterCalendarDayClinicHours.Count), New Integer?())
        End Get
    End Property
    Public ReadOnly Property MasterCalendarSlotsCount As Integer?
        Get
            Return If(MasterCalendarSlots IsNot Nothing AndAlso MasterCalendarSlots.Count > 0, New Integer?(MasterCalendarSlots.Count), New Integer?())
        End Get
    End Property
    ''' <summary>
    ''' Counts MasterCalendarAssets; no property is named MasterCalendarDayAssets.
    ''' </summary>
    Public ReadOnly Property MasterCalendarDayAssetsCount As Integer?
        Get
            Return If(MasterCalendarAssets IsNot Nothing AndAlso MasterCalendarAssets.Count > 0, New Integer?(MasterCalendarAssets.Count), New Integer?())
        End Get
    End Property
    ''' <summary>
    ''' True when any of the seven counted lists has an item. For example, with only two
    ''' StaffEvents, the first six counts lack values and the result is StaffEventsCount.HasValue,
    ''' which is True. The Applied lists and ConflictDescriptions are not consulted.
    ''' </summary>
    Public ReadOnly Property HasConflicts As Boolean
        Get
            If Not AppointmentsCount.HasValue _
                AndAlso Not ClassesCount.HasValue _
                AndAlso Not AssetsCount.HasValue _
                AndAlso Not MasterCalendarDayAssetsCount.HasValue _
                AndAlso Not MasterCalendarDayClinicHoursCount.HasValue _
                AndAlso Not MasterCalendarSlotsCount.HasValue Then
                Return StaffEventsCount.HasValue
            End If

            Return True
        End Get
    End Property

    Public Sub New()

    End Sub
End Class

<DataContract>
Public Class ConflictDescription
    <DataMember>
    Public Property ConflictingItemID As Integer
    <DataMember>
    Public Property ConflictingDate As DateTime
    ''' <summary>
    ''' Derived text of the start time via the StringValue extension, and not serialized.
    ''' </summary>
    Public ReadOnly Property ConflictingStartTimeString As String
        Get
            Return ConflictingStartTime.StringValue()
        End Get
    End Property
    Public ReadOnly Property ConflictingEndTimeString As String
        Get
            Return ConflictingEndTime.StringValue()
        End Get
    End Property
    <DataMember>
    Public Property Description As String
    <DataMember>
    Public Property AppliesTo As ConflictType
    Public ReadOnly Property AppliesToString As String
        Get
            Return AppliesTo.StringValue()
        End Get
    End Property

    ''' <summary>
    ''' Not a DataMember itself; the value reaches the wire through TimespanBaseObject. Reading or
    ''' writing it creates that object on first use.
    ''' </summary>
    Public Property ConflictingStartTime As TimeSpan
        Get
            Return TimespanBaseObject.StartTime
        End Get
        Set(value As TimeSpan)
            TimespanBaseObject.StartTime = value
        End Set
    End Property
    Public Property ConflictingEndTime As TimeSpan
        Get
            Return TimespanBaseObject.EndTime
        End Get
        Set(value As TimeSpan)
            TimespanBaseObject.EndTime = value
        End Set
    End Property
    ''' <summary>
    ''' May be Nothing after deserialization, since constructors do not run then; the getter covers
    ''' that case.
    ''' </summary>
    Private m_TimespanBaseObject As TimespanBase
    <DataMember>
    Public Property TimespanBaseObject As TimespanBase
        Get
            ' Assigning Nothing through the setter is allowed, but the next read replaces it with
            ' a fresh TimespanBase, so earlier start and end times are lost.
            If m_TimespanBaseObject Is Nothing Then
                m_TimespanBaseObject = New TimespanBase()
            End If
            Return m_TimespanBaseObject
        End Get
        Set(value As TimespanBase)
            m_TimespanBaseObject = value
        End Set
    End Property

    Public Sub New()

    End Sub
End Class
