' Defines a weekly time slot of a nutrition education class template: its capacity figures,
' booking flags, optional day of week, and the topic, language, staff member and template it
' belongs to, plus its special-need and asset link lists. The base class supplies ID, StartTime
' and EndTime. Each related object is kept beside its integer ID; setting the object updates the
' ID, and most getters load the object from configuration, cache or AppointmentModule on first
' read. The two CopyValuesTo overloads copy every value onto another instance and give it fresh
' link objects.
Imports System.Runtime.Serialization

<DataContract()> Public Class NutritionEducationClassTemplateTimeSlot
    Inherits TimespanModelBase
    Private m_LanguageSpoken As Lookup.LanguageSpoken = Nothing
    Private m_LanguageSpokenID As Integer
    Private m_NutritionEducationClassTemplate As NutritionEducationClassTemplate
    Private m_NutritionEducationClassTemplateID As Integer
    Private m_NutritionEducationTopic As NutritionEducationTopic = Nothing
    Private m_NutritionEducationClassTemplateTimeSlotSpecialNeeds As New List(Of NutritionEducationClassTemplateTimeSlotSpecialNeed)
    Private m_NutritionEducationClassTemplateTimeSlotAssets As New List(Of NutritionEducationClassTemplateTimeSlotAsset)
    Private m_TopicID As Integer
    Private m_WICStaff As WICStaff = Nothing
    Private m_WICStaffID As Integer?
    ''' <summary>
    ''' Used only by CalculationsEndTime to step the end back by one second.
    ''' </summary>
    Dim m_OneSec As New TimeSpan(0, 0, 1)


    ''' <summary>
    ''' An EndTime of 10:00:00 yields 09:59:59, so an inclusive range test against this value does
    ''' not match a slot that starts exactly at 10:00:00.
    ''' </summary>
    Public ReadOnly Property CalculationsEndTime() As TimeSpan
        Get
            Return EndTime.Add(- m_OneSec)
        End Get
    End Property

    <DataMember()> Public Property DayOfWeek As Nullable(Of Integer)
    <DataMember()> Public Property Capacity As Integer
    <DataMember()> Public Property MaximumCapacity As Integer
    <DataMember()> Public Property OpenAccessSlots As Integer
    <DataMember()> Public Property CanHandleHighRisk As Boolean
    <DataMember()> Public Property CanBeBookedOnline As Boolean

    <DataMember()> Public Property LanguageSpokenID() As Integer
        Get
            Return m_LanguageSpokenID
        End Get
        Set(value As Integer)
            m_LanguageSpokenID = value
        End Set
    End Property
    Public Property LanguageSpoken() As Lookup.LanguageSpoken
        Get
            ' Loaded once from the configured language list; Single throws if no language, or more
            ' than one, has this ID. An ID of 0 returns Nothing. Once loaded or set, the object is
            ' returned as is, so changing LanguageSpokenID alone does not replace it.
            If Not LanguageSpokenID = 0 AndAlso m_LanguageSpoken Is Nothing Then m_LanguageSpoken = Configuration.Current.LanguagesSpoken.Where(Function(x) x.ID = LanguageSpokenID).Single
            Return m_LanguageSpoken
        End Get
        Set(value As Lookup.LanguageSpoken)
            m_LanguageSpoken = value
            ' Setting Nothing clears the object but keeps the old LanguageSpokenID, unlike the
            ' WICStaff setter, which clears its ID.
            If Not m_LanguageSpoken Is Nothing Then m_LanguageSpokenID = m_LanguageSpoken.ID
        End Set
    End Property

    <DataMember()> Public Property NutritionEducationClassTemplateID() As Integer
        Get
            Return m_NutritionEducationClassTemplateID
        End Get
        Set(value As Integer)
            m_NutritionEducationClassTemplateID = value
        End Set
    End Property

    <DataMember()> Public Property TopicID As Integer
        Get
            Return m_TopicID
        End Get
        Set(value As Integer)
            m_TopicID = value
        End Set
    End Property

    <DataMember()> Public Property WICStaffID() As Integer?
        Get
            Return m_WICStaffID
        End Get
        Set(value As Integer?)
            m_WICStaffID = value
        End Set
    End Property
    Public Property WICStaff() As WICStaff
        Get
            ' Looked up only when no object is held and the ID is positive, so Nothing, 0 and
            ' negative IDs all give Nothing without a call.
            If m_WICStaff Is Nothing AndAlso m_WICStaffID.HasValue AndAlso m_WICStaffID > 0 Then m_WICStaff = AppointmentModule.GetWICStaff(m_WICStaffID.Value)
            Return m_WICStaff
        End Get
        Set(value As WICStaff)
            m_WICStaff = value
            ' Assigning Nothing also clears WICStaffID, so copying a slot with no staff leaves the
            ' target with no staff ID.
            If Not m_WICStaff Is Nothing Then m_WICStaffID = m_WICStaff.ID Else m_WICStaffID = Nothing
        End Set
    End Property
    Public Property NutritionEducationTopic() As NutritionEducationTopic
        Get
            ' Loaded once from the cached topic list; Single throws when TopicID is not in that
            ' list, so a nonzero TopicID must name a cached topic.
            If m_NutritionEducationTopic Is Nothing AndAlso Not TopicID = 0 Then m_NutritionEducationTopic = Cache.RetrieveList(Of NutritionEducationTopic)(0).Single(Function(_T) _T.ID = TopicID)
            Return m_NutritionEducationTopic
        End Get
        Set(value As NutritionEducationTopic)
            m_NutritionEducationTopic = value
            If Not value Is Nothing Then TopicID = value.ID
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty list, but the setter accepts Nothing, and CopyValuesTo would then fail
    ''' when it loops over it.
    ''' </summary>
    <DataMember()> Public Property NutritionEducationClassTemplateTimeSlotSpecialNeeds() As List(Of NutritionEducationClassTemplateTimeSlotSpecialNeed)
        Get
            Return m_NutritionEducationClassTemplateTimeSlotSpecialNeeds
        End Get
        Set(value As List(Of NutritionEducationClassTemplateTimeSlotSpecialNeed))
            m_NutritionEducationClassTemplateTimeSlotSpecialNeeds = value
        End Set
    End Property
    <DataMember()> Public Property NutritionEducationClassTemplateTimeSlotAssets() As List(Of NutritionEducationClassTemplateTimeSlotAsset)
        Get
            Return m_NutritionEducationClassTemplateTimeSlotAssets
        End Get
        Set(value As List(Of NutritionEducationClassTemplateTimeSlotAsset))
            m_NutritionEducationClassTemplateTimeSlotAssets = value
        End Set
    End Property

    Public Property NutritionEducationClassTemplate() As NutritionEducationClassTemplate
        Get
            Return m_NutritionEducationClassTemplate
        End Get
        Set(value As NutritionEducationClassTemplate)
            m_NutritionEducationClassTemplate = value
            ' Assigning Nothing keeps the previous NutritionEducationClassTemplateID.
            If Not m_NutritionEducationClassTemplate Is Nothing Then m_NutritionEducationClassTemplateID = m_NutritionEducationClassTemplate.ID
        End Set
    End Property

    ''' <summary>
    ''' Copies onto an existing instance rather than returning a new one. The template is copied
    ''' through its property, so the target's template ID comes from that object, and it keeps its
    ''' own ID when the template is Nothing.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef TimeSlot As NutritionEducationClassTemplateTimeSlot)
        With TimeSlot
            .ID = Me.ID
            .NutritionEducationClassTemplate = Me.NutritionEducationClassTemplate
            .TopicID = Me.TopicID
            ' Reading Me.NutritionEducationTopic runs the lazy cache lookup, so an unknown nonzero
            ' TopicID throws here. A non-null topic then sets the target's TopicID again.
            .NutritionEducationTopic = Me.NutritionEducationTopic
            .StartTime = Me.StartTime
            .EndTime = Me.EndTime
            .DayOfWeek = Me.DayOfWeek
            .Capacity = Me.Capacity
            .MaximumCapacity = Me.MaximumCapacity
            .OpenAccessSlots = Me.OpenAccessSlots
            .CanHandleHighRisk = Me.CanHandleHighRisk
            .CanBeBookedOnline = Me.CanBeBookedOnline
            ' Only the ID is copied; the target resolves its own language object on first read,
            ' unless it already holds one.
            .LanguageSpokenID = Me.LanguageSpokenID
            ' Reading Me.WICStaff may call AppointmentModule.GetWICStaff. The setter then copies
            ' the staff ID, or clears the target's ID when there is no staff member.
            .WICStaff = Me.WICStaff

            'Make a copy of the assets
            Dim _Assets As New List(Of NutritionEducationClassTemplateTimeSlotAsset)
            For Each _A In NutritionEducationClassTemplateTimeSlotAssets
                ' New link objects carry the same ID, AssetID and time slot ID, so later edits to
                ' the target's list leave this slot's list untouched. No other values of the links
                ' are copied.
                Dim _NewAsset As New NutritionEducationClassTemplateTimeSlotAsset() With {.ID = _A.ID,
                                                                            .AssetID = _A.AssetID,
                                                                            .NutritionEducationClassTemplateTimeSlotID = _A.NutritionEducationClassTemplateTimeSlotID}
                _Assets.Add(_NewAsset)
            Next
            .NutritionEducationClassTemplateTimeSlotAssets = _Assets

            'Make a copy of the SpecialNeeds
            Dim _SNs As New List(Of NutritionEducationClassTemplateTimeSlotSpecialNeed)
            ' The special needs are rebuilt the same way as the assets, copying ID, SpecialNeedID
            ' and the time slot ID into new objects.
            For Each _SN In NutritionEducationClassTemplateTimeSlotSpecialNeeds
                Dim _NewSN As New NutritionEducationClassTemplateTimeSlotSpecialNeed() With {.ID = _SN.ID,
                                                                            .SpecialNeedID = _SN.SpecialNeedID,
                                                                            .NutritionEducationClassTemplateTimeSlotID = _SN.NutritionEducationClassTemplateTimeSlotID}
                _SNs.Add(_NewSN)
            Next
            .NutritionEducationClassTemplateTimeSlotSpecialNeeds = _SNs
        End With
    End Sub

    ''' <summary>
    ''' Works like the first overload, except the target is attached to the given template rather
    ''' than this slot's template. Its template ID therefore becomes Template.ID, unless Template is
    ''' Nothing.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef TimeSlot As NutritionEducationClassTemplateTimeSlot, ByRef Template As NutritionEducationClassTemplate)
        With TimeSlot
            .ID = Me.ID
            .NutritionEducationClassTemplate = Template
            .TopicID = Me.TopicID
            .NutritionEducationTopic = Me.NutritionEducationTopic
            .StartTime = Me.StartTime
            .EndTime = Me.EndTime
            .DayOfWeek = Me.DayOfWeek
            .Capacity = Me.Capacity
            .MaximumCapacity = Me.MaximumCapacity
            .OpenAccessSlots = Me.OpenAccessSlots
            .CanHandleHighRisk = Me.CanHandleHighRisk
            .CanBeBookedOnline = Me.CanBeBookedOnline
            .LanguageSpokenID = Me.LanguageSpokenID
            .WICStaff = Me.WICStaff

            'Make a copy of the assets
            Dim _Assets As New List(Of NutritionEducationClassTemplateTimeSlotAsset)
            For Each _A In NutritionEducationClassTemplateTimeSlotAssets
                Dim _NewAsset As New NutritionEducationClassTemplateTimeSlotAsset() With {.ID = _A.ID,
                                                                            .AssetID = _A.AssetID,
                                                                            .NutritionEducationClassTemplateTimeSlotID = _A.NutritionEducationClassTemplateTimeSlotID}
                _Assets.Add(_NewAsset)
            Next
            .NutritionEducationClassTemplateTimeSlotAssets = _Assets

            'Make a copy of the SpecialNeeds
            Dim _SNs As New List(Of NutritionEducationClassTemplateTimeSlotSpecialNeed)
            For Each _SN In NutritionEducationClassTemplateTimeSlotSpecialNeeds
                Dim _NewSN As New NutritionEducationClassTemplateTimeSlotSpecialNeed() With {.ID = _SN.ID,
                                                                            .SpecialNeedID = _SN.SpecialNeedID,
                                                                            .NutritionEducationClassTemplateTimeSlotID = _SN.NutritionEducationClassTemplateTimeSlotID}
                _SNs.Add(_NewSN)
            Next
            .NutritionEducationClassTemplateTimeSlotSpecialNeeds = _SNs
        End With
    End Sub
End Class
