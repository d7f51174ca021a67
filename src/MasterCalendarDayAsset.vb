' Tracks when one asset is free on one master calendar day, keeping one byte per 15-minute slot in
' AvailabilityBits, with 0 meaning no availability and position 0 being the slot at StartTime. The
' linked day and asset load lazily through AppointmentModule when only their IDs are set.
' IsCompletelyBooked, GetAvailableTimes, GetFirstAvailableTime and IsAvailable all first call
' DoPastTimeCheck. On today's date, that check overwrites the bits for elapsed slots, so these
' queries change the stored array. The shared functions fetch instances per selected date through
' the appointment data service.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract()>
Public Class MasterCalendarDayAsset
    Inherits TimespanModelBase
    Private m_OneSec As New System.TimeSpan(0, 0, 1)

#Region "Properties"
#Region "IDs"
    Private _MasterCalendarDayID As Integer
    <DataMember()>
    Public Property MasterCalendarDayID As Integer
        Get
            Return _MasterCalendarDayID
        End Get
        Set(value As Integer)
            _MasterCalendarDayID = value
        End Set
    End Property

    Private _AssetID As Integer
    <DataMember()>
    Public Property AssetID As Integer
        Get
            Return _AssetID
        End Get
        Set(value As Integer)
            _AssetID = value
        End Set
    End Property

#End Region

#Region "Objects"
    Private m_MasterCalendarDay As MasterCalendarDay
    Public Property MasterCalendarDay As MasterCalendarDay
        Get
            ' Loads only when nothing is cached and the ID is positive, so changing
            ' MasterCalendarDayID after a load does not reload the day.
            If m_MasterCalendarDay Is Nothing AndAlso MasterCalendarDayID > 0 Then
                m_MasterCalendarDay = AppointmentModule.GetMasterCalendarDayByID(MasterCalendarDayID)
            End If
            Return m_MasterCalendarDay
        End Get
        Set(value As MasterCalendarDay)
            m_MasterCalendarDay = value
            ' Assigning Nothing clears the cache but keeps the old ID, so the next Get reloads
            ' that same day.
            If value IsNot Nothing Then
                MasterCalendarDayID = value.ID
            End If
        End Set
    End Property

#End Region

#Region "Other"
    Private m_AvailabilityBits() As Byte
    ''' <summary>
    ''' Each bit represents 15 minutes; 
    ''' When bit value = 0; no appointments available for this particular 15 minute slot; 
    ''' When bit value = 1; appointments available for this particular 15 minute slot
    ''' </summary>
    <DataMember()>
    Public Property AvailabilityBits() As Byte()
        Get
            Return m_AvailabilityBits
        End Get
        Set(ByVal value As Byte())
            m_AvailabilityBits = value
        End Set
    End Property
    Public ReadOnly Property CalculationsEndTime As System.TimeSpan
        Get
            ' Pulls the end back one second so that a boundary end falls inside the last slot,
            ' e.g. 17:00 becomes 16:59:59.
            Return Me.EndTime.Add(-m_OneSec)
        End Get
    End Property

#End Region

#Region "Names"
    Private m_NutritionEducationClassAssets As List(Of NutritionEducationClassAsset)

    <DataMember()>
    Public Property NutritionEducationClassAssets As List(Of NutritionEducationClassAsset)
        Get
            Return m_NutritionEducationClassAssets
        End Get
        Set(value As List(Of NutritionEducationClassAsset))
            m_NutritionEducationClassAssets = value
        End Set
    End Property

    Private m_StaffEventAssets As List(Of StaffEventAsset)

    <DataMember()>
    Public Property StaffEventAssets As List(Of StaffEventAsset)
        Get
            Return m_StaffEventAssets
        End Get
        Set(value As List(Of StaffEventAsset))
            m_StaffEventAssets = value
        End Set
    End Property

    Private m_AppointmentAssets As List(Of AppointmentAsset)

    <DataMember()>
    Public Property AppointmentAssets As List(Of AppointmentAsset)
        Get
            Return m_AppointmentAssets
        End Get
        Set(value As List(Of AppointmentAsset))
            m_AppointmentAssets = value
        End Set
    End Property

    Private m_Asset As Asset

    <DataMember()>
    Public Property Asset As Asset
        Get
            ' Same lazy rule as MasterCalendarDay: a positive AssetID and an empty cache trigger a
            ' lookup, and assigning Nothing keeps the old AssetID.
            If AssetID > 0 AndAlso m_Asset Is Nothing Then
                m_Asset = AppointmentModule.GetAssetByID(AssetID)
            End If
            Return m_Asset
        End Get
        Set(value As Asset)
            m_Asset = value
            If m_Asset IsNot Nothing Then
                AssetID = m_Asset.ID
            End If
        End Set
    End Property

#End Region
#End Region

#Region "Methods"
    Public Shared Function GetMasterCalendarDayAssetsForSelectedDates(ClinicId As Integer, SelectedDates As List(Of Date)) As List(Of Tuple(Of Date, List(Of MasterCalendarDayAsset)))
        ' Returns each selected date paired with that date's assets for the clinic, as supplied by
        ' the data service.
        Return DataServicesFactory.GetAppointmentDataService.GetMasterCalendarDayAssetsForSelectedDates(ClinicId, SelectedDates)
    End Function
    Public Shared Function GetMasterCalendarDayAssetsForSelectedDates(ClinicId As Integer, SelectedDates As List(Of Date), AssetID As Integer) As List(Of Tuple(Of Date, List(Of MasterCalendarDayAsset)))
        Return DataServicesFactory.GetAppointmentDataService.GetMasterCalendarDayAssetsForSelectedDatesByAssetID(ClinicId, SelectedDates, AssetID)
    End Function
    Public Function IsCompletelyBooked(AppointmentDuration As System.TimeSpan) As Boolean
        Me.DoPastTimeCheck()
        Dim allAvailableBits As String = Me.AvailabilityBits.ToStringValue
        Dim Marker As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
        ' Booked when the duration's marker pattern occurs nowhere in the day's bit string.
        Return Not (allAvailableBits.Contains(Marker))
    End Function
    Public Function GetAvailableTimes(AppointmentDuration As System.TimeSpan) As List(Of TimeSlot)
        Me.DoPastTimeCheck()
        Dim Slots As New List(Of TimeSlot)

        Dim allAvailableBits As String = Me.AvailabilityBits.ToStringValue
        ' With no "0" anywhere, the whole span from StartTime to EndTime is returned as one slot
        ' without checking the duration.
        If allAvailableBits.IndexOf(CStr(CByte(0))) < 0 Then
            Slots.Add(New TimeSlot With {.StartTime = StartTime, .EndTime = EndTime})
        Else
            Dim Marker As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
            Dim MarkerLength As Integer = Marker.Length
            Dim CurrentIndex As Integer = 0, PreviousIndex As Integer = 0, FoundIndex As Integer = 0
            ' Converts string positions to day-wide slot indexes, e.g. StartTime 08:00 gives
            ' 480/15 = 32, so position 0 is index 32.
            Dim Offset As Integer = CInt(StartTime.TotalMinutes / 15)
            ' Each pass finds the next match of the marker, extends it to just before the
            ' following "0" and resumes at that zero. For "0111100", a match at 1 and a zero at 5
            ' give a slot from index 33 start to index 36 end when Offset is 32.
            Do Until PreviousIndex > allAvailableBits.Length
                CurrentIndex = allAvailableBits.IndexOf(Marker, PreviousIndex)
                If CurrentIndex >= PreviousIndex Then
                    FoundIndex = allAvailableBits.IndexOf(CStr(CByte(0)), CurrentIndex)
                    If FoundIndex > CurrentIndex Then
                        Dim slot As New TimeSlot With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(CurrentIndex + Offset).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(FoundIndex + Offset - 1).EndTime}
                        Slots.Add(slot)
                        PreviousIndex = FoundIndex
                    Else
                        ' No zero follows the match, so the free run lasts to the end of the array
                        ' and is the final slot.
                        Dim slot As New TimeSlot With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(CurrentIndex + Offset).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(allAvailableBits.Length + Offset - 1).EndTime}
                        Slots.Add(slot)
                        Exit Do
                    End If
                Else
                    ' No further match of the marker, so no more free runs are long enough.
                    Exit Do
                End If
            Loop
        End If
        Return Slots
    End Function
    Public Function GetFirstAvailableTime(AppointmentDuration As System.TimeSpan) As TimeSlot
        Me.DoPastTimeCheck()
        Dim bits() As Byte = Me.AvailabilityBits

        Dim Marker As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
        Dim MarkerLength As Integer = Marker.Length
        Dim FoundIndex As Integer = 0
        Dim Offset As Integer = CInt(StartTime.TotalMinutes / 15)
        Dim allAvailableBits As String = bits.ToStringValue
        Dim allAvailableBitsLength As Integer = allAvailableBits.Length

        ' IsCompletelyBooked reruns DoPastTimeCheck and confirms that the marker exists, so
        ' IndexOf below cannot return -1.
        If Not Me.IsCompletelyBooked(AppointmentDuration) Then
            FoundIndex = allAvailableBits.IndexOf(Marker, 0)
            ' Unlike GetAvailableTimes, the slot covers only the marker's length from the first
            ' match, not the whole free run.
            Dim Slot As New TimeSlot With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(FoundIndex + Offset).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(FoundIndex + Offset + (MarkerLength - 1)).EndTime}
            Return Slot
        Else
            ' Nothing signals that no run fits the duration.
            Return Nothing
        End If
    End Function
    Public Function IsAvailable(RequiredStartTime As System.TimeSpan, RequiredEndTime As System.TimeSpan) As Boolean
        Me.DoPastTimeCheck()
        ' Both times must fall on quarter-hour boundaries, e.g. 09:10 throws.
        If (RequiredStartTime.TotalMinutes Mod 15) > 0 OrElse (RequiredEndTime.TotalMinutes Mod 15) > 0 Then
            Throw New ArgumentException("Invalid argument")
        End If
        Dim Offset As Integer = CInt(Me.StartTime.TotalMinutes / 15)
        Dim isHere As Boolean = True
        Dim allAvailableBits() As Byte = Me.AvailabilityBits
        Dim Bits As List(Of Integer) = AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(RequiredStartTime, RequiredEndTime)
        For Each BitIndex As Integer In Bits
            Dim normalizedIndex As Integer = BitIndex - Offset
            ' Slots before StartTime or beyond the array count as unavailable. Any zero also
            ' fails, and an empty index list returns True.
            If (0 > normalizedIndex) OrElse ((allAvailableBits.Length - 1) < (BitIndex - Offset)) Then
                isHere = False
                Exit For
            ElseIf allAvailableBits((BitIndex - Offset)) = CByte(0) Then
                isHere = False
                Exit For
            End If
        Next
        Return isHere
    End Function

    Private Sub DoPastTimeCheck()
        ' Acts only when the linked day's date is today, so MasterCalendarDay must resolve.
        If Date.Equals(Me.MasterCalendarDay.CalendarDate, TormevoDate.Today.Date) Then
            Dim NowNotDate As System.TimeSpan = TormevoDateTime.TimeOfDay
            Dim minutes As Integer = CInt(NowNotDate.TotalMinutes)
            ' Rounds the current time up to the next quarter hour, e.g. 10:07 is 607 minutes, r is
            ' 7, and it becomes 615, i.e. 10:15. An exact quarter stays unchanged.
            Dim r As Integer, q As Integer = System.Math.DivRem(minutes, 15, r)
            If r > 0 Then
                minutes = minutes + (15 - r)
                NowNotDate = New System.TimeSpan(0, minutes, 0)
            End If
            ' The whole span is already past, so every slot is cleared.
            If Me.StartTime.Ticks < NowNotDate.Ticks AndAlso Me.EndTime.Ticks <= NowNotDate.Ticks Then
                For i As Integer = 0 To Me.AvailabilityBits.Length - 1
                    Me.AvailabilityBits(i) = CByte(0)
                Next
            ElseIf Me.StartTime.Ticks < NowNotDate.Ticks AndAlso Me.EndTime.Ticks > NowNotDate.Ticks Then
                Me.MarkTimeSpanAsNotAvailable(Me.StartTime, NowNotDate)
            End If
        End If
    End Sub

    Public Sub MarkTimeSpanAsAvailable(ByVal DurationStartTime As System.TimeSpan, ByVal DurationEndTime As System.TimeSpan)
        Dim Bits As New List(Of Integer)
        Dim Offset As Integer = CInt(StartTime.TotalMinutes / 15)
        ' Returns day-wide indexes; subtracting Offset maps them into this array, and indexes
        ' outside it raise an exception.
        Bits = AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(DurationStartTime, DurationEndTime)

        For Each BitIndex As Integer In Bits
            AvailabilityBits((BitIndex) - Offset) = CByte(1)
        Next
    End Sub
    Public Sub MarkTimeSpanAsNotAvailable(ByVal DurationStartTime As System.TimeSpan, ByVal DurationEndTime As TimeSpan)

        Dim Bits As New List(Of Integer)
        Dim Offset As Integer = CInt(StartTime.TotalMinutes / 15)
        ' Mirror of MarkTimeSpanAsAvailable, with the same index mapping, writing 0 instead of 1.
        Bits = AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(DurationStartTime, DurationEndTime)

        For Each BitIndex As Integer In Bits
            AvailabilityBits((BitIndex) - Offset) = CByte(0)
        Next
    End Sub
#End Region


End Class
