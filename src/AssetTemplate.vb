' A template holding weekly asset timeslots and the assets it covers, plus an optional comment
' thread ID. Both lists are created on first read. SaveAssetTemplate sends the whole template to
' the data service, then writes the returned template ID and new slot IDs back onto the slots in
' list order.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class AssetTemplate : Inherits AppointmentTemplateBase

#Region "Fields"
    Private m_TimeSlots As List(Of AssetTemplateTimeSlot)
    Private m_Assets As List(Of AssetTemplateAsset)
    Private m_CommentThreadID As Nullable(Of Integer)
#End Region

#Region "Properties"

    <DataMember()> _
    Public Property CommentThreadID() As Nullable(Of Integer)
        Get
            Return m_CommentThreadID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_CommentThreadID = value
        End Set
    End Property

    <DataMember()> _
    Public Property TimeSlots() As List(Of AssetTemplateTimeSlot)
        Get
            If m_TimeSlots Is Nothing Then
                m_TimeSlots = New List(Of AssetTemplateTimeSlot)
            End If
            Return m_TimeSlots
        End Get

        Set(ByVal Value As List(Of AssetTemplateTimeSlot))
            m_TimeSlots = Value
        End Set
    End Property

    <DataMember()> _
      Public Property AssetTemplateAssets() As List(Of AssetTemplateAsset)
        Get
            If m_Assets Is Nothing Then
                m_Assets = New List(Of AssetTemplateAsset)
            End If
            Return m_Assets
        End Get
        Set(ByVal Value As List(Of AssetTemplateAsset))
            m_Assets = Value
        End Set
    End Property
#End Region

#Region "GetTimeSlots"
    ''' <summary>
    ''' Replaces the cached slot list with the slots the data service returns for this template's
    ''' ID, so unsaved changes to the old list are dropped from this object.
    ''' </summary>
    Public Function GetAllAssetTemplateTimeSlotsByTemplateID() As List(Of AssetTemplateTimeSlot)
        m_TimeSlots = DataServicesFactory.GetAppointmentDataService.GetAllAssetTemplateTimeSlotsByTemplateID(Me.ID)
        Return m_TimeSlots
    End Function
#End Region

#Region "Save/Update"

    ''' <summary>
    ''' Adds or updates the asset template and assigns the template ID
    ''' and the new timeslot IDs to its timeslots.
    ''' </summary>
    Public Function SaveAssetTemplate() As Integer

        Dim newSlotIDs As New List(Of Integer)

        ' The data service fills newSlotIDs through the list reference and returns the template
        ' ID, which becomes this object's ID. Returned IDs are matched to slots by position, so
        ' the list needs at least one entry per slot in the same order; for example, with three
        ' slots and IDs 41, 42 and 43, slot 0 gets 41. When no IDs come back, the slots keep their
        ' IDs and AssetTemplateID.
        ID = DataServicesFactory.GetAppointmentDataService.AddOrUpdateAssetTemplate(Me, newSlotIDs)
        If newSlotIDs.Count > 0 Then
            For i As Integer = 0 To TimeSlots.Count - 1
                TimeSlots.Item(i).AssetTemplateID = ID
                TimeSlots.Item(i).ID = newSlotIDs(i)
            Next
        End If
        Return ID
    End Function

#End Region

#Region "AddTimeSlots"

    ''' <summary>
    ''' Appends without checking for duplicate slots and without setting AssetTemplateID on the
    ''' added slots.
    ''' </summary>
    Public Sub AddAssetTemplateTimeSlots(ByVal timeslots As List(Of AssetTemplateTimeSlot))
        Me.TimeSlots.AddRange(timeslots)
    End Sub

#End Region

#Region "DeleteTimeSlots"

    Private Sub DeleteAssetTemplateTimeSlots(ByVal timeslots As List(Of AssetTemplateTimeSlot))
        ' Matches by ID only, so if any slot passed in has ID 0, every unsaved slot with ID 0 is
        ' removed.
        Me.TimeSlots.RemoveAll(Function(slot) timeslots.Any(Function(item) item.ID = slot.ID))

    End Sub
#End Region

End Class
