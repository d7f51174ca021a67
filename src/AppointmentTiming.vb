' Holds one family's check-in and check-out times at a clinic and passes them to the appointment
' data service, which checks a set of appointment IDs in or out. The instance methods read
' ClinicID, FamilyID and the time properties, so those must be set before either is called. The
' shared methods take every value as an argument instead. Both time properties return their stored
' values marked as local time.
Imports System.Runtime.Serialization
Imports Tormevo.Core.Utilities

<DataContract>
Public Class AppointmentTiming
    Inherits ModelBase

    ''' <summary>
    ''' Kept exactly as set. Only the copy returned by the getter gets the Local kind, so the stored
    ''' field keeps whatever kind it was given.
    ''' </summary>
    Private m_CheckInTime As DateTime
    Private m_CheckOutTime As Nullable(Of DateTime)

#Region " Properties "
    <DataMember>
    Public Property FamilyID As Integer

    <DataMember>
    Public Property ClinicID As Integer

    <DataMember>
    Public Property AppointmentID As Integer

    <DataMember>
    Public Property CheckInDateTime As DateTime
        Set(ByVal value As DateTime)
            m_CheckInTime = value
        End Set
        Get
            'Cause this value to be treated as a standardized date/time
            Return DateTime.SpecifyKind(m_CheckInTime, DateTimeKind.Local)
        End Get
    End Property

    ''' <summary>
    ''' A null check-out time comes back as null. A set one gets the same Local marking as the
    ''' check-in time.
    ''' </summary>
    <DataMember>
    Public Property CheckOutDateTime As Nullable(Of DateTime)
        Set(ByVal value As Nullable(Of DateTime))
            m_CheckOutTime = value
        End Set
        Get
            'Cause this value to be treated as a standardized date/time
            Return If(m_CheckOutTime.HasValue,
                      DateTime.SpecifyKind(m_CheckOutTime.Value, DateTimeKind.Local),
                      m_CheckOutTime)
        End Get
    End Property

    <DataMember>
    Public Property CheckInAppUserID As Integer

    <DataMember>
    Public Property CheckOutAppUserID As Nullable(Of Integer)

#End Region

#Region " Related Functions "
    Public Function CheckInFamilyByAppointmentIDs(AppointmentIDs As List(Of Integer)) As List(Of Integer)
        Dim _DataService As IAppointmentDataService = DataServicesFactory.GetAppointmentDataService()
        ' Uses this object's ClinicID, FamilyID and CheckInDateTime, and returns the data
        ' service's list unchanged.
        Return _DataService.CheckInFamilyByAppointmentIDs(ClinicID, AppointmentIDs, FamilyID, CheckInDateTime)
    End Function

    Public Function CheckOutFamilyByAppointmentIDs(AppointmentIDs As List(Of Integer)) As Boolean
        Dim _DataService As IAppointmentDataService = DataServicesFactory.GetAppointmentDataService()
        ' CheckOutDateTime must be set here, because reading Value of an empty Nullable throws
        ' InvalidOperationException. FamilyID is not passed, so only the clinic and the
        ' appointment IDs decide what is checked out.
        Return _DataService.CheckOutFamilyByAppointmentIDs(ClinicID, AppointmentIDs, CheckOutDateTime.Value)
    End Function

    ''' <summary>
    ''' Checks in the family
    ''' </summary>
    Public Shared Function CheckInFamily(clinicID As Integer,
                                         appointmentIDs As List(Of Integer),
                                         familyID As Integer,
                                         checkInTime As DateTime) As List(Of Integer)
        Dim _DataService As IAppointmentDataService = DataServicesFactory.GetAppointmentDataService()
        Return _DataService.CheckInFamilyByAppointmentIDs(clinicID, appointmentIDs, familyID, checkInTime)
    End Function

    ''' <summary>
    ''' Checks out the family based on provided appointmentIDs
    ''' </summary>
    Public Shared Function CheckOutFamily(clinicID As Integer,
                                          appointmentIDs As List(Of Integer),
                                          checkoutDateTime As DateTime) As Boolean
        Dim _DataService As IAppointmentDataService = DataServicesFactory.GetAppointmentDataService()
        ' Same data service call as the instance CheckOutFamilyByAppointmentIDs, but the time is a
        ' plain DateTime argument, so a missing check-out time cannot reach it.
        Return _DataService.CheckOutFamilyByAppointmentIDs(clinicID, appointmentIDs, checkoutDateTime)
    End Function

    ''' <summary>
    ''' Checks out the family found from 12am today to the checkout parameter - for manual check in
    ''' </summary>
    Public Shared Function CheckOutFamily(clinicID As Integer,
                                          FamilyID As Integer,
                                          checkoutDateTime As DateTime) As Boolean
        Dim _DataService As IAppointmentDataService = DataServicesFactory.GetAppointmentDataService()
        ' This overload is chosen over the list one when the second argument is a family ID. The
        ' data service then picks that family's appointments for the day rather than taking them
        ' by ID.
        Return _DataService.CheckOutFamilyAppointmentsForToday(clinicID, FamilyID, checkoutDateTime)
    End Function
#End Region

End Class
