' Describes a room within a clinic, with its name and ordering, and optionally a list of
' per-appointment details for the people seen in that room. The nested ClinicRoomDetail type only
' stores one appointment's display values, such as who it is for, its type, time, check-in and
' staff. The shared functions hold no logic of their own. Each one calls the security data service
' from DataServicesFactory and returns its result unchanged, so loading, saving and filtering are
' decided there.
Imports System.Runtime.Serialization
Imports System.ServiceModel
''' <summary>
''' DataContract without Serializable, so only the DataMember properties take part in serialization.
''' </summary>
<DataContract()> _
Public Class ClinicRoom
    Inherits ModelBase

    Private _ClinicID As Integer
    <DataMember()> _
    Public Property ClinicID As Integer
        Get
            Return _ClinicID
        End Get

        Set(value As Integer)
            _ClinicID = value
        End Set
    End Property

    Private _ClinicRoomName As String
    <DataMember()> _
    Public Property ClinicRoomName As String
        Get
            Return _ClinicRoomName
        End Get

        Set(value As String)
            _ClinicRoomName = value
        End Set
    End Property

    ''' <summary>
    ''' A plain integer with no uniqueness or range check here, so two rooms may share the same
    ''' order value.
    ''' </summary>
    Private _RoomOrder As Integer
    <DataMember()> _
   Public Property RoomOrder As Integer
        Get
            Return _RoomOrder
        End Get

        Set(value As Integer)
            _RoomOrder = value
        End Set
    End Property

    ''' <summary>
    ''' A nested data-only type that does not inherit ModelBase, so it has none of the inherited
    ''' members such as ID.
    ''' </summary>
    <DataContract()> _
    Public Class ClinicRoomDetail
        Private _AppointmentID As Integer
        <DataMember()> _
        Public Property AppointmentID As Integer
            Get
                Return _AppointmentID
            End Get

            Set(value As Integer)
                _AppointmentID = value
            End Set
        End Property

        ''' <summary>
        ''' IsWalkIn and IsOnlineApplicant are independent flags, and nothing here stops both from
        ''' being True.
        ''' </summary>
        Private _IsWalkIn As Boolean
        <DataMember()> _
        Public Property IsWalkIn As Boolean
            Get
                Return _IsWalkIn
            End Get

            Set(value As Boolean)
                _IsWalkIn = value
            End Set
        End Property

        Private _IndividualID As Integer
        <DataMember()> _
        Public Property IndividualID As Integer
            Get
                Return _IndividualID
            End Get

            Set(value As Integer)
                _IndividualID = value
            End Set
        End Property

        Private _FamilyID As Integer
        <DataMember()> _
        Public Property FamilyID As Integer
            Get
                Return _FamilyID
            End Get

            Set(value As Integer)
                _FamilyID = value
            End Set
        End Property

        Private _IsOnlineApplicant As Boolean
        <DataMember()> _
        Public Property IsOnlineApplicant As Boolean
            Get
                Return _IsOnlineApplicant
            End Get

            Set(value As Boolean)
                _IsOnlineApplicant = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable, so it can be Nothing. No check ties it to IsOnlineApplicant, so a detail that
        ''' is not an online applicant may still carry a status, and an applicant may have none.
        ''' </summary>
        Private _OnlineApplicantStatusID As Integer?
        <DataMember()> _
        Public Property OnlineApplicantStatusID As Integer?
            Get
                Return _OnlineApplicantStatusID
            End Get

            Set(value As Integer?)
                _OnlineApplicantStatusID = value
            End Set
        End Property

        Private _NextNavPageID As Integer
        <DataMember()> _
        Public Property NextNavPageID As Integer
            Get
                Return _NextNavPageID
            End Get

            Set(value As Integer)
                _NextNavPageID = value
            End Set
        End Property

        Private _Name As String
        <DataMember()> _
        Public Property Name As String
            Get
                Return _Name
            End Get

            Set(value As String)
                _Name = value
            End Set
        End Property

        Private _ParentGuardian1Name As String
        <DataMember()> _
        Public Property ParentGuardian1Name As String
            Get
                Return _ParentGuardian1Name
            End Get
            Set(value As String)
                _ParentGuardian1Name = value
            End Set
        End Property

        ''' <summary>
        ''' The ID and the AppointmentType text are stored separately and not kept in step; the same
        ''' holds for AppointmentMadeTypeID and AppointmentMadeTypeName.
        ''' </summary>
        Private _AppointmentTypeID As Integer
        <DataMember()> _
        Public Property AppointmentTypeID As Integer
            Get
                Return _AppointmentTypeID
            End Get
            Set(value As Integer)
                _AppointmentTypeID = value
            End Set
        End Property

        Private _AppointmentType As String
        <DataMember()> _
        Public Property AppointmentType As String
            Get
                Return _AppointmentType
            End Get
            Set(value As String)
                _AppointmentType = value
            End Set
        End Property

        ''' <summary>
        ''' A non-nullable Date, so an unset value reads as Date.MinValue, whereas CheckInTime below
        ''' is Date? and reads Nothing when no time was supplied.
        ''' </summary>
        Private _AppointmentTime As Date
        <DataMember()> _
        Public Property AppointmentTime As Date
            Get
                Return _AppointmentTime
            End Get
            Set(value As Date)
                _AppointmentTime = value
            End Set
        End Property

        Private _CheckInTime As Date?
        <DataMember()> _
        Public Property CheckInTime As Date?
            Get
                Return _CheckInTime
            End Get
            Set(value As Date?)
                _CheckInTime = value
            End Set
        End Property

        Private _SpecialNeed As String
        <DataMember()> _
        Public Property SpecialNeed As String
            Get
                Return _SpecialNeed
            End Get
            Set(value As String)
                _SpecialNeed = value
            End Set
        End Property

        Private _WicStaffName As String
        <DataMember()> _
        Public Property WicStaffName As String
            Get
                Return _WicStaffName
            End Get
            Set(value As String)
                _WicStaffName = value
            End Set
        End Property

        Private _AppointmentMadeTypeName As String
        <DataMember()> _
        Public Property AppointmentMadeTypeName As String
            Get
                Return _AppointmentMadeTypeName
            End Get
            Set(value As String)
                _AppointmentMadeTypeName = value
            End Set
        End Property

        Private _AppointmentMadeTypeID As Integer
        <DataMember()> _
        Public Property AppointmentMadeTypeID As Integer
            Get
                Return _AppointmentMadeTypeID
            End Get
            Set(value As Integer)
                _AppointmentMadeTypeID = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned, and code that loops over it must check
    ''' for Nothing first.
    ''' </summary>
    Private _ClinicRoomDetails As List(Of ClinicRoomDetail)
    <DataMember()> _
    Public Property ClinicRoomDetails As List(Of ClinicRoomDetail)
        Get
            Return _ClinicRoomDetails
        End Get

        Set(value As List(Of ClinicRoomDetail))
            _ClinicRoomDetails = value
        End Set
    End Property

    ''' <summary>
    ''' Takes only the clinic ID; GetByClinicIDWithDetails is the variant that also takes an
    ''' appointment time window.
    ''' </summary>
    Public Shared Function GetByClinicID(ByVal clinicID As Integer) As List(Of ClinicRoom)
        Return DataServicesFactory.GetSecurityDataservice().GetClinicRoomsByClinicID(clinicID)
    End Function

    ''' <summary>
    ''' Passes the clinic ID and the appointmentStart and appointmentCutoff dates unchanged to the
    ''' security data service, which decides whether the bounds are inclusive.
    ''' </summary>
    Public Shared Function GetByClinicIDWithDetails(ByVal clinicID As Integer, ByVal appointmentStart As Date, ByVal appointmentCutoff As Date) As List(Of ClinicRoom)
        Return DataServicesFactory.GetSecurityDataservice().GetClinicRoomsByClinicIDWithDetails(clinicID, appointmentStart, appointmentCutoff)
    End Function

    ''' <summary>
    ''' Sends the rooms to save and the IDs to delete in a single call, and returns the service's
    ''' integer list as it comes back; the parameter type is written as Model.ClinicRoom.
    ''' </summary>
    Public Shared Function SaveRooms(ByVal rooms As List(Of Model.ClinicRoom), ByVal deletedIDs As List(Of Integer)) As List(Of Integer)
        Return DataServicesFactory.GetSecurityDataservice().SaveClinicRooms(rooms, deletedIDs)
    End Function

    ''' <summary>
    ''' Returns the room the service finds for clinicRoomId; the result for an unknown ID is
    ''' determined by the service.
    ''' </summary>
    Public Shared Function GetClinicRoombyID(ByVal clinicRoomId As Integer) As ClinicRoom
        Return DataServicesFactory.GetSecurityDataservice().GetClinicRoombyID(clinicRoomId)
    End Function

    ''' <summary>
    ''' Returns a list of integers for the given clinic rather than ClinicRoom objects, taken
    ''' directly from the service's navigation-link query.
    ''' </summary>
    Public Shared Function GetClinicRoomsWithNavigationLinks(ByVal ClinicID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetSecurityDataservice().GetClinicRoomsWithNavigationLinksByClinicID(ClinicID)
    End Function

End Class
