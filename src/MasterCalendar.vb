Option Explicit On

Imports System.Runtime.Serialization
Imports Tormevo.Framework
Imports Tormevo.Model.Lookup

''' <summary>
''' One staff member's or role's bookable period within a calendar day. AvailabilityBits and
''' OpenAccessBits hold one entry per block, with position 0 at the slot's StartTime. Absolute bit
''' indexes from AppointmentModule are shifted by StartTime.TotalMinutes / 15 to reach them. Several
''' reads first run DoPastTimeCheck, which writes into AvailabilityBits itself.
''' </summary>
<DataContract()>
Public Class MasterCalendarSlot
  Inherits TimespanModelBase

  'Private declarations
  Private m_MasterCalendarDay As MasterCalendarDay
  Private m_MasterCalendarDayID As Integer
  Private m_WICStaff As WICStaff
  Private m_GenericStaffRole As GenericStaffRole
  Private m_CanHandleHighRisk As Boolean
  Private m_CanBeBookedOnline As Boolean
  Private m_AvailabilityBits As Byte()
  Private m_OpenAccessBits As Byte()
  Private m_IsOverbooking As Boolean
  Private m_WICStaffID As Nullable(Of Integer)
  Private m_GenericStaffRoleID As Nullable(Of Integer)
  Private m_Languages As List(Of MasterCalendarSlotLanguage)
  Private m_Appointments As List(Of Appointment)
  Private m_AppointmentTypes As List(Of MasterCalendarSlotAppointmentType)
  Private m_OneSec As New TimeSpan(0, 0, 1)

  <DataMember()>
  Public Property MasterCalendarDayID() As Integer
    Get
      Return m_MasterCalendarDayID
    End Get
    Set(ByVal value As Integer)
      m_MasterCalendarDayID = value
    End Set
  End Property

  ''' <summary>
  ''' One second before EndTime, so the value stays inside the slot's last 15-minute block instead
  ''' of landing on the start of the next. For example, an EndTime of 10:00 gives 09:59:59.
  ''' </summary>
  Public ReadOnly Property CalculationsEndTime() As TimeSpan
    Get
      Return EndTime.Add(-m_OneSec)
    End Get
  End Property

  <DataMember()>
  Public Property CanHandleHighRisk() As Boolean
    Get
      Return m_CanHandleHighRisk
    End Get
    Set(ByVal value As Boolean)
      m_CanHandleHighRisk = value
    End Set
  End Property

  <DataMember()>
  Public Property CanBeBookedOnline() As Boolean
    Get
      Return m_CanBeBookedOnline
    End Get
    Set(ByVal value As Boolean)
      m_CanBeBookedOnline = value
    End Set
  End Property

  <DataMember()>
  Public Property IsOverbooking() As Boolean
    Get
      Return m_IsOverbooking
    End Get
    Set(ByVal value As Boolean)
      m_IsOverbooking = value
    End Set
  End Property

  <DataMember()>
  Public Property AvailabilityBits() As Byte()
    Get
      Return m_AvailabilityBits
    End Get
    Set(ByVal value As Byte())
      m_AvailabilityBits = value
    End Set
  End Property

  <DataMember()>
  Public Property OpenAccessBits() As Byte()
    Get
      Return m_OpenAccessBits
    End Get
    Set(ByVal value As Byte())
      m_OpenAccessBits = value
    End Set
  End Property

  <DataMember()>
  Public Property WICStaffID() As Nullable(Of Integer)
    Get
      Return m_WICStaffID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      m_WICStaffID = value
    End Set
  End Property

  <DataMember()>
  Public Property GenericStaffRoleID() As Nullable(Of Integer)
    Get
      Return m_GenericStaffRoleID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      m_GenericStaffRoleID = value
    End Set
  End Property

  Public ReadOnly Property WICStaff() As WICStaff
    Get
      ' Loaded once and cached. Changing WICStaffID later does not clear the cached object. An ID
      ' of zero, or no ID, yields Nothing.
      If m_WICStaffID.HasValue AndAlso m_WICStaffID.Value > 0 AndAlso m_WICStaff Is Nothing Then
        m_WICStaff = AppointmentModule.GetWICStaff(m_WICStaffID.Value)
      End If
      Return m_WICStaff
    End Get
  End Property

  Public ReadOnly Property GenericStaffRole() As GenericStaffRole
    Get
      ' Same caching rule as WICStaff: a later GenericStaffRoleID change is not reflected here.
      If m_GenericStaffRoleID.HasValue AndAlso m_GenericStaffRoleID.Value > 0 AndAlso m_GenericStaffRole Is Nothing Then
        m_GenericStaffRole = AppointmentModule.GetGenericStaffRole(m_GenericStaffRoleID.Value)
      End If
      Return m_GenericStaffRole
    End Get
  End Property

  Public Property MasterCalendarDay() As MasterCalendarDay
    Get
      ' Loaded lazily by ID. Setting Nothing keeps the old ID, so the next read loads the day
      ' again.
      If m_MasterCalendarDay Is Nothing AndAlso m_MasterCalendarDayID > 0 Then
        m_MasterCalendarDay = AppointmentModule.GetMasterCalendarDayByID(m_MasterCalendarDayID)
      End If
      Return m_MasterCalendarDay
    End Get
    Set(ByVal value As MasterCalendarDay)
      m_MasterCalendarDay = value
      If value IsNot Nothing Then
        m_MasterCalendarDayID = value.ID
      End If
    End Set
  End Property

  <DataMember()>
  Public Property AppointmentTypes() As List(Of MasterCalendarSlotAppointmentType)
    Get
      Return m_AppointmentTypes
    End Get
    Set(ByVal value As List(Of MasterCalendarSlotAppointmentType))
      m_AppointmentTypes = value
    End Set
  End Property

  <DataMember()>
  Public Property Languages() As List(Of MasterCalendarSlotLanguage)
    Get
      Return m_Languages
    End Get
    Set(ByVal value As List(Of MasterCalendarSlotLanguage))
      m_Languages = value
    End Set
  End Property

  <DataMember()>
  Public Property Appointments() As List(Of Appointment)
    Get
      Return m_Appointments
    End Get
    Set(ByVal value As List(Of Appointment))
      m_Appointments = value
    End Set
  End Property

  Public Shared Function GetMasterCalendarSlotsForSelectedDates(ByVal ClinicId As Integer, ByVal SelectedDates As List(Of Date)) As List(Of Tuple(Of Date, List(Of MasterCalendarSlot)))
    Return DataServicesFactory.GetAppointmentDataService().GetMasterCalendarSlotsForSelectedDates(ClinicId, SelectedDates)
  End Function

  Public Function IsAvailable(ByVal RequiredStartTime As TimeSpan, ByVal RequiredEndTime As TimeSpan) As Boolean
    'Do the past time check for today's slots so that the slots in the past will show as booked to the app.
    DoPastTimeCheck()

    ' Both ends must fall on 15-minute boundaries. Both 09:10 and 09:07:30 (remainder 7.5 minutes)
    ' throw.
    If (RequiredStartTime.TotalMinutes Mod 15) > 0 OrElse (RequiredEndTime.TotalMinutes Mod 15) > 0 Then
      Throw New ArgumentException("Invalid argument")
    End If

    Dim retVal As Boolean = True

    ' Blocks already past today were cleared by DoPastTimeCheck above, so they read as unavailable
    ' here.
    Dim lstIndex As List(Of Integer) = AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(RequiredStartTime, RequiredEndTime)

    'Our availability is defined by only one slot
    If RequiredStartTime.TotalMinutes < Me.StartTime.TotalMinutes OrElse RequiredStartTime.TotalMinutes >= Me.EndTime.TotalMinutes OrElse
       RequiredEndTime.TotalMinutes <= Me.StartTime.TotalMinutes OrElse RequiredEndTime.TotalMinutes > Me.EndTime.TotalMinutes Then
      ' The whole request must lie inside this slot: the start in [StartTime, EndTime) and the end
      ' in (StartTime, EndTime]. Partial overlap is reported as unavailable, not as an error.
      Return False
    End If

    'Get The start position of this Calendar Slot
    Dim StartPos As Integer = Me.StartTime.TotalMinutes / 15

    ' Positions in lstIndex are absolute for the day. Subtracting the slot's first position gives
    ' the array position. For a slot at 08:00, StartPos is 32, so index 34 reads
    ' AvailabilityBits(2).
    For Each Index As Integer In lstIndex
      If AvailabilityBits(Index - StartPos) = 0 Then
        retVal = False
        Exit For
      End If
    Next

    ' Even when every requested block is available, a request that touches walk-in time must still
    ' leave room for every open-access period elsewhere in the slot.
    If retVal = True AndAlso Me.IsOpenAccessDefined Then
      'Special Case
      Dim blnOAB As Boolean = False
      For Each Index As Integer In lstIndex
        If OpenAccessBits(Index - StartPos) = 1 Then
          blnOAB = True
          Exit For
        End If
      Next

      If blnOAB Then
        Dim AvailabilityBitCopyToModify As String = Me.AvailabilityBits.ToStringValue
        Dim strRequiredDuration As String = AppointmentModule.MarkTimeSpanAsAvailable(RequiredEndTime - RequiredStartTime)
        'Make the required duration as not available so that we can avoid matching in the Reservation bits if any.
        strRequiredDuration = strRequiredDuration.Replace(CType(1, Byte).ToString(), CType(0, Byte).ToString())
        AvailabilityBitCopyToModify = AvailabilityBitCopyToModify.Remove(lstIndex(0) - StartPos, strRequiredDuration.Length).Insert(lstIndex(0) - StartPos, strRequiredDuration)
        'Get the available contigious slot which is greater than 15 min
        Dim FifteenMinDuration As New TimeSpan(0, 15, 0)
        Dim lstOATimes As List(Of TimeSlot) = GetOpenAccessTimes(FifteenMinDuration)

        ' A single open-access period longer than 15 minutes is split into one TimeSlot per bit
        ' index, so each block can be matched on its own.
        If lstOATimes IsNot Nothing AndAlso lstOATimes.Count = 1 AndAlso (lstOATimes(0).EndTime - lstOATimes(0).StartTime).TotalMinutes > 15 Then
          Dim lstNewIndex As List(Of Integer) = AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(lstOATimes(0).StartTime, lstOATimes(0).EndTime)
          lstOATimes.Clear()
          For Each NewIndex As Integer In lstNewIndex
            lstOATimes.Add(AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(NewIndex))
          Next
        End If

        'Now go through the open access times and if the availability bit copy contains the time, mark it as not available in the copy else make retval as false
        For Each TS As TimeSlot In lstOATimes.OrderByDescending(Function(_I) (_I.EndTime - _I.StartTime).TotalMinutes)
          ' Longest periods are matched first, so short ones cannot use up the only run long
          ' enough for a long one. Any period with no matching run in the copy makes the request
          ' unavailable.
          Dim dtS As TimeSlot = TS
          Dim strTS As String = AppointmentModule.MarkTimeSpanAsAvailable(dtS.EndTime - dtS.StartTime)
          Dim iIndexstrTS As Integer = AvailabilityBitCopyToModify.IndexOf(strTS)
          If iIndexstrTS < 0 Then
            retVal = False
            Exit For
          Else
            strTS = strTS.Replace(CType(1, Byte).ToString(), CType(0, Byte).ToString())
            AvailabilityBitCopyToModify = AvailabilityBitCopyToModify.Remove(iIndexstrTS, strTS.Length).Insert(iIndexstrTS, strTS)
          End If
        Next
      End If
    End If

    Return retVal
  End Function

  ''' <summary>
  ''' This method tells the user whether the minimum duration of the appointment types can be marked as available
  ''' in this slot or not
  ''' </summary>
  ''' <returns>True if Slot cannot fit the required duration, false otherwise</returns>
  Public Function IsCompletelyBooked() As Boolean
    ' MinimumTime is taken as minutes. AppointmentTypes must be non-empty, because Min throws on
    ' an empty sequence.
    Dim RequiredDuration As New TimeSpan(0, AppointmentTypes.Min(Function(_AT) _AT.AppointmentType.MinimumTime), 0)
    Dim strSlotBits As String = GetAvailabilityBitsAfterOpenAcess.ToStringValue
    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsAvailable(RequiredDuration)
    Return Not strSlotBits.Contains(strDurationToSearch)
  End Function

  ''' <summary>
  ''' This method tells the user whether his required duration can be marked as available
  ''' in this slot or not
  ''' </summary>
  ''' <param name="AppointmentDuration">Required Duration</param>
  ''' <returns>True if Slot cannot fit the required duration, false otherwise</returns>
  Public Function IsCompletelyBooked(ByVal AppointmentDuration As TimeSpan) As Boolean
    'Do the past time check for today's slots so that the slots in the past will show as booked to the app.
    DoPastTimeCheck()
    ' The raw bits are checked first as an early exit. The open-access adjustment only turns 1s
    ' into 0s, so a duration missing from the raw bits cannot appear after it.
    Dim strSlotBits As String = AvailabilityBits.ToStringValue
    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
    If (Not strSlotBits.Contains(strDurationToSearch)) Then
      Return True
    End If
    'Add the check for open access also if Open access is defined
    If Not IsOpenAccessDefined() Then
      Return False
    End If
    strSlotBits = GetAvailabilityBitsAfterOpenAcess().ToStringValue
    Return Not strSlotBits.Contains(strDurationToSearch)
  End Function

  Public Function GetAvailableTimes(ByVal AppointmentDuration As TimeSpan) As List(Of TimeSlot)
    Dim lstTime As New List(Of TimeSlot)

    Dim ts As New TimeSlot
    Dim TS_StartTime As TimeSpan = StartTime

    While ts IsNot Nothing
      ' Each found slot's EndTime becomes the next search start, so results are back to back and
      ' never overlap. The loop ends when the search returns Nothing, which includes the start
      ' reaching the slot end.
      ts = GetNextAvailableTimeAfterOpenAccessReservation(TS_StartTime, AppointmentDuration)
      If ts IsNot Nothing AndAlso ts.StartTime > TimeSpan.MinValue Then
        TS_StartTime = ts.EndTime
        lstTime.Add(ts)
      End If
    End While

    Return lstTime
  End Function

  Public Function GetAvailableTimes() As List(Of TimeSlot)
    Dim lstTime As New List(Of TimeSlot)
    Dim strAvailabilityBits As String = GetAvailabilityBitsAfterOpenAcess.ToStringValue

    ' A slot with no unavailable block is returned whole, without searching.
    If strAvailabilityBits.IndexOf(CByte(0)) < 0 Then
      lstTime.Add(New TimeSlot() With {.StartTime = Me.StartTime, .EndTime = Me.EndTime})
      Return lstTime
    End If

    Dim strSlotBitsLen As Integer = strAvailabilityBits.Length

    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsAvailable(New TimeSpan(0, Me.AppointmentTypes.Min(Function(_AT) _AT.AppointmentType.MinimumTime), 0))
    Dim strDurationToSearchLen As Integer = strDurationToSearch.Length

    Dim iIndex As Integer = 0
    Dim StartPos As Integer = 0
    Dim EndPos As Integer = 0

    'Get The start position of this Calendar Slot
    Dim BitSet As Integer = Me.StartTime.TotalMinutes / 15

    Do Until StartPos > strSlotBitsLen
      Dim slot As TimeSlot
      iIndex = strAvailabilityBits.IndexOf(strDurationToSearch, StartPos)
      ' Each hit is widened up to the next unavailable block, so results are maximal free runs at
      ' least the minimum appointment length long. For example, bits 1110111 with a two-block
      ' search string give positions 0–2 and 4–6.
      If iIndex >= StartPos Then
        'Now find the consecutive zero's after the available time
        EndPos = strAvailabilityBits.IndexOf(CByte(0).ToString(), iIndex)
        If EndPos > iIndex Then 'Means some consecutive '0's found and now my time goes from iIndex till EndPos - 1 position
          'I will return the new slot then
          slot = New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(EndPos + BitSet - 1).EndTime}
          lstTime.Add(slot)
          StartPos = EndPos
        Else
          'This is the last of the consecutive available times
          slot = New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(strSlotBitsLen + BitSet - 1).EndTime}
          lstTime.Add(slot)
          Exit Do
        End If
      Else
        Exit Do
      End If
    Loop

    Return lstTime
  End Function

  Public Function GetAvailableTimesWithFullLength(ByVal AppointmentDuration As TimeSpan) As List(Of TimeSlot)
    Dim lstTime As New List(Of TimeSlot)
    Dim strAvailabilityBits As String = GetAvailabilityBitsAfterOpenAcess.ToStringValue

    ' Same search as GetAvailableTimes(), but each run must hold the caller's duration rather than
    ' the minimum appointment length. Runs are still returned at their full length.
    If strAvailabilityBits.IndexOf(CByte(0)) < 0 Then
      lstTime.Add(New TimeSlot() With {.StartTime = Me.StartTime, .EndTime = Me.EndTime})
      Return lstTime
    End If

    Dim strSlotBitsLen As Integer = strAvailabilityBits.Length

    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
    Dim strDurationToSearchLen As Integer = strDurationToSearch.Length

    Dim iIndex As Integer = 0
    Dim StartPos As Integer = 0
    Dim EndPos As Integer = 0

    'Get The start position of this Calendar Slot
    Dim BitSet As Integer = Me.StartTime.TotalMinutes / 15

    Do Until StartPos > strSlotBitsLen
      Dim slot As TimeSlot
      iIndex = strAvailabilityBits.IndexOf(strDurationToSearch, StartPos)
      If iIndex >= StartPos Then
        'Now find the consecutive zero's after the available time
        EndPos = strAvailabilityBits.IndexOf(CByte(0).ToString(), iIndex)
        If EndPos > iIndex Then 'Means some consecutive '0's found and now my time goes from iIndex till EndPos - 1 position
          'I will return the new slot then
          slot = New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(EndPos + BitSet - 1).EndTime}
          lstTime.Add(slot)
          StartPos = EndPos
        Else
          'This is the last of the consecutive available times
          slot = New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(strSlotBitsLen + BitSet - 1).EndTime}
          lstTime.Add(slot)
          Exit Do
        End If
      Else
        Exit Do
      End If
    Loop

    Return lstTime
  End Function

  Public Function GetOpenAccessTimes(ByVal OpenAccessDuration As TimeSpan) As List(Of TimeSlot)

    'Do the past time check for today's slots so that the slots in the past will show as booked to the app.
    DoPastTimeCheck()
    ' Searches OpenAccessBits the same way GetAvailableTimes() searches availability, returning
    ' maximal walk-in runs at least OpenAccessDuration long. DoPastTimeCheck clears only
    ' availability bits, so OpenAccessBits are read as stored.
    Dim lstOATime As New List(Of TimeSlot)
    Dim strOpenAccessBits As String = Me.OpenAccessBits.ToStringValue
    Dim strOpenAccessBitsLen As Integer = strOpenAccessBits.Length

    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsOpenAccess(OpenAccessDuration)
    Dim strDurationToSearchLen As Integer = strDurationToSearch.Length

    Dim iIndex As Integer = 0
    Dim StartPos As Integer = 0
    Dim EndPos As Integer = 0

    'Get The start position of this Calendar Slot
    Dim BitSet As Integer = Me.StartTime.TotalMinutes / 15

    Do Until StartPos > strOpenAccessBitsLen
      Dim slot As TimeSlot
      iIndex = strOpenAccessBits.IndexOf(strDurationToSearch, StartPos)
      If iIndex >= StartPos Then
        'Now find the consecutive zero's after the available time
        EndPos = strOpenAccessBits.IndexOf(CByte(0).ToString(), iIndex)
        If EndPos > iIndex Then 'Means some consecutive '0's found and now my time goes from iIndex till EndPos - 1 position
          'I will return the new slot then
          slot = New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(EndPos + BitSet - 1).EndTime}
          lstOATime.Add(slot)
          StartPos = EndPos
        Else
          'This is the last of the consecutive available times
          slot = New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(strOpenAccessBits.Length + BitSet - 1).EndTime}
          lstOATime.Add(slot)
          Exit Do
        End If
      Else
        Exit Do
      End If
    Loop

    Return lstOATime
  End Function

  Public Function GetFirstAvailableTime(ByVal AppointmentDuration As TimeSpan) As TimeSlot

    'Do the past time check for today's slots so that the slots in the past will show as not available to the app.
    DoPastTimeCheck()
    Dim iIndex As Integer = 0
    Dim AppointmentDurationInBits As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
    Dim strSlotBits As String = AvailabilityBits.ToStringValue
    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
    Dim strDurationToSearchLen As Integer = strDurationToSearch.Length
    Dim StartPos As Integer = 0

    'Get The start position of this Calendar Slot
    Dim BitSet As Integer = Me.StartTime.TotalMinutes / 15

    ' Returns Nothing when the duration does not fit. Otherwise the result starts at the earliest
    ' match in AvailabilityBits and spans exactly the searched length: a match at position 2 in a
    ' slot starting at 32 covers day positions 34 to 34 + length − 1.
    If Not IsCompletelyBooked(AppointmentDuration) Then
      iIndex = strSlotBits.IndexOf(strDurationToSearch, StartPos)
      Dim slot As New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet + (strDurationToSearchLen - 1)).EndTime}
      Return slot
    End If
    Return Nothing
  End Function

  Public Function GetNextAvailableTimeAfterOpenAccessReservation(ByVal FromTime As TimeSpan, ByVal AppointmentDuration As TimeSpan) As TimeSlot
    'The open access reservation bits and availability reservation bits should be 
    'or-ed so that the overlap happens properly if the openacess is reserved
    Dim strSlotBits As String = GetAvailabilityBitsAfterOpenAcess.ToStringValue
    Dim strSlotBitsLen As Integer = strSlotBits.Length

    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsAvailable(AppointmentDuration)
    Dim strDurationToSearchLen As Integer = strDurationToSearch.Length

    Dim iIndex As Integer = 0
    'Get The start position of this Calendar Slot
    Dim BitSet As Integer = Me.StartTime.TotalMinutes / 15

    ' FromTime becomes a position within this slot, rounded to the nearest block. It must lie
    ' between StartTime and EndTime, because IndexOf throws for a start below zero or past the
    ' string length. A FromTime equal to EndTime finds nothing.
    Dim StartBit As Integer = CInt(FromTime.TotalMinutes / 15) - BitSet
    iIndex = strSlotBits.IndexOf(strDurationToSearch, StartBit)
    If iIndex >= StartBit Then
      Dim slot As New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet + (strDurationToSearchLen - 1)).EndTime}
      Return slot
    End If
    Return Nothing
  End Function

  Public Function GetMinimumAvailableTimes() As List(Of TimeSlot)
    'Find the minimum time for all the AppointmentTypes and clone the slot to be returned
    Dim _minTimeSpanDuration As TimeSpan = TimeSpan.FromMinutes(AppointmentTypes.Min(Function(_AT) _AT.AppointmentType.MinimumTime))
    Dim lstTime As New List(Of TimeSlot)

    Dim strSlotBits As String = GetAvailabilityBitsAfterOpenAcess.ToStringValue()
    Dim strSlotBitsLen As Integer = strSlotBits.Length

    Dim strDurationToSearch As String = AppointmentModule.MarkTimeSpanAsAvailable(_minTimeSpanDuration)
    Dim strDurationToSearchLen As Integer = strDurationToSearch.Length

    Dim iIndex As Integer = 0
    Dim StartPos As Integer = 0

    'Get The start position of this Calendar Slot
    Dim BitSet As Integer = Me.StartTime.TotalMinutes / 15

    ' Unlike GetAvailableTimes(), runs are not widened. Each result is exactly the minimum length,
    ' and the next search starts right after it. A five-block run with a two-block minimum
    ' therefore gives two results and one unused block.
    Do Until StartPos > strSlotBitsLen
      Dim slot As TimeSlot
      iIndex = strSlotBits.IndexOf(strDurationToSearch, StartPos)
      If iIndex >= StartPos Then
        'Means we found the minimum time and now my time goes from iIndex till iIndex + (strDurationToSearchLen -1) position
        'I will return the new slot then
        slot = New TimeSlot() With {.StartTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet).StartTime, .EndTime = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(iIndex + BitSet + (strDurationToSearchLen - 1)).EndTime}
        lstTime.Add(slot)
        'Set the start pos to iIndex + strDurationToSearchLen
        StartPos = iIndex + strDurationToSearchLen
      Else
        Exit Do
      End If
    Loop

    Return lstTime
  End Function

  Public Function GetAvailabilityBitsAfterOpenAcess() As Byte()
    'Do datachecks for today's slots and set the bits for slots in the past as 0.
    DoPastTimeCheck()
    ' A block counts as available only when it is available and not reserved for walk-ins. For
    ' example, availability 1111 with open access 0110 gives 1001. OpenAccessBits must not be
    ' longer than AvailabilityBits.
    Dim AccessAfterClosure(AvailabilityBits.Length) As Byte
    AccessAfterClosure = CType(AvailabilityBits.Clone(), Byte())
    If Me.IsOpenAccessDefined Then
      Dim OABits() As Byte = OpenAccessBits

      For i As Integer = 0 To OpenAccessBits.Length - 1
        If AccessAfterClosure(i) = 1 Then
          If OABits(i) = 1 Then
            AccessAfterClosure(i) = 0
          End If
        End If
      Next
    End If
    Return AccessAfterClosure
  End Function

  Public Function CopyValues() As MasterCalendarSlot
    Dim NewTo As New MasterCalendarSlot

    ' Shallow copy. The lists and both bit arrays are shared with the original, so DoPastTimeCheck
    ' on either one changes both.
    With NewTo
      .ID = Me.ID
      .StartTime = Me.StartTime
      .EndTime = Me.EndTime
      .Appointments = Me.Appointments
      .Languages = Me.Languages
      .MasterCalendarDayID = Me.MasterCalendarDayID
      .WICStaffID = Me.WICStaffID
      .GenericStaffRoleID = Me.GenericStaffRoleID
      .IsOverbooking = Me.IsOverbooking
      .AvailabilityBits = Me.AvailabilityBits
      .OpenAccessBits = Me.OpenAccessBits
      .AppointmentTypes = Me.AppointmentTypes
      .CanBeBookedOnline = Me.CanBeBookedOnline
      .CanHandleHighRisk = Me.CanHandleHighRisk

      ' Copied only when already loaded, so copying never triggers a lookup. The copy can still
      ' load the day later from MasterCalendarDayID.
      If Not m_MasterCalendarDay Is Nothing Then
        .MasterCalendarDay = Me.MasterCalendarDay
      End If
    End With
    Return NewTo
  End Function

  Private Sub DoPastTimeCheck()
    ' Applies only to slots on today's date. MasterCalendarDay must resolve, or reading
    ' CalendarDate throws.
    If Date.Equals(Me.MasterCalendarDay.CalendarDate, TormevoDate.Today.Date) Then
      Dim CurrentTime As TimeSpan = TormevoDateTime.TimeOfDay()
      Dim minutes As Integer = CInt(CurrentTime.TotalMinutes)
      Dim remainder As Integer
      Math.DivRem(minutes, 15, remainder)
      ' Rounds up to the next 15-minute boundary so the block in progress counts as past. For
      ' example, 10:07 becomes 10:15, and 10:15 stays as it is.
      If remainder > 0 Then
        minutes += 15 - remainder
        CurrentTime = New TimeSpan(0, minutes, 0)
      End If

      'If within working hours then fill bits upto that point as 0
      If StartTime.Ticks < CurrentTime.Ticks AndAlso EndTime.Ticks <= CurrentTime.Ticks Then
        ' The slot has already ended, so every block is cleared. A slot starting at or after the
        ' rounded time is left untouched.
        For i As Integer = 0 To AvailabilityBits.Length - 1
          AvailabilityBits(i) = 0
        Next
      ElseIf StartTime.Ticks < CurrentTime.Ticks AndAlso EndTime.Ticks > CurrentTime.Ticks Then
        ' The slot is in progress, so blocks from StartTime up to the rounded current time are
        ' cleared.
        MarkTimeSpanAsNotAvailable(StartTime, CurrentTime)
      End If

    End If

  End Sub

  Public Sub MarkTimeSpanAsAvailable(ByVal DurationStartTime As TimeSpan, ByVal DurationEndTime As TimeSpan)
    Dim lstIndex As New List(Of Integer)
    ' Both times must lie within this slot. Positions outside AvailabilityBits throw
    ' IndexOutOfRangeException.
    Dim StartPos As Integer = StartTime.TotalMinutes / 15
    lstIndex = AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(DurationStartTime, DurationEndTime)
    For Each Index As Integer In lstIndex
      AvailabilityBits(Index - StartPos) = 1
    Next
  End Sub
  Public Sub MarkTimeSpanAsNotAvailable(ByVal DurationStartTime As TimeSpan, ByVal DurationEndTime As TimeSpan)
    Dim lstIndex As New List(Of Integer)
    ' Same range rule as MarkTimeSpanAsAvailable.
    Dim StartPos As Integer = StartTime.TotalMinutes / 15
    lstIndex = AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(DurationStartTime, DurationEndTime)
    For Each Index As Integer In lstIndex
      AvailabilityBits(Index - StartPos) = 0
    Next
  End Sub
  Private Function IsOpenAccessDefined() As Boolean
    ' True only when at least one block is marked for walk-ins and the day is not within its
    ' open-access window. Otherwise callers skip every open-access adjustment.
    If OpenAccessBits IsNot Nothing AndAlso OpenAccessBits.Length > 0 AndAlso CType(OpenAccessBits, Byte()).ToStringValue.Contains(CType(1, Byte).ToString) AndAlso Not MasterCalendarDay.IsWithinOpenAccessWindow Then
      Return True
    End If
    Return False
  End Function


End Class

<DataContract()>
Public Class MasterCalendarSlotLanguage
  Inherits ModelBase

  Private m_MasterCalendarSlotID As Integer
  Private m_lkLanguageSpokenID As Integer

  Private m_LanguageSpoken As LanguageSpoken

  <DataMember()>
  Public Property MasterCalendarSlotID() As Integer
    Get
      Return m_MasterCalendarSlotID
    End Get
    Set(ByVal value As Integer)
      m_MasterCalendarSlotID = value
    End Set
  End Property

  <DataMember()>
  Public Property lkLanguageSpokenID() As Integer
    Get
      Return m_lkLanguageSpokenID
    End Get
    Set(ByVal value As Integer)
      m_lkLanguageSpokenID = value
    End Set
  End Property

  Public Property LanguageSpoken() As LanguageSpoken
    Get
      ' Looked up from the configured languages. SingleOrDefault throws if two entries share the
      ' ID. If none matches, Nothing is returned and the lookup repeats on the next read.
      If m_LanguageSpoken Is Nothing AndAlso lkLanguageSpokenID > 0 Then
        m_LanguageSpoken = Configuration.Current.LanguagesSpoken.Where(Function(_LS) _LS.ID = lkLanguageSpokenID).SingleOrDefault
      End If
      Return m_LanguageSpoken
    End Get
    Set(ByVal value As LanguageSpoken)
      m_LanguageSpoken = value
    End Set
  End Property

End Class
