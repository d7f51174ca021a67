''' <summary>
'''  Model Class for OutreachOrganizationHoursOfOperation.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class OutreachOrganizationHoursOfOperation
    Inherits ModelBase

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Shadows Property ID() As Integer
        Get
            ' Shadows hides the inherited ID instead of overriding it. Code that holds this
            ' object as a ModelBase reads and writes the base member, not _ID, and the two
            ' values are independent.
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property
    Private _ID As Integer

    ''' <summary>
    ''' Gets or sets the OutreachOrganizationID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property OutreachOrganizationID() As Nullable(Of Integer)
        Get
            ' Both this and OutreachOrganizationSiteID are nullable, so a row can exist with
            ' either, both or neither set. Nothing here enforces which one applies.
            Return _OutreachOrganizationID
        End Get
        Set(value As Nullable(Of Integer))
            _OutreachOrganizationID = value
        End Set
    End Property
    Private _OutreachOrganizationID As Nullable(Of Integer)

    ''' <summary>
    ''' Gets or sets the OutreachOrganizationSiteID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property OutreachOrganizationSiteID() As Nullable(Of Integer)
        Get
            Return _OutreachOrganizationSiteID
        End Get
        Set(value As Nullable(Of Integer))
            _OutreachOrganizationSiteID = value
        End Set
    End Property
    Private _OutreachOrganizationSiteID As Nullable(Of Integer)

    ''' <summary>
    ''' Gets or sets the DayOfWeek
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property DayOfWeek() As Short
        Get
            ' Inside this class the name DayOfWeek means this Short property, not
            ' System.DayOfWeek. No range check is made, so any Short is accepted.
            Return _DayOfWeek
        End Get
        Set(value As Short)
            _DayOfWeek = value
        End Set
    End Property
    Private _DayOfWeek As Short

    ''' <summary>
    ''' Gets or sets the StartTime
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property StartTime() As Nullable(Of Short)
        Get
            ' StartTime and EndTime are nullable and unchecked. Nothing here keeps StartTime
            ' before EndTime or ties either of them to Closed or TwentyFourHour.
            Return _StartTime
        End Get
        Set(value As Nullable(Of Short))
            _StartTime = value
        End Set
    End Property
    Private _StartTime As Nullable(Of Short)

    ''' <summary>
    ''' Gets or sets the EndTime
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property EndTime() As Nullable(Of Short)
        Get
            Return _EndTime
        End Get
        Set(value As Nullable(Of Short))
            _EndTime = value
        End Set
    End Property
    Private _EndTime As Nullable(Of Short)

    ''' <summary>
    ''' Gets or sets the Closed
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property Closed() As Boolean
        Get
            Return _Closed
        End Get
        Set(value As Boolean)
            _Closed = value
        End Set
    End Property
    Private _Closed As Boolean

    ''' <summary>
    ''' Gets or sets the TwentyFourHour
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property TwentyFourHour() As Boolean
        Get
            Return _TwentyFourHour
        End Get
        Set(value As Boolean)
            _TwentyFourHour = value
        End Set
    End Property
    Private _TwentyFourHour As Boolean

#End Region


End Class
