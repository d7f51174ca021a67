' Describes a task type and keeps its ReminderAlertTasks collection in step with each task's
' WICTaskType back-reference. The collection is created on first read as a FixupCollection whose
' CollectionChanged event runs FixupReminderAlertTasks. Adding a task therefore points it at this
' type, and removing one clears that link. GetTaskType and GetAllTaskType load instances through
' the common data service.
Imports System.Collections.Specialized
Imports System.Runtime.Serialization

Public Class WICTaskType
    Inherits ModelBase

    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property Description As String

    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property DefaultPriority As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property NavPageID As Nullable(Of Integer)

    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property NavPage As NavPage

    Public Overridable Property ReminderAlertTasks As ICollection(Of ReminderAlertTask)
        Get
            If m_ReminderAlertTasks Is Nothing Then
                Dim newCollection As New FixupCollection(Of ReminderAlertTask)
                AddHandler newCollection.CollectionChanged, AddressOf FixupReminderAlertTasks
                m_ReminderAlertTasks = newCollection
            End If
            Return m_ReminderAlertTasks
        End Get
        Set(ByVal value As ICollection(Of ReminderAlertTask))
            ' Replacing the collection moves the handler: it is detached from the old
            ' FixupCollection, so later edits there no longer touch this type. It is attached to
            ' the new value only if that is a FixupCollection. Items already in the new collection
            ' are not fixed up, because only later changes raise the event.
            If m_ReminderAlertTasks IsNot value Then
                Dim previousValue As FixupCollection(Of ReminderAlertTask) = TryCast(m_ReminderAlertTasks, FixupCollection(Of ReminderAlertTask))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupReminderAlertTasks
                End If
                m_ReminderAlertTasks = value
                Dim newValue As FixupCollection(Of ReminderAlertTask) = TryCast(value, FixupCollection(Of ReminderAlertTask))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupReminderAlertTasks
                End If
            End If
        End Set
    End Property
    Private m_ReminderAlertTasks As ICollection(Of ReminderAlertTask)

    Private Sub FixupReminderAlertTasks(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            ' Each added item is cast to ReminderAlertTask as the loop reads it, so only such
            ' items may be put in the collection.
            For Each item As ReminderAlertTask In e.NewItems
                item.WICTaskType = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ReminderAlertTask In e.OldItems
                ' The link is cleared only while it still points here. A task already moved to
                ' another type keeps that type.
                If item.WICTaskType Is Me Then
                    item.WICTaskType = Nothing
                End If
            Next
        End If
    End Sub

#Region " Related Functions "
    Public Shared Function GetTaskType(TaskTypeID As Integer) As WICTaskType
        Dim _CommonDataService As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        Return _CommonDataService.GetTaskType(TaskTypeID)
    End Function
    Public Shared Function GetAllTaskType() As List(Of WICTaskType)
        Dim _CommonDataService As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        Return _CommonDataService.GetAllTaskType()
    End Function
#End Region
End Class
