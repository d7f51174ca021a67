' Holds a reminder's alert and sent dates and its message, and keeps its links to a WICTaskType
' and a Vendor consistent in both directions. Setting either navigation property removes the task
' from the previous owner's ReminderAlertTasks, adds it to the new owner's list if it is absent,
' and copies the owner's ID into the matching foreign key. Setting a foreign key to a value that
' differs from the attached object's ID first sets that object to Nothing, which removes the task
' from its list. The two shared methods hand batch updating and add-or-update to the common data
' service from DataServicesFactory.
Partial Public Class ReminderAlertTask
    Inherits ModelBase

    Public Overridable Property AlertDate As Nullable(Of DateTime)

    Public Overridable Property SentDate As Nullable(Of DateTime)

    Public Overridable Property Message As String

    Public Overridable Property VendorRelatedID As Int32

    Private _WICTaskTypeID As Int32
    Public Overridable Property WICTaskTypeID As Int32
        Get
            Return _WICTaskTypeID
        End Get
        Set(value As Int32)
            If Not [Object].Equals(_WICTaskTypeID, value) Then
                If Me.WICTaskType IsNot Nothing AndAlso Not [Object].Equals(Me.WICTaskType.ID, value) Then
                    Me.WICTaskType = Nothing
                End If
                _WICTaskTypeID = value
            End If
        End Set
    End Property

    Private _VendorID As Int32
    Public Overridable Property VendorID As Int32
        Get
            Return _VendorID
        End Get
        Set(value As Int32)
            If Not [Object].Equals(_VendorID, value) Then
                If Me.Vendor IsNot Nothing AndAlso Not [Object].Equals(Me.Vendor.ID, value) Then
                    Me.Vendor = Nothing
                End If
                _VendorID = value
            End If
        End Set
    End Property

    Private _WICTaskType As WICTaskType
    Public Overridable Property WICTaskType As WICTaskType
        Get
            Return _WICTaskType
        End Get
        Set(value As WICTaskType)
            If Not (Object.ReferenceEquals(_WICTaskType, value)) Then
                Dim previousValue As WICTaskType = _WICTaskType
                _WICTaskType = value
                FixupWICTaskType(previousValue)
            End If
        End Set
    End Property

    Private _Vendor As Vendor
    Public Overridable Property Vendor As Vendor
        Get
            Return _Vendor
        End Get
        Set(value As Vendor)
            If Not (Object.ReferenceEquals(_Vendor, value)) Then
                Dim previousValue As Vendor = _Vendor
                _Vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property

    Private Sub FixupWICTaskType(ByVal previousValue As WICTaskType)
        If Not (previousValue Is Nothing) AndAlso previousValue.ReminderAlertTasks.Contains(Me) Then
            previousValue.ReminderAlertTasks.Remove(Me)
        End If

        If (Me.WICTaskType IsNot Nothing) Then
            If Not (Me.WICTaskType.ReminderAlertTasks.Contains(Me)) Then
                Me.WICTaskType.ReminderAlertTasks.Add(Me)
            End If

            If (Not Object.Equals(Me.WICTaskTypeID, Me.WICTaskType.ID)) Then
                Me.WICTaskTypeID = Me.WICTaskType.ID
            End If
        End If
    End Sub

    Private Sub FixupVendor(ByVal previousValue As Vendor)
        If Not (previousValue Is Nothing) AndAlso previousValue.ReminderAlertTasks.Contains(Me) Then
            previousValue.ReminderAlertTasks.Remove(Me)
        End If

        If (Me.Vendor IsNot Nothing) Then
            If Not (Me.Vendor.ReminderAlertTasks.Contains(Me)) Then
                Me.Vendor.ReminderAlertTasks.Add(Me)
            End If

            If (Not Object.Equals(Me.VendorID, Me.Vendor.ID)) Then
                Me.VendorID = Me.Vendor.ID
            End If
        End If
    End Sub


    ''' <summary>
    ''' Updates the reminder alert tasks given the last batch of ScheduledVendors
    ''' </summary>
    Public Shared Sub VendorBatch_UpdateReminderAlertTasks()

        DataServicesFactory.GetCommonDataservice.VendorBatch_UpdateReminderAlertTasks()

    End Sub

    ''' <summary>
    ''' Adds or updates the reminder alert task given the alert task
    ''' </summary>
    Public Shared Function AddOrUpdateReminderAlertTask(ReminderTask As ReminderAlertTask) As Int32
        Return DataServicesFactory.GetCommonDataservice.AddOrUpdateReminderAlertTask(ReminderTask)
    End Function

End Class
