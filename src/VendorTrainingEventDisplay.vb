''' <summary>
''' Holds a display copy of a training event. It is filled either property by property or from a
''' StaffEvent through the second constructor. Start and end times are not stored on this object.
''' They are forwarded to a TimespanBase that is created on first access. Two read-only properties
''' join those times to TormevoDate.Today to give full dates.
''' </summary>
Public Class VendorTrainingEventDisplay

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies each field once. Setting the start and end times here causes the TimespanBase holder
    ''' to be created.
    ''' </summary>
    Public Sub New(SE As StaffEvent)
        ID = SE.ID
        Title = SE.Title
        Description = SE.Description
        ScheduledDate = SE.ScheduledDate
        ScheduledStartTime = SE.ScheduledStartTime
        ScheduledEndTime = SE.ScheduledEndTime
        LocationText = SE.LocationText
        ' The StaffEvent flag is nullable, and a missing value is treated as not open.
        IsOpenEvent = SE.IsOpenEvent.GetValueOrDefault(False)
    End Sub

    Public Property ID As Integer
    Private m_IsVendorRegistered As Boolean
    Public Property IsVendorRegistered As Boolean
        Get
            Return m_IsVendorRegistered
        End Get
        Set(value As Boolean)
            m_IsVendorRegistered = value
        End Set
    End Property
    Public Property IsOpenEvent As Boolean

    Private m_Title As String
    Public Property Title As String
        Get
            Return m_Title
        End Get
        Set(value As String)
            m_Title = value
        End Set
    End Property

    Private m_ScheduledDate As Date
    Public Property ScheduledDate As Date
        Get
            Return m_ScheduledDate
        End Get
        Set(value As Date)
            m_ScheduledDate = value
        End Set
    End Property

    ''' <summary>
    ''' Uses today's date rather than ScheduledDate, with seconds set to zero. A 9:30 start gives
    ''' today at 09:30:00. Only the Hours and Minutes components are read, so any whole days in the
    ''' span are dropped. A negative span makes New Date throw.
    ''' </summary>
    Public ReadOnly Property StartTimeDate As Date
        Get
            With TormevoDate.Today
                Return New Date(.Year, .Month, .Day, ScheduledStartTime.Hours, ScheduledStartTime.Minutes, 0)
            End With
        End Get
    End Property

    ''' <summary>
    ''' Built the same way as StartTimeDate, using ScheduledEndTime.
    ''' </summary>
    Public ReadOnly Property EndTimeDate As Date
        Get
            With TormevoDate.Today
                Return New Date(.Year, .Month, .Day, ScheduledEndTime.Hours, ScheduledEndTime.Minutes, 0)
            End With
        End Get
    End Property

    Private m_LocationText As String
    Public Property LocationText As String
        Get
            Return m_LocationText
        End Get
        Set(value As String)
            m_LocationText = value
        End Set
    End Property

    Private m_Description As String
    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property


    Public Property ScheduledStartTime As TimeSpan
        Get
            Return ScheduledTimespanBaseObject.StartTime
        End Get
        Set(value As TimeSpan)
            ScheduledTimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Property ScheduledEndTime As TimeSpan
        Get
            Return ScheduledTimespanBaseObject.EndTime
        End Get
        Set(value As TimeSpan)
            ScheduledTimespanBaseObject.EndTime = value
        End Set
    End Property

    Private m_ScheduledTimespanBaseObject As TimespanBase

    ''' <summary>
    ''' Created on first read, so the time properties never dereference Nothing. Assigning Nothing
    ''' discards the stored times, and the next read starts from a new instance.
    ''' </summary>
    Public Property ScheduledTimespanBaseObject As TimespanBase
        Get
            If m_ScheduledTimespanBaseObject Is Nothing Then
                m_ScheduledTimespanBaseObject = New TimespanBase
            End If
            Return m_ScheduledTimespanBaseObject
        End Get
        Set(value As TimespanBase)
            m_ScheduledTimespanBaseObject = value
        End Set
    End Property


End Class
