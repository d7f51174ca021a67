' Records one vendor's link to a staff training event, along with attendance, registration and
' requirement flags. It keeps the in-memory object graph consistent in both directions. Setting
' StaffEvent or Vendor moves this record between the related objects' VendorTrainingEventHistories
' collections and copies the related ID into the foreign key. Setting a foreign key to an ID that
' disagrees with the loaded reference drops that reference. The shared functions pass reads, saves
' and cancellations to the appointment data service.
Imports System.Linq
Imports System.Runtime.Serialization

Public Class VendorTrainingEventHistory
    Inherits ModelBase


    <DataMember()>
    Public Overridable Property VendorID() As Integer
        Get
            Return _VendorID
        End Get
        Set(value As Integer)
            ' Assigning the same ID does nothing. If the loaded Vendor has a different ID, it is
            ' cleared first, and FixupVendor then removes this record from that vendor's
            ' collection. For example, with Vendor.ID 5, setting VendorID to 8 detaches the vendor
            ' and then stores 8.
            If Not Object.Equals(_VendorID, value) Then
                If Me.Vendor IsNot Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
                    Me.Vendor = Nothing
                End If
                _VendorID = value
            End If
        End Set
    End Property
    Private _VendorID As Integer

    <DataMember()>
    Public Overridable Property StaffEventID() As Integer
        Get
            Return _StaffEventID
        End Get
        Set(value As Integer)
            If Not Object.Equals(_StaffEventID, value) Then
                ' Same rule as VendorID: a StaffEvent whose ID differs from the new key is
                ' detached before the key is stored.
                If Me.StaffEvent IsNot Nothing AndAlso Not Object.Equals(Me.StaffEvent.ID, value) Then
                    Me.StaffEvent = Nothing
                End If
                _StaffEventID = value
            End If
        End Set
    End Property
    Private _StaffEventID As Integer

    <DataMember()>
    Public Overridable Property Attended() As Boolean
        Get
            Return _Attended
        End Get
        Set(value As Boolean)
            _Attended = value
        End Set
    End Property
    Private _Attended As Boolean

    <DataMember()>
    Public Overridable Property Registered() As Boolean
        Get
            Return _Registered
        End Get
        Set(value As Boolean)
            _Registered = value
        End Set
    End Property
    Private _Registered As Boolean

    <DataMember()>
    Public Overridable Property AttendanceRequired() As Boolean
        Get
            Return _AttendanceRequired
        End Get
        Set(value As Boolean)
            _AttendanceRequired = value
        End Set
    End Property
    Private _AttendanceRequired As Boolean

    Public Overridable Property StaffEvent() As Tormevo.Model.StaffEvent
        Get
            Return Me._StaffEvent
        End Get
        Set(value As Tormevo.Model.StaffEvent)
            ' Reassigning the same object skips fixup. The old value is kept so FixupStaffEvent
            ' can remove this record from its collection.
            If Not ReferenceEquals(Me._StaffEvent, value) Then
                Dim previousValue = Me._StaffEvent
                Me._StaffEvent = value
                FixupStaffEvent(previousValue)
            End If
        End Set
    End Property
    Dim _StaffEvent As Tormevo.Model.StaffEvent

    Public Overridable Property Vendor() As Tormevo.Model.Vendor
        Get
            Return Me._Vendor
        End Get
        Set(value As Tormevo.Model.Vendor)
            If Not ReferenceEquals(Me._Vendor, value) Then
                Dim previousValue = Me._Vendor
                Me._Vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Dim _Vendor As Tormevo.Model.Vendor

    ''' <summary>
    ''' Removes this record from the previous event's collection, adds it once to the new one (the
    ''' Contains check prevents duplicates) and syncs the key. Example: assigning an event with ID 7
    ''' while StaffEventID is 0 adds the record, then sets StaffEventID to 7. That setter sees
    ''' StaffEvent.ID equal 7 and keeps the reference, so the two setters do not undo each other.
    ''' </summary>
    Private Sub FixupStaffEvent(previousValue As Tormevo.Model.StaffEvent)
        If previousValue IsNot Nothing AndAlso previousValue.VendorTrainingEventHistories.Contains(Me) Then
            previousValue.VendorTrainingEventHistories.Remove(Me)
        End If
        If Me.StaffEvent IsNot Nothing Then
            If Not Me.StaffEvent.VendorTrainingEventHistories.Contains(Me) Then
                Me.StaffEvent.VendorTrainingEventHistories.Add(Me)
            End If

            If Not Object.Equals(Me.StaffEventID, Me.StaffEvent.ID) Then
                Me.StaffEventID = Me.StaffEvent.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupStaffEvent for vendors; copying Vendor.ID into VendorID keeps the reference
    ''' because the IDs then match.
    ''' </summary>
    Private Sub FixupVendor(previousValue As Tormevo.Model.Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.VendorTrainingEventHistories.Contains(Me) Then
            previousValue.VendorTrainingEventHistories.Remove(Me)
        End If
        If Me.Vendor IsNot Nothing Then
            If Not Me.Vendor.VendorTrainingEventHistories.Contains(Me) Then
                Me.Vendor.VendorTrainingEventHistories.Add(Me)
            End If

            If Not Object.Equals(Me.VendorID, Me.Vendor.ID) Then
                Me.VendorID = Me.Vendor.ID
            End If
        End If
    End Sub


    Public Shared Function GetVendorTrainingTypeforTIPReport(VendorWICID As String, FiscalYear As Integer) As String
        Return DataServicesFactory.GetAppointmentDataService().GetVendorTrainingTypeforTIPReport(VendorWICID, FiscalYear)
    End Function

    ''' <summary>
    ''' Saves the whole list in one data service call and returns the list that call produces.
    ''' </summary>
    Public Shared Function AddOrUpdateVendorTrainingEventHistories(VendorTrainingEventHistories As List(Of VendorTrainingEventHistory)) As List(Of VendorTrainingEventHistory)

        Return DataServicesFactory.GetAppointmentDataService().AddOrUpdateVendorTrainingEventHistories(VendorTrainingEventHistories)

    End Function

    Public Shared Function GetVendorTrainingEventHistoryForEvent(TrainingEventID As Integer) As List(Of VendorTrainingEventHistory)
        Return DataServicesFactory.GetAppointmentDataService().GetVendorTrainingEventHistoryForEvent(TrainingEventID)
    End Function

    ''' <summary>
    ''' Saves a single record and returns the data service's Integer result unchanged.
    ''' </summary>
    Public Shared Function AddOrUpdateVendorTrainingEventHistory(VendorTrainingEventHistory As VendorTrainingEventHistory) As Integer
        Return DataServicesFactory.GetAppointmentDataService().InsertOrUpdateVendorTrainingEventHistory(VendorTrainingEventHistory)
    End Function

    ''' <summary>
    ''' Cancels by event and vendor IDs rather than by record object; the Boolean comes straight
    ''' from the data service.
    ''' </summary>
    Public Shared Function CancelTrainingEventRegistrationForVendor(StaffEventID As Integer, VendorID As Integer) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().CancelTrainingEventRegistrationForVendor(StaffEventID, VendorID)
    End Function
End Class
