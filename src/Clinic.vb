' Holds one clinic's data as a serializable model and loads its related records on demand. The
' getters for addresses, phones, staff, assets, roles, appointment types and configuration call
' the data services when their backing field is missing (and for several, when it is empty), then
' keep the result in a private field. Working days, hours of operation and the week's first day
' come from one ClinicDefaultWorkingDay record, which WeekStartsOn and GetClinicWorkingDays share
' through m_ClinicDefaultWorkingDay and m_WeekStartsOn. Update methods edit those cached lists in
' place. SaveInfo sends the object to the security data service, copies the saved ID and child
' lists back, and then makes the EBT save call. Shared functions pass their arguments to the data
' services or the cache, and the Fixup handlers keep the back-references on related objects in
' step.
Imports System.Runtime.Serialization
Imports Tormevo.Framework
Imports Tormevo.Framework.Enumerations

<Serializable(), DataContract()> _
Partial Public Class Clinic
    Inherits ModelBase

    Private Shared Property m_AppUsers As IList(Of AppUser)
    ''' <summary>
    ''' Shared by every Clinic instance and filled lazily by ActiveUsersInCurrentClinic, so the list
    ''' reflects whichever clinic was selected when it was first built.
    ''' </summary>
    Private Shared Property m_ActiveUsersInCurrentClinic As IList(Of AppUser)

#Region "Properties"

#Region "Clinic"
    <DataMember()> _
    Public Property ClinicName() As String
    Private m_IsEBTEnabled As Boolean?
    <DataMember()> _
    Public Overridable Property IsEBTEnabled() As Boolean?
        Get
            ' Never returns Nothing, even though the property type is nullable: an unset backing
            ' value reads as False, so through this getter "unset" and "disabled" look the same.
            Return m_IsEBTEnabled.GetValueOrDefault(False)
        End Get
        Set(value As Boolean?)
            m_IsEBTEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' EmitDefaultValue:=False leaves the member out of serialized output while it holds its
    ''' default value, which is 0 for this Integer, and the receiving side then also sees 0.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property LocalAgencyID As Integer
    <DataMember(EmitDefaultValue:=False)> _
    Public Property ReferralRadiusInMiles As Decimal?
    <DataMember(EmitDefaultValue:=False)> _
    Public Property AltitudeBloodWorkAdjustmentID As Integer
    Private m_isCheckeOut As Boolean
    <DataMember(EmitDefaultValue:=False)> _
    Public Property IsCheckedOut() As Boolean
        Get
            Return m_isCheckeOut
        End Get
        Set(value As Boolean)
            m_isCheckeOut = value
            ' Only an assignment of True triggers the data-service lookup of the checkout date;
            ' assigning False leaves CheckedOutDate unchanged. Because the serializer also assigns
            ' DataMember properties through their setters, a deserialized object with this flag
            ' True runs the lookup as well.
            If value = True Then
                SetCheckOutDateValue()
            End If
        End Set
    End Property
    <DataMember(EmitDefaultValue:=False)> _
    Public Property IsMailingAddressDifferent() As Boolean?
    <DataMember(EmitDefaultValue:=False)> _
    Public Property ClinicSpace() As Decimal?
    <DataMember(EmitDefaultValue:=False)> _
    Public Property ClinicDefaultHoursNote() As String

    <DataMember(EmitDefaultValue:=False)> _
    Public Property Checkoutable As Boolean
    <DataMember(EmitDefaultValue:=False)> _
    Public Property IncludedInPreviousCheckOut As Boolean
    ''' <summary>
    ''' Filled by SetCheckOutDateValue whenever IsCheckedOut is set to True and checkout info is
    ''' found.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> _
    Public Property CheckedOutDate As DateTime?

    Private m_AlternateId As String
    <DataMember()> _
    Public Property AlternateId() As String
        Get
            Return m_AlternateId
        End Get
        Set(value As String)
            m_AlternateId = value
        End Set
    End Property

    Private m_EmailAddress As String
    <DataMember(EmitDefaultValue:=False)> _
    Public Property EmailAddress() As String
        Get
            Return m_EmailAddress
        End Get
        Set(value As String)
            m_EmailAddress = value
        End Set
    End Property
    Private m_EBTStartDate As Date?
    <DataMember(EmitDefaultValue:=False)> _
    Public Property EBTStartDate() As Date?
        Get
            Return m_EBTStartDate
        End Get
        Set(value As Date?)
            m_EBTStartDate = value
        End Set
    End Property
    Private m_EBTEndDate As Date?
    <DataMember(EmitDefaultValue:=False)> _
    Public Property EBTEndDate() As Date?
        Get
            Return m_EBTEndDate
        End Get
        Set(value As Date?)
            m_EBTEndDate = value
        End Set
    End Property

    Public Shared ReadOnly Property Current() As Clinic
        Get
            Return AppUser.SelectedClinicLocation
        End Get
    End Property

#End Region

#Region "LocalAgency"
    ''' <summary>
    ''' Not loaded lazily; LoadClinicFunctionOrders fills it from LocalAgencyID when it is still
    ''' Nothing.
    ''' </summary>
    Private m_LocalAgency As LocalAgency
    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property LocalAgency() As LocalAgency
        Get
            Return m_LocalAgency
        End Get
        Set(value As LocalAgency)
            m_LocalAgency = value
        End Set
    End Property

#End Region

#Region "ClinicOperationalPeriods"
    Private m_ClinicOperationalPeriods As List(Of ClinicOperationalPeriod)
    <DataMember()> _
    Public Property ClinicOperationalPeriods() As List(Of ClinicOperationalPeriod)
        Get
            ' Creates an empty list on demand, so readers such as RecentClinicOperationalPeriod
            ' never see Nothing; even after the setter assigns Nothing, the next read returns a
            ' fresh empty list.
            If m_ClinicOperationalPeriods Is Nothing Then
                m_ClinicOperationalPeriods = New List(Of ClinicOperationalPeriod)()
            End If
            Return m_ClinicOperationalPeriods
        End Get
        Set(value As List(Of ClinicOperationalPeriod))
            m_ClinicOperationalPeriods = value
        End Set
    End Property
#End Region
#Region "Users Associated with the Clinic"


    Public Shared ReadOnly Property ActiveUsersInCurrentClinic As IList(Of AppUser)
        Get
            ' Built once and then reused on later reads. With no selected clinic, it returns a new
            ' empty list without caching it, so a read after a clinic is selected still builds the
            ' real list.
            If m_ActiveUsersInCurrentClinic Is Nothing Then
                If AppUser.SelectedClinicLocation Is Nothing Then
                    Return New List(Of AppUser)
                End If
                ' Loads every user with access to the selected clinic's ID and keeps only those
                ' whose IsActive is set.
                Dim AllUsers = GetAppUsersHasAccess(AppUser.SelectedClinicLocation.ID)
                m_ActiveUsersInCurrentClinic = (From _User As AppUser In AllUsers
                                                Where _User.IsActive
                                                Select _User).ToList
            End If
            Return m_ActiveUsersInCurrentClinic
        End Get
    End Property
#End Region

#Region "Working Days and Time Scheduler Properties"

    Private m_WorkingDays As List(Of DayOfWeek)
    Public ReadOnly Property WorkingDays As List(Of DayOfWeek)
        Get
            ' UpdateNewClinicDefaultWorkingDay fills both lists together, so both are reloaded if
            ' either is missing. For a clinic whose ID is not above 0, the hours list stays
            ' Nothing, so every read repeats the working-day rebuild.
            If m_WorkingDays Is Nothing OrElse m_DefaultHoursOfOperation Is Nothing Then
                UpdateNewClinicDefaultWorkingDay()
            End If
            Return m_WorkingDays
        End Get
    End Property

    Private m_DefaultHoursOfOperation As List(Of ClinicDefaultHoursOfOperation)
    Public ReadOnly Property DefaultHoursOfOperation As List(Of ClinicDefaultHoursOfOperation)
        Get
            ' Same refill rule as WorkingDays, so reading either property fills both backing
            ' fields.
            If m_WorkingDays Is Nothing OrElse m_DefaultHoursOfOperation Is Nothing Then
                UpdateNewClinicDefaultWorkingDay()
            End If
            Return m_DefaultHoursOfOperation
        End Get
    End Property

    ''' <summary>
    ''' Cached day number from the working-day record. It is set either on the first WeekStartsOn
    ''' read or by GetClinicWorkingDays from the same record.
    ''' </summary>
    Private m_WeekStartsOn As Integer?
    ''' <summary>
    ''' Working-day record shared by WeekStartsOn and GetClinicWorkingDays; once it is loaded,
    ''' neither of them fetches it again until UpdateClinicDefaultWorkingDay replaces it.
    ''' </summary>
    Private m_ClinicDefaultWorkingDay As ClinicDefaultWorkingDay
    ''' <summary>
    ''' 0 - Sun -> 6 - Sat
    ''' </summary>
    Public ReadOnly Property WeekStartsOn() As DayOfWeek
        Get
            Dim _weekStartsOn As DayOfWeek
            ' Fetches the record only when neither the day number nor the record is cached. If the
            ' record is cached but m_WeekStartsOn is still empty, no fetch happens and the Monday
            ' default below applies. A fetch that returns Nothing is retried on the next read.
            If Not m_WeekStartsOn.HasValue Then
                If m_ClinicDefaultWorkingDay Is Nothing Then
                    m_ClinicDefaultWorkingDay = GetClinicDefaultWorkingDay()
                    If Not m_ClinicDefaultWorkingDay Is Nothing Then
                        m_WeekStartsOn = m_ClinicDefaultWorkingDay.WeekStartsOn
                    End If
                End If
            End If
            If m_WeekStartsOn.HasValue Then
                ' Maps 0 through 6 to Sunday through Saturday; for example, a stored 1 gives
                ' DayOfWeek.Monday. Any other number falls into the empty Case Else, and the
                ' uninitialised local returns DayOfWeek's zero value, Sunday.
                Select Case m_WeekStartsOn.Value
                    Case 0
                        _weekStartsOn = DayOfWeek.Sunday
                    Case 1
                        _weekStartsOn = DayOfWeek.Monday
                    Case 2
                        _weekStartsOn = DayOfWeek.Tuesday
                    Case 3
                        _weekStartsOn = DayOfWeek.Wednesday
                    Case 4
                        _weekStartsOn = DayOfWeek.Thursday
                    Case 5
                        _weekStartsOn = DayOfWeek.Friday
                    Case 6
                        _weekStartsOn = DayOfWeek.Saturday
                    Case Else
                End Select
            Else
                ' With no stored day number, the week starts on Monday.
                _weekStartsOn = DayOfWeek.Monday 'Default Value
            End If
            Return _weekStartsOn
        End Get
    End Property
#End Region

#Region "CurrentPhysicalAddress"
    Private m_CurrentPhysicalAddress As Address
    Public Overloads Property CurrentPhysicalAddress() As Address
        Get
            ' Reloads the address links only when the list is missing or empty, so an empty result
            ' from the data service leads to another call on every read.
            If Me.ClinicToAddresses Is Nothing OrElse Me.ClinicToAddresses.Count = 0 Then
                ClinicToAddresses = GetClinicToAddresses(ID)
            End If
            If ClinicToAddresses IsNot Nothing AndAlso ClinicToAddresses.Count > 0 Then

                ' The physical address is the first link whose IsMailingAddress is Nothing or
                ' False. If the list has links but none qualifies, the field becomes Nothing,
                ' replacing any value given through the setter; the setter's value survives only
                ' while the list is empty.
                m_CurrentPhysicalAddress = (From x As ClinicToAddress In ClinicToAddresses
                           Where x.IsMailingAddress Is Nothing OrElse x.IsMailingAddress = False
                           Select x.Address).FirstOrDefault
            End If
            Return m_CurrentPhysicalAddress
        End Get
        Set(value As Address)
            m_CurrentPhysicalAddress = value
        End Set
    End Property
#End Region

#Region "CurrentMailingAddress"
    Private m_CurrentMailingAddress As Address
    Public Property CurrentMailingAddress() As Address
        Get
            If Me.ClinicToAddresses Is Nothing OrElse Me.ClinicToAddresses.Count = 0 Then
                ClinicToAddresses = GetClinicToAddresses(ID)
            End If
            If ClinicToAddresses IsNot Nothing AndAlso ClinicToAddresses.Count > 0 Then
                ' Only links flagged True count as mailing. When links exist but none is flagged,
                ' the field is set to Nothing even if the setter had stored an address.
                m_CurrentMailingAddress = (From x As ClinicToAddress In ClinicToAddresses
                           Where x.IsMailingAddress = True
                           Select x.Address).FirstOrDefault
            End If
            Return m_CurrentMailingAddress
        End Get
        Set(value As Address)
            m_CurrentMailingAddress = value
        End Set
    End Property
#End Region

#Region "Telephone Property"
    Public ReadOnly Property Telephone() As Phone
        Get
            Dim _clinicToPhone As ClinicToPhone = Nothing

            ' Same load-on-empty rule as the address getters. The loaded links stay in
            ' ClinicToPhones, where Fax and UpdateTelephoneAndFax also find them.
            If Me.ClinicToPhones Is Nothing OrElse Me.ClinicToPhones.Count = 0 Then
                ClinicToPhones = GetClinicToPhones(ID)
            End If
            If Me.ClinicToPhones IsNot Nothing AndAlso Me.ClinicToPhones.Count > 0 Then
                ' The telephone is the first link whose phone type is anything other than 5, the
                ' type the Fax getter reads; list order decides which link wins when several
                ' qualify. Every link must carry a Phone, because the filter reads
                ' Phone.PhoneTypeID.
                _clinicToPhone = (From x As ClinicToPhone In Me.ClinicToPhones
                    Where x.Phone.PhoneTypeID <> 5).FirstOrDefault
            End If

            ' Returns Nothing instead of throwing when no qualifying link exists.
            Return If(_clinicToPhone Is Nothing, Nothing, _clinicToPhone.Phone)
        End Get
    End Property
#End Region

#Region "Fax Property"
    Public ReadOnly Property Fax() As Phone
        Get
            Dim _clinicToPhone As ClinicToPhone = Nothing

            If Me.ClinicToPhones Is Nothing OrElse Me.ClinicToPhones.Count = 0 Then
                ClinicToPhones = GetClinicToPhones(ID)
            End If
            If Me.ClinicToPhones IsNot Nothing AndAlso Me.ClinicToPhones.Count > 0 Then
                ' A type of 5 marks the fax link, matching the type UpdateTelephoneAndFax gives a
                ' newly added fax.
                _clinicToPhone = (From x As ClinicToPhone In Me.ClinicToPhones
                    Where x.Phone.PhoneTypeID = 5).FirstOrDefault
            End If

            Return If(_clinicToPhone Is Nothing, Nothing, _clinicToPhone.Phone)
        End Get
    End Property
#End Region

#Region "DisplayName"
    Public ReadOnly Property DisplayName As String
        Get
            ' The string concatenation treats a Nothing part as empty text; for example,
            ' AlternateId "A12" and ClinicName "North" give "A12 - North".
            Return AlternateId & " - " & ClinicName
        End Get
    End Property

#End Region

#Region "Clinic Operational Period"
    Public ReadOnly Property RecentClinicOperationalPeriod() As ClinicOperationalPeriod
        Get
            'Need to order based on ID rather than start date
            Dim _recentPeriod As ClinicOperationalPeriod = Nothing
            ' A period with ID 0 is taken ahead of every other period. SingleOrDefault throws if
            ' the list holds more than one period with ID 0.
            _recentPeriod = (From _Period As ClinicOperationalPeriod In ClinicOperationalPeriods
                                 Where _Period.ID = 0
                                 Select _Period).SingleOrDefault

            If _recentPeriod Is Nothing Then
                ' Otherwise the highest ID wins, whatever the start dates; for example, IDs 3 and
                ' 7 give period 7 even if period 3 starts later. An empty list gives Nothing.
                _recentPeriod = (From _COP As ClinicOperationalPeriod In ClinicOperationalPeriods
                                 Order By _COP.ID Descending).FirstOrDefault
            End If

            Return _recentPeriod
        End Get

    End Property

    Public ReadOnly Property StartDate() As Date?
        Get
            Dim _startDate As Date?
            ' Each read of RecentClinicOperationalPeriod reruns its queries, so this getter and
            ' the two below query the period list twice per call.
            If RecentClinicOperationalPeriod IsNot Nothing Then
                _startDate = RecentClinicOperationalPeriod.StartDate
            End If
            Return _startDate
        End Get
    End Property

    Public ReadOnly Property CloseDate() As Date?
        Get
            Dim _closeDate As Date?
            If RecentClinicOperationalPeriod IsNot Nothing Then
                _closeDate = RecentClinicOperationalPeriod.CloseDate
            End If
            Return _closeDate
        End Get
    End Property

    Public ReadOnly Property CloseCompletionDate() As Date?
        Get
            Dim _closeCompletionDate As Date?
            If RecentClinicOperationalPeriod IsNot Nothing Then
                _closeCompletionDate = RecentClinicOperationalPeriod.CloseCompletionDate
            End If
            Return _closeCompletionDate
        End Get
    End Property

    Public ReadOnly Property IsInactive() As Boolean
        Get
            ' True only when a recent period exists and today falls outside StartDate..CloseDate
            ' inclusive. With no CloseDate the comparison yields Nothing, and If treats a Nothing
            ' condition as False, so a started open-ended period reads as active. A period
            ' starting tomorrow reads as inactive, and so does one that closed yesterday.
            If RecentClinicOperationalPeriod IsNot Nothing AndAlso
                Not (RecentClinicOperationalPeriod.StartDate <= TormevoDate.Today.Date AndAlso
                     RecentClinicOperationalPeriod.CloseDate >= TormevoDate.Today.Date) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsClinicOperationalAtFutureDate() As Boolean
        Get
            ' True only when the recent period starts after today; a period starting today gives
            ' False.
            If RecentClinicOperationalPeriod IsNot Nothing AndAlso
                RecentClinicOperationalPeriod.StartDate > TormevoDate.Today.Date Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsPassedEndDate As Boolean
        Get
            ' CloseDate is checked for Nothing first, so an open-ended period never counts as past
            ' its end, and a close date of today still gives False.
            If RecentClinicOperationalPeriod IsNot Nothing AndAlso RecentClinicOperationalPeriod.CloseDate IsNot Nothing AndAlso
                RecentClinicOperationalPeriod.CloseDate.Value < TormevoDate.Today.Date Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#Region "Appointment Types Properties"
    Private m_AppointmentTypes As List(Of AppointmentType)
    Public ReadOnly Property AppointmentTypes As List(Of AppointmentType)
        Get
            ' For a clinic whose ID is above 0, every read fetches the cached list keyed by that
            ' ID and keeps only enabled types. The list is filtered for IsEnabled again and
            ' returned as a new List, so adding to or removing from the returned list does not
            ' change m_AppointmentTypes.
            If ID > 0 Then
                m_AppointmentTypes = Cache.RetrieveList(Of AppointmentType)(ID)
                If m_AppointmentTypes IsNot Nothing Then
                    m_AppointmentTypes = (From _AT As AppointmentType In m_AppointmentTypes
                                              Where _AT.IsEnabled).Select(Function(_AT) _AT).ToList
                End If
            End If
            Return (From _item As AppointmentType In m_AppointmentTypes
                    Where _item.IsEnabled).ToList
        End Get
    End Property

#End Region

#Region "CommunicationTypes"
    Private m_CommunicationTypes As List(Of CommunicationType)
    Public ReadOnly Property CommunicationTypes As List(Of CommunicationType)
        Get
            Dim _communicationTypes As List(Of CommunicationType)
            If ID > 0 Then
                ' For a clinic whose ID is above 0, this is refetched on every read. The trailing
                ' query copies the list, so each caller gets its own List instance.
                m_CommunicationTypes = CommunicationType.GetCommunicationTypeByClinicID(ID)
            End If
            _communicationTypes = (From _item As CommunicationType In m_CommunicationTypes
                    Select _item).ToList
            Return _communicationTypes
        End Get
    End Property

#End Region

#Region "CommunicationQueue"
    Private m_CommunicationQueue As List(Of CommunicationQueue)
    Public ReadOnly Property CommunicationQueue As List(Of CommunicationQueue)
        Get
            Dim _CommunicationQueue As List(Of CommunicationQueue)

            If ID > 0 Then
                ' Refetched on every read for a clinic whose ID is above 0, keeping only entries
                ' where both StateAgencyID and LocalAgencyID are Nothing. The non-short-circuit
                ' And gives the same result here, because both sides are plain null checks.
                m_CommunicationQueue = (From _queue As CommunicationQueue In Global.Tormevo.Model.CommunicationQueue.GetAllCommunicationQueue(ID)
                                            Where _queue.StateAgencyID Is Nothing And _queue.LocalAgencyID Is Nothing).ToList
            End If
            _CommunicationQueue = (From _item As CommunicationQueue In m_CommunicationQueue
                                      Select _item).ToList
            Return _CommunicationQueue
        End Get
    End Property
#End Region

#Region "WICStaff Property"
    Private m_WICStaffs As List(Of WICStaff)
    Public ReadOnly Property WICStaffs() As List(Of WICStaff)
        Get
            ' Loads when a clinic whose ID is above 0 has no list yet, and reloads whenever the
            ' cached list is empty, whatever the ID. A non-empty list is kept and edited in place
            ' by AddOrUpdateWICStaff and DeleteWICStaff.
            If (ID > 0 AndAlso m_WICStaffs Is Nothing) OrElse
                (m_WICStaffs IsNot Nothing AndAlso m_WICStaffs.Count = 0) Then
                m_WICStaffs = GetWICStaffs()
            End If
            Return m_WICStaffs
        End Get
    End Property

    Private m_FTEAssignedWICStaffs As List(Of WICStaff)
    Public ReadOnly Property FTEAssingedWICStaff As List(Of WICStaff)
        Get
            ' Same load rule as WICStaffs, but with its own field; AddOrUpdateWICStaff and
            ' DeleteWICStaff do not touch this list.
            If (ID > 0 AndAlso m_FTEAssignedWICStaffs Is Nothing) OrElse
                (m_FTEAssignedWICStaffs IsNot Nothing AndAlso m_FTEAssignedWICStaffs.Count = 0) Then
                m_FTEAssignedWICStaffs = GetFTEAssignedWICStaffs()
            End If
            Return m_FTEAssignedWICStaffs
        End Get
    End Property

    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property WICTasks() As WICTask


#End Region

#Region "Assets Property"
    Private m_Assets As List(Of Asset)
    Public ReadOnly Property Assets() As List(Of Asset)
        Get
            ' Same load rule as WICStaffs. UpdateAssets edits m_Assets directly, so that list has
            ' to be filled through this getter before UpdateAssets is called.
            If (ID > 0 AndAlso m_Assets Is Nothing) OrElse
                (m_Assets IsNot Nothing AndAlso m_Assets.Count = 0) Then
                m_Assets = GetAllAssets()
            End If
            Return m_Assets
        End Get
    End Property
#End Region

#Region "GenericStaffRole"

    Private m_GenericStaffRoles As List(Of GenericStaffRole)
    Public ReadOnly Property GenericStaffRoles() As List(Of GenericStaffRole)
        Get
            ' Unlike the staff and asset getters, this one never loads for a clinic whose ID is
            ' not above 0, even when the list is empty. For a clinic whose ID is above 0, it
            ' reloads when the list is missing or empty.
            If ID > 0 AndAlso
                (m_GenericStaffRoles Is Nothing OrElse m_GenericStaffRoles.Count = 0) Then
                m_GenericStaffRoles = GetGenericStaffRoles()
            End If
            Return m_GenericStaffRoles
        End Get
    End Property

#End Region

#Region "System Defined Appointments"

    Private m_SystemDefinedInitialCertificationAppointmentType As AppointmentType
    Public ReadOnly Property InitialCertificationAppointmentType As AppointmentType
        Get
            ' Kept after the first match and not refreshed afterwards; when no match is found, the
            ' search runs again on the next read. Only enabled types are searched, because
            ' AppointmentTypes filters them, and SingleOrDefault throws if two system-defined
            ' types share the name.
            If m_SystemDefinedInitialCertificationAppointmentType Is Nothing Then
                m_SystemDefinedInitialCertificationAppointmentType =
                    (From _AT As AppointmentType In AppointmentTypes
                        Where _AT.IsSystemDefined AndAlso
                        _AT.Name.Equals(AppointmentModule.SystemDefiniedAppointmentType.InitialCertification.StringValue)).SingleOrDefault

            End If
            Return m_SystemDefinedInitialCertificationAppointmentType
        End Get
    End Property

    Private m_SystemDefinedSubsequentCertificationAppointmentType As AppointmentType
    Public ReadOnly Property SubsequentCertificationAppointmentType As AppointmentType
        Get
            If m_SystemDefinedSubsequentCertificationAppointmentType Is Nothing Then
                ' Same search and caching rule as InitialCertificationAppointmentType, matching
                ' the SubsequentCertification name.
                m_SystemDefinedSubsequentCertificationAppointmentType =
                    (From _AT As AppointmentType In AppointmentTypes
                        Where _AT.IsSystemDefined AndAlso
                        _AT.Name.Equals(AppointmentModule.SystemDefiniedAppointmentType.SubsequentCertification.StringValue)).SingleOrDefault

            End If
            Return m_SystemDefinedSubsequentCertificationAppointmentType
        End Get
    End Property

    Private m_SystemDefinedNutritionEducationAppointmentType As AppointmentType
    Public ReadOnly Property NutritionEducationCertificationAppointmentType As AppointmentType
        Get
            If m_SystemDefinedNutritionEducationAppointmentType Is Nothing Then
                ' Same rule again, matching the NutritionEducation name.
                m_SystemDefinedNutritionEducationAppointmentType =
                    (From _AT As AppointmentType In AppointmentTypes
                        Where _AT.IsSystemDefined AndAlso
                        _AT.Name.Equals(AppointmentModule.SystemDefiniedAppointmentType.NutritionEducation.StringValue)).SingleOrDefault

            End If
            Return m_SystemDefinedNutritionEducationAppointmentType
        End Get
    End Property

    Private m_SystemDefinedFoodBenefitIssuanceAppointmentType As AppointmentType
    Public ReadOnly Property FoodBenefitIssuanceAppointmentType As AppointmentType
        Get
            If m_SystemDefinedFoodBenefitIssuanceAppointmentType Is Nothing Then
                ' Same rule, but the name compared is the string of the FoodInstrument entry.
                m_SystemDefinedFoodBenefitIssuanceAppointmentType =
                    (From _AT As AppointmentType In AppointmentTypes
                        Where _AT.IsSystemDefined AndAlso
                        _AT.Name.Equals(AppointmentModule.SystemDefiniedAppointmentType.FoodInstrument.StringValue)).SingleOrDefault

            End If
            Return m_SystemDefinedFoodBenefitIssuanceAppointmentType
        End Get
    End Property

#End Region

#Region "ClinicConfiguration"

    Private m_Configuration As ClinicConfiguration
    Public Property Configuration() As ClinicConfiguration
        Get
            ' Loaded once for a clinic whose ID is above 0; a value assigned through the setter is
            ' returned as it is and prevents the load. SaveInfo reads this getter, so saving can
            ' trigger the load.
            If ID > 0 AndAlso m_Configuration Is Nothing Then
                m_Configuration = ClinicConfiguration.GetClinicConfiguration(ID)
            End If
            Return m_Configuration
        End Get
        Set(value As ClinicConfiguration)
            m_Configuration = value
        End Set
    End Property

#End Region


#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds the list in Monday-to-Sunday order, whatever WeekStartsOn says; for example, a record
    ''' flagged for Monday, Wednesday and Sunday gives Monday, Wednesday, Sunday. It reuses a cached
    ''' record and fetches only for a clinic whose ID is above 0. With no record, the list is empty
    ''' and m_WeekStartsOn is left unchanged.
    ''' </summary>
    Private Function GetClinicWorkingDays() As List(Of DayOfWeek)
        Dim _WorkingDays As New List(Of DayOfWeek)

        'Get the Clinic working days
        If m_ClinicDefaultWorkingDay Is Nothing AndAlso ID > 0 Then
            m_ClinicDefaultWorkingDay = GetClinicDefaultWorkingDay()
        End If

        If Not m_ClinicDefaultWorkingDay Is Nothing Then
            If m_ClinicDefaultWorkingDay.IsWorkingMonday Then _WorkingDays.Add(DayOfWeek.Monday)
            If m_ClinicDefaultWorkingDay.IsWorkingTuesday Then _WorkingDays.Add(DayOfWeek.Tuesday)
            If m_ClinicDefaultWorkingDay.IsWorkingWednesday Then _WorkingDays.Add(DayOfWeek.Wednesday)
            If m_ClinicDefaultWorkingDay.IsWorkingThursday Then _WorkingDays.Add(DayOfWeek.Thursday)
            If m_ClinicDefaultWorkingDay.IsWorkingFriday Then _WorkingDays.Add(DayOfWeek.Friday)
            If m_ClinicDefaultWorkingDay.IsWorkingSaturday Then _WorkingDays.Add(DayOfWeek.Saturday)
            If m_ClinicDefaultWorkingDay.IsWorkingSunday Then _WorkingDays.Add(DayOfWeek.Sunday)
            'Setting up the WeekStartsOn property from the same database object (m_ClinicDefaultWorkingDay) instad of making a DB call again
            m_WeekStartsOn = m_ClinicDefaultWorkingDay.WeekStartsOn
        End If
        Return _WorkingDays
    End Function
#End Region

#Region "Master Calendar"
    ''' <summary>
    ''' Pairs the date the hours were loaded for with that day's hour entries, so the public getter
    ''' can notice when the day has changed.
    ''' </summary>
    Private Property m_MasterCalendarDayClinicHours As Tuple(Of Date, List(Of MasterCalendarDayClinicHour))
    Public Property MasterCalendarDayClinicHours As Tuple(Of Date, List(Of MasterCalendarDayClinicHour))
        Get
            ' Reloads only when a value exists and its date is not today. A Nothing value is
            ' returned as it is, so the first load has to come from
            ' UpdateMasterCalendarDayClinicHours or the setter.
            If Not m_MasterCalendarDayClinicHours Is Nothing AndAlso m_MasterCalendarDayClinicHours.Item1 <> TormevoDate.Today.Date Then
                'Different Date, reload again
                UpdateMasterCalendarDayClinicHours()
            End If
            Return m_MasterCalendarDayClinicHours
        End Get
        Set(value As Tuple(Of Date, List(Of MasterCalendarDayClinicHour)))
            m_MasterCalendarDayClinicHours = value
        End Set
    End Property
#End Region

#Region "Public Methods"

    Public Sub AddOrUpdateWICStaff(ByVal AppUser As AppUser)
        ' Reading WICStaffs first makes sure m_WICStaffs is loaded. The method acts only when that
        ' list holds at least one entry; on an empty or missing list it does nothing.
        If Not WICStaffs Is Nothing AndAlso WICStaffs.Count > 0 Then
            Dim _WICStaff = (From _A As WICStaff In m_WICStaffs
                Where _A.ID = AppUser.ID).FirstOrDefault

            If Not _WICStaff Is Nothing Then
                m_WICStaffs.Remove(_WICStaff)
            End If

            ' The first entry with the user's ID has been removed above, and the data service's
            ' fresh copy is appended at the end, so the user's position in the list moves to last.
            _WICStaff = WICStaff.GetWICStaffByID(AppUser.ID)
            m_WICStaffs.Add(_WICStaff)
        End If
    End Sub

    ''' <summary>
    ''' Removes only the first entry with the user's ID, and only from the in-memory list; no
    ''' data-service call is made here.
    ''' </summary>
    Public Sub DeleteWICStaff(ByVal AppUser As AppUser)
        If Not WICStaffs Is Nothing AndAlso WICStaffs.Count > 0 Then
            Dim _WICStaff = (From _A As WICStaff In m_WICStaffs
                Where _A.ID = AppUser.ID).FirstOrDefault

            If Not _WICStaff Is Nothing Then
                m_WICStaffs.Remove(_WICStaff)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejects Nothing, then replaces the shared record and rebuilds m_WorkingDays and
    ''' m_WeekStartsOn from it. Later WeekStartsOn reads then use the new day without a fetch. The
    ''' hours of operation are left untouched.
    ''' </summary>
    Public Sub UpdateClinicDefaultWorkingDay(ByVal CDWD As ClinicDefaultWorkingDay)
        If CDWD Is Nothing Then
            Throw New Exception("Passed parameter(ClinicDefaultWorkingDay) cannot be nothing.")
        End If
        m_ClinicDefaultWorkingDay = CDWD

        'Get the Clinic working days
        m_WorkingDays = GetClinicWorkingDays()
    End Sub

    ''' <summary>
    ''' Stores the caller's list reference as it is; passing Nothing makes the next WorkingDays or
    ''' DefaultHoursOfOperation read reload both lists.
    ''' </summary>
    Public Sub UpdateClinicDefaultHoursOfOperation(ByVal _HoursOfOperation As List(Of ClinicDefaultHoursOfOperation))
        m_DefaultHoursOfOperation = _HoursOfOperation
    End Sub


    ''' <summary>
    ''' For a clinic whose ID is above 0, it requests a one-date list holding today and keeps the
    ''' first tuple returned; any other clinic gets Nothing. The tuple's date is what the
    ''' MasterCalendarDayClinicHours getter compares with today.
    ''' </summary>
    Public Sub UpdateMasterCalendarDayClinicHours()
        If ID > 0 Then
            Dim _selectedDates As New List(Of Date)
            _selectedDates.Add(TormevoDate.Today.Date)

            m_MasterCalendarDayClinicHours = MasterCalendarDayClinicHour.GetMasterCalendarDayClinicHoursForSelectedDates(ID, _selectedDates).FirstOrDefault
        Else
            m_MasterCalendarDayClinicHours = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the working days, and with them m_WeekStartsOn, from the cached record or a fresh
    ''' fetch, then reloads the hours of operation only for a clinic whose ID is above 0. A cached
    ''' record is reused rather than refetched.
    ''' </summary>
    Public Sub UpdateNewClinicDefaultWorkingDay()
        'Get the Clinic working days
        m_WorkingDays = GetClinicWorkingDays()
        If ID > 0 Then
            m_DefaultHoursOfOperation = GetDefaultHoursOfOperation()
        End If
    End Sub

    ''' <summary>
    ''' Applies a saved change to the cached asset list by action type. An add appends the asset. An
    ''' update removes every asset with the same ID and appends the new one. A delete removes every
    ''' match. Any other action type is ignored.
    ''' </summary>
    Public Sub UpdateAssets(ByVal asset As Asset, ActionTypeID As Integer)
        Select Case ActionTypeID
            Case TormevoDomainActionEnum.SaveAdd
                m_Assets.Add(asset)
            Case TormevoDomainActionEnum.SaveUpdate
                m_Assets.RemoveAll(Function(_A As Asset) _A.ID = asset.ID)
                m_Assets.Add(asset)
            Case TormevoDomainActionEnum.Delete
                m_Assets.RemoveAll(Function(_A As Asset) _A.ID = asset.ID)
        End Select
    End Sub

    ''' <summary>
    ''' Appends the role and then replaces the list with a new one sorted by AppRoleID and then
    ''' SequenceNumber; for example, (2,1) and (1,3) plus a new (1,1) become (1,1), (1,3), (2,1).
    ''' m_GenericStaffRoles must already be loaded through GenericStaffRoles.
    ''' </summary>
    Public Sub AddGenericStaffRole(ByVal NewStaffRole As GenericStaffRole)
        m_GenericStaffRoles.Add(NewStaffRole)
        m_GenericStaffRoles = (From _G As GenericStaffRole In m_GenericStaffRoles Order By _G.AppRoleID, _G.SequenceNumber).ToList
    End Sub

    ''' <summary>
    ''' Edits ClinicToPhones in memory to match two strings. A non-empty number updates the existing
    ''' link's Phone or adds a new active link. A Nothing or empty number removes the existing link
    ''' and calls Delete on it. The telephone step runs first, and the fax lookup then works on the
    ''' list as that step left it.
    ''' </summary>
    Public Sub UpdateTelephoneAndFax(ByVal TelephoneNumber As String, ByVal FaxNumber As String)
        'Telephone
        Dim _ph As ClinicToPhone = Nothing
        ' This does not fetch from the data service, so existing links are found only if
        ' ClinicToPhones was loaded beforehand, for example by reading Telephone or Fax.
        If ClinicToPhones Is Nothing Then ClinicToPhones = New List(Of ClinicToPhone)
        If ClinicToPhones.Count > 0 Then
            ' Picks the telephone link by the same rule as the Telephone getter: the first link
            ' whose type is anything other than 5.
            _ph = (From x As ClinicToPhone In Me.ClinicToPhones
                Where x.Phone.PhoneTypeID <> 5).FirstOrDefault
        End If
        If TelephoneNumber IsNot Nothing AndAlso TelephoneNumber <> "" Then
            If _ph IsNot Nothing Then
                _ph.Phone.Number = TelephoneNumber
            Else
                _ph = New ClinicToPhone
                _ph.Phone = New Phone
                _ph.Phone.Number = TelephoneNumber
                ' A new telephone link gets type 1, which keeps it out of the type-5 fax lookup
                ' below.
                _ph.Phone.PhoneTypeID = 1
                _ph.Phone.IsAutoDial = False
                _ph.IsActive = True
                _ph.Phone.IsDoNotCall = False
                ClinicToPhones.Add(_ph)
            End If
        Else
            If _ph IsNot Nothing Then
                ' The link is taken out of the list first and then has Delete called on it.
                Me.ClinicToPhones.Remove(_ph)
                _ph.Delete()
            End If
        End If

        ' Fax
        Dim _fax As ClinicToPhone = Nothing
        If ClinicToPhones IsNot Nothing AndAlso ClinicToPhones.Count > 0 Then
            ' Finds the fax the same way as the Fax getter; the first link of type 5 is taken.
            _fax = (From x As ClinicToPhone In ClinicToPhones
                    Where x.Phone.PhoneTypeID = 5).FirstOrDefault
        End If
        If FaxNumber IsNot Nothing AndAlso FaxNumber <> "" Then
            If _fax IsNot Nothing Then
                _fax.Phone.Number = FaxNumber
            Else
                _fax = New ClinicToPhone
                _fax.Phone = New Phone
                _fax.Phone.Number = FaxNumber
                ' Type 5 is the value that the Fax getter and the telephone filters test for.
                _fax.Phone.PhoneTypeID = 5
                _fax.IsActive = True
                _fax.Phone.IsAutoDial = False
                _fax.Phone.IsDoNotCall = False
                ClinicToPhones.Add(_fax)
            End If
        Else
            If _fax IsNot Nothing Then
                ClinicToPhones.Remove(_fax)
                _fax.Delete()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works directly on ClinicToAddresses, so that list must be loaded before the call.
    ''' IsMailingAddressDifferent decides whether a separate mailing link should exist. A new link
    ''' gets the current time as EffectiveDate, and an existing link only has its Address replaced.
    ''' </summary>
    Public Sub UpdatePhysicalAndMailingAddress(ByVal PhysicalAddress As Address, ByVal MailingAddress As Address)
        ' The same split as the address getters: mailing means the flag is True, and physical
        ' means it is False or Nothing.
        Dim _mailingAddress As ClinicToAddress = (From x As ClinicToAddress In ClinicToAddresses
                                                    Where x.IsMailingAddress = True
                                                    Select x).FirstOrDefault
        Dim _physicalAddress As ClinicToAddress = (From x As ClinicToAddress In ClinicToAddresses
                                                    Where x.IsMailingAddress = False OrElse x.IsMailingAddress Is Nothing
                                                    Select x).FirstOrDefault
        ' IsMailingAddressDifferent is nullable, and If treats a Nothing value as False, so an
        ' unset flag also removes any mailing link.
        If IsMailingAddressDifferent Then ' if flag is true meaning it is checked then
            If _mailingAddress Is Nothing Then
                _mailingAddress = New ClinicToAddress
                _mailingAddress.IsMailingAddress = True
                _mailingAddress.EffectiveDate = TormevoDateTime.Now
                _mailingAddress.Address = MailingAddress
                Me.ClinicToAddresses.Add(_mailingAddress)
            Else
                _mailingAddress.Address = MailingAddress

            End If
        Else
            If Not _mailingAddress Is Nothing Then

                ' The mailing link leaves the list and then has Delete called on it.
                Me.ClinicToAddresses.Remove(_mailingAddress)
                _mailingAddress.Delete()
            End If
        End If

        ' A physical link is always kept, created if missing and otherwise updated. When the flag
        ' is off, the MailingAddress argument is not used at all.
        If _physicalAddress Is Nothing Then
            _physicalAddress = New ClinicToAddress
            _physicalAddress.EffectiveDate = TormevoDateTime.Now
            _physicalAddress.Address = PhysicalAddress
            ClinicToAddresses.Add(_physicalAddress)
        Else
            _physicalAddress.Address = PhysicalAddress
        End If

    End Sub

    ''' <summary>
    ''' Calls the same data-service method as GetClinicsByLocalAgency but returns the result as an
    ''' IList.
    ''' </summary>
    Public Shared Function GetClinicsForAgency(ByVal LocalAgencyID As Integer) As IList(Of Clinic)
        Return DataServicesFactory.GetCommonDataservice().GetClinicsForAgency(LocalAgencyID)
    End Function

    ''' <summary>
    ''' Filters the cached local agencies in memory by StateAgencyID instead of querying the data
    ''' service.
    ''' </summary>
    Public Shared Function GetAgenciesForState(ByVal StateID As Integer) As IList(Of LocalAgency)
        Return (From _LAgency As LocalAgency In GetAllLocalAgencies()
                Where _LAgency.StateAgencyID = StateID).ToList
    End Function
    Public Shared Function GetAllStateAgencies() As IList(Of StateAgency)
        Return DataServicesFactory.GetCommonDataservice().GetStateAgencies()
    End Function

    ''' <summary>
    ''' Reads the local-agency list from the shared cache; GetAgenciesForState and the five-argument
    ''' GetClinicBasicInfoByCriteria both filter this list.
    ''' </summary>
    Public Shared Function GetAllLocalAgencies() As IList(Of LocalAgency)
        Return Cache.RetrieveList(Of LocalAgency)(0)
    End Function

    Public Shared Function GetAllClinics(Optional ByVal ForceNew As Boolean = False) As IList(Of Clinic)
        Return DataServicesFactory.GetCommonDataservice().GetAllClinics()
    End Function

    ''' <summary>
    ''' Looks the clinic up by ID inside the cached clinic list, unlike GetClinicByID, which calls
    ''' the data service.
    ''' </summary>
    Public Shared Function GetClinic(ID As Integer) As Clinic
        Return Cache.RetrieveFromList(Of Clinic)(0, ID)
    End Function

    ''' <summary>
    ''' ActiveUsersInCurrentClinic calls this and then keeps only active users.
    ''' </summary>
    Public Shared Function GetAppUsersHasAccess(ClinicID As Integer) As IList(Of AppUser)
        'Security Data Service
        Return DataServicesFactory.GetSecurityDataservice().GetAppUsersHasAccessToClinic(ClinicID)

    End Function


    Private Function GetActiveAppointmentTypes() As List(Of AppointmentType)
        Return DataServicesFactory.GetAppointmentDataService().GetActiveAppointmentTypes(ID)
    End Function

    Public Shared Function GetAppUserCalendarCriteria(ByVal AppUser As AppUser, ByVal ClinicID As Integer) As AppUserCalendarCriteria
        Return DataServicesFactory.GetAppointmentDataService().GetAppUserCalendarCriteria(AppUser, ClinicID)
    End Function

    Private Function GetAllAssets() As List(Of Asset)
        Return DataServicesFactory.GetAppointmentDataService.GetAllAssetsByLocationID(ID, LocationContext.Clinic)
    End Function

    Private Function GetWICStaffs() As List(Of WICStaff)
        Return DataServicesFactory.GetAppointmentDataService.GetWICStaffsByClinicID(ID)
    End Function

    Private Function GetFTEAssignedWICStaffs() As List(Of WICStaff)
        Return DataServicesFactory.GetAppointmentDataService.GetFTEAssignedWICStaffByClinicID(ID)
    End Function

    Private Function GetGenericStaffRoles() As List(Of GenericStaffRole)
        Return DataServicesFactory.GetAppointmentDataService.GetGenericStaffRolesByClinicID(ID)
    End Function

    Private Function GetClinicDefaultWorkingDay() As ClinicDefaultWorkingDay
        Return DataServicesFactory.GetAppointmentDataService.GetClinicDefaultWorkingDay(ID)
    End Function

    Private Function GetDefaultHoursOfOperation() As List(Of ClinicDefaultHoursOfOperation)
        Return DataServicesFactory.GetAppointmentDataService.GetDefaultClinicWorkingHours(ID)
    End Function

    Public Shared Function GetClinicByID(ByVal ClinicID As Integer) As Clinic
        Return DataServicesFactory.GetCommonDataservice().GetClinicByID(ClinicID)
    End Function
    Public Shared Function GetClinicsByLocalAgency(ByVal LocalAgencyID As Integer) As List(Of Clinic)
        Return DataServicesFactory.GetCommonDataservice().GetClinicsForAgency(LocalAgencyID)
    End Function

    ''' <summary>
    ''' Returns the ID of the first cached clinic in the agency, in cache order, or 0 when none
    ''' matches, because FirstOrDefault over Integers yields 0.
    ''' </summary>
    Public Shared Function GetFirstClinicIDByLocalAgencyFromCache(LocalAgencyID As Integer) As Integer
        Dim _clinicList As List(Of Clinic) = Cache.RetrieveList(Of Clinic)(0)

        Return (From _clinic As Clinic In _clinicList
                Where _clinic.LocalAgencyID = LocalAgencyID
                Select _clinic.ID).FirstOrDefault
    End Function

    Public Shared Function GetClinicsFromCache() As List(Of Clinic)
        ' The same cached clinic list that GetFirstClinicIDByLocalAgencyFromCache searches.
        Dim _clinicList As List(Of Clinic) = Cache.RetrieveList(Of Clinic)(0)
        Return _clinicList
    End Function

    Public Shared Function GetLocalAgencySearchClinicsByCriteria(ByVal ClinicName As String, ByVal SearchClinicID As Integer?, ByVal AlternateId As String, ByVal AppPermissionCode As Integer) As List(Of Clinic)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicsByCriteria(ClinicName, SearchClinicID, AlternateId)
    End Function

    Public Shared Function GetClinicDetailsByID(ByVal SearchClinicID As Integer) As Clinic
        ' Searches by clinic ID alone and returns the first row of the result.
        Dim C As List(Of Clinic) = DataServicesFactory.GetSecurityDataservice.GetClinicsByCriteria(String.Empty, SearchClinicID, String.Empty)
        Return C(0)
    End Function

    Public Shared Function GetClinicBasicInfoByCriteria(ByVal ClinicName As String, ByVal SearchClinicID As Integer?, ByVal AlternateId As String, ByVal LocalAgencyID As Integer?, ByVal AppPermissionCode As Integer) As List(Of ClinicSearch_Result)
        ' Fetches matches for name, ID and alternate ID, then narrows them in memory by the
        ' caller's LocalAgencyID and by the user's location context. Agencies count as valid when
        ' they belong to the user's selected state agency.
        Dim _list As List(Of ClinicSearch_Result) = DataServicesFactory.GetSecurityDataservice.GetClinicBasicInfoByCriteria(ClinicName, SearchClinicID, AlternateId)

        ' ===== Database call gets search result by selecting all clinics associated with search string.
        ' filter returned resultset by LocalAgencyID. the clinic search will look only for the current selected LocalAgency ID. 
        Dim _validLocalAgencyIDs As List(Of Integer) = (From LA As LocalAgency In GetAllLocalAgencies()
                                                        Where LA.StateAgencyID = AppUser.SelectedStateAgency.ID
                                                        Select LA.ID).ToList
        'if not null & having more than zero records returned
        If Not _list Is Nothing AndAlso _list.Count > 0 Then
            ' A LocalAgencyID of Nothing or 0 means no agency filter; for example, 12 keeps only
            ' rows whose LocalAgencyID is 12.
            If LocalAgencyID.HasValue AndAlso LocalAgencyID <> 0 Then
                _list = (From item As ClinicSearch_Result In _list Where item.LocalAgencyID = LocalAgencyID).ToList
            End If
            ' In clinic context, a row must be among the user's permitted clinic IDs for
            ' AppPermissionCode and must also belong to a valid agency of the selected state
            ' agency.
            If AppUser.LocationContext = LocationContext.Clinic Then
                'Get all Clinic id's associated with loggedinUser with specified AppPermissionCode which can be Null or the passed value 
                Dim _clinicIDs As List(Of Integer) = AppUser.GetClinicIDsByAppUserAppPermissionCode(AppUser.LoggedInUser.ID, AppPermissionCode)

                If Not _clinicIDs Is Nothing AndAlso _clinicIDs.Count > 0 Then
                    _list = (From item As ClinicSearch_Result In _list Where _clinicIDs.Contains(item.ID) _
                               AndAlso _validLocalAgencyIDs.Contains(item.LocalAgencyID) Select item).ToList
                Else 'user doesnt have permission to see any clinics
                    ' Callers receive Nothing here rather than an empty list. The two context
                    ' checks below do not match a clinic-context user, so no query runs on the
                    ' Nothing.
                    _list = Nothing
                End If
            End If
            ' In state-agency context, only rows whose agency belongs to the selected state agency
            ' are kept.
            If AppUser.LocationContext = LocationContext.StateAgency Then
                _list = (From item As ClinicSearch_Result In _list Where _validLocalAgencyIDs.Contains(item.LocalAgencyID) Select item).ToList
            End If
            ' In local-agency context, only rows of the selected local agency are kept, applied on
            ' top of any LocalAgencyID filter above.
            If AppUser.LocationContext = LocationContext.LocalAgency Then
                _list = (From item As ClinicSearch_Result _
                         In _list Where item.LocalAgencyID = AppUser.SelectedLocalAgency.ID).ToList
            End If
        End If
        ' A Nothing or empty service result is returned unchanged.
        Return _list
    End Function

    Public Function IsClinicNameDuplicate(ByVal ClinicID As Integer, ByVal ClinicName As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsClinicNameDuplicate(ClinicID, ClinicName)
    End Function
    Public Function IsClinicAlternateIdDuplicate(ByVal ClinicID As Integer, ByVal AlternateId As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsClinicAlternateIdDuplicate(ClinicID, AlternateId)
    End Function
    Public Function IsClinicPhysicalAddressDuplicate(ByVal ClinicID As Integer, ByVal PhysicalAddress As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsClinicPhysicalAddressDuplicate(ClinicID, PhysicalAddress)
    End Function

    ''' <summary>
    ''' The address getters call this to refill ClinicToAddresses; GetClinicToPhones below does the
    ''' same job for the phone getters.
    ''' </summary>
    Public Function GetClinicToAddresses(ByVal ClinicID As Integer) As List(Of ClinicToAddress)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicToAddresses(ClinicID)
    End Function
    Public Function GetClinicToPhones(ByVal ClinicID As Integer) As List(Of ClinicToPhone)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicToPhones(ClinicID)
    End Function

#Region "Update/Save"
    ''' <summary>
    ''' Add or Update the Clinic Info
    ''' </summary>
    ''' <remarks>Call Add or Update by ID</remarks>
    Public Sub SaveInfo(ByVal IsDisconnected As Boolean)
        ' _clinic carries only ID, AlternateId and ClinicName for the EBT save at the end of this
        ' method.
        Dim _clinic As Clinic = New Clinic()
        Dim _phoneTypeIDs As New List(Of Integer)
        Dim _phoneNumbers As New List(Of Integer)
        Dim _phoneHasExts As New List(Of Integer)
        Dim _primaryPhoneIndex As Integer? = Nothing
        ' Finds the index of the first contact phone flagged primary and stays Nothing when no
        ' phone is flagged; for example, phones flagged False, True, True give index 1.
        ' ClinicContactPerson must be set, because its phone list is read unconditionally.
        For _phoneIndex As Integer = 0 To ClinicContactPerson.ClinicContactPersonToPhones.Count - 1
            If ClinicContactPerson.ClinicContactPersonToPhones(_phoneIndex).Phone.IsPrimary = True Then
                _primaryPhoneIndex = _phoneIndex
                Exit For
            End If
        Next
        ' One data-service call receives this clinic, the contact phones, the primary index, the
        ' contact's primary telephone ID and the Configuration, which is read through its lazy
        ' getter.
        Dim _resultClinic As Clinic = DataServicesFactory.GetSecurityDataservice.AddOrUpdateClinic(Me, ClinicContactPerson.ClinicContactPersonToPhones, _primaryPhoneIndex, ClinicContactPerson.PrimaryTelephoneID, Configuration)
        'Update saved Clinic's information to current Clinic
        With _resultClinic
            ' Copies back the saved ID and child lists, so the lazy getters and the EBT step below
            ' work from the stored state rather than the objects held before the save.
            ID = .ID
            ClinicToPhones = .ClinicToPhones
            ClinicToAddresses = .ClinicToAddresses
            ClinicFunctionOrders = .ClinicFunctionOrders
            ClinicContactPerson = .ClinicContactPerson
            ClinicOperationalPeriods = .ClinicOperationalPeriods
        End With

        _clinic.ID = ID
        _clinic.AlternateId = AlternateId
        _clinic.ClinicName = ClinicName

        Dim _address As New Address()

        ' If the flag is set, the first mailing link is used; otherwise the first link in list
        ' order is used, and a Nothing flag counts as False. A matching link must exist, because
        ' .Address is read straight from FirstOrDefault.
        If IsMailingAddressDifferent Then
            _address = (From _add In ClinicToAddresses
                Where _add.IsMailingAddress.GetValueOrDefault).FirstOrDefault.Address
        Else
            _address = (From _add In ClinicToAddresses).FirstOrDefault.Address
        End If

        ' Passes the Telephone getter's number, or an empty string when there is no telephone,
        ' together with the contact's Person and the address chosen above.
        SaveorUpdateClinicInEBT(_clinic, LocalAgencyID, If(Telephone IsNot Nothing, Telephone.Number, String.Empty), ClinicContactPerson.Person, _address, IsDisconnected)
    End Sub
#End Region

    ''' <summary>
    ''' LocalAgency is loaded from LocalAgencyID when it is missing, because its StateAgencyID is
    ''' needed for the function-order query.
    ''' </summary>
    Public Sub LoadClinicFunctionOrders()
        If LocalAgency Is Nothing Then
            LocalAgency = LocalAgency.GetLocalAgency(LocalAgencyID)
        End If
        ClinicFunctionOrders = DataServicesFactory.GetSecurityDataservice().GetClinicCertificationFunctionOrders(ID, LocalAgency.StateAgencyID).ToList()

    End Sub

#Region "Shared Create/Update Functions"
    ''' <summary>
    ''' From here through GetLocalAgencyAllClinicsFoodCostByReportingPeriod, each reporting function
    ''' passes its period arguments to the security data service and returns the result without
    ''' further work.
    ''' </summary>
    Public Shared Function GetCaseloadToTotalStaffRatioByReportingPeriodClinics(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Integer, Decimal?))
        Return DataServicesFactory.GetSecurityDataservice.GetCaseloadToTotalStaffRatioByReportingPeriodClinics(CurrentMonthToDate, Year, Month, ShowForAllMonths, ClinicIDs)
    End Function

    Public Shared Function GetCaseloadToStaffRatioByReportingPeriodRoleClinics(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Integer, List(Of Tuple(Of Integer, Decimal?))))
        Return DataServicesFactory.GetSecurityDataservice.GetCaseloadToStaffRatioByReportingPeriodRoleClinics(CurrentMonthToDate, Year, Month, ShowForAllMonths, ClinicIDs)
    End Function

    Public Shared Function GetCaseloadToStaffRatioByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As Tuple(Of Integer, Decimal, Decimal, Decimal, List(Of Tuple(Of String, Decimal)))
        Return DataServicesFactory.GetSecurityDataservice.GetCaseloadToStaffRatioByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function


    Public Shared Function GetClinicsAppointmentsCountByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of Tuple(Of Integer, Integer, Integer?))
        Return DataServicesFactory.GetSecurityDataservice.GetClinicsAppointmentsCountByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetClinicWalkInsCountByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of Tuple(Of Integer, Integer))
        Return DataServicesFactory.GetSecurityDataservice.GetClinicWalkInsCountByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetAppointmentsCountByClinicReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of Tuple(Of String, Integer?, Integer?, Decimal?, Integer?, Integer?))
        Return DataServicesFactory.GetSecurityDataservice.GetAppointmentsCountByClinicReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetClinicsAppointmentsCountByFamilies(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of Tuple(Of String, Integer, Integer?))
        Return DataServicesFactory.GetSecurityDataservice.GetClinicsAppointmentsCountByFamilies(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetClinicsAppointmentsCountByIndividuals(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of Tuple(Of String, Integer, Integer?))
        Return DataServicesFactory.GetSecurityDataservice.GetClinicsAppointmentsCountByIndividuals(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetClinicTotalCertificationsAverageLocalAgencyStateAgencyCertificationsByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As Tuple(Of List(Of Tuple(Of Integer, Integer)), Double, Double)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicTotalCertificationsAverageLocalAgencyStateAgencyCertificationsByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetClinicsCertificationsByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of Tuple(Of Integer, Integer, Integer))
        Return DataServicesFactory.GetSecurityDataservice.GetClinicsCertificationsByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetSpaceToCaseloadRatioByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of Tuple(Of Integer, Decimal?))
        Return DataServicesFactory.GetSecurityDataservice.GetSpaceToCaseloadRatioByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetClinicFoodCostByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As FoodCostReport
        Return DataServicesFactory.GetSecurityDataservice.GetClinicFoodCostByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetLocalAgencyAllClinicsFoodCostByReportingPeriod(ByVal CurrentMonthToDate As Boolean, ByVal Year As FiscalYear, ByVal Month As Integer, ByVal ShowForAllMonths As Boolean, ByVal ModelClinicID As Integer) As List(Of FoodCostReport)
        Return DataServicesFactory.GetSecurityDataservice.GetLocalAgencyAllClinicsFoodCostByReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Sub SaveorUpdateClinicInEBT(ByVal Clinic As Clinic, ByVal LocalAgencyID As Integer, ByVal PhoneNumber As String, ByVal Person As Person, ByVal Address As Address, ByVal IsDisconnected As Boolean)
        ' Adds the current state agency ID from AppUser.GetStateAgencyID to the caller's
        ' arguments; SaveInfo calls this as its last step.
        DataServicesFactory.GetSecurityDataservice.SaveorUpdateClinicInEBT(Clinic, LocalAgencyID, PhoneNumber, Person, Address, AppUser.GetStateAgencyID(), IsDisconnected)
    End Sub
#End Region

    ''' <summary>
    ''' This overload returns the service result directly, without the agency, permission and
    ''' location-context filtering of the five-argument version.
    ''' </summary>
    Public Shared Function GetClinicBasicInfoByCriteria(ClinicName As String, ClinicID As Integer?, AltId As String) As List(Of ClinicSearch_Result)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicBasicInfoByCriteria(ClinicName, ClinicID, AltId)
    End Function

    Public Shared Function GetClinicsByLocalAgencyIDs(ByVal LocalAgencyIDs As List(Of Integer)) As List(Of Clinic)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicsByLocalAgencyIDs(LocalAgencyIDs)
    End Function

    ''' <summary>
    ''' SendMail and the text, email and autodial functions below each forward their arguments to a
    ''' data service and return its result unchanged.
    ''' </summary>
    Public Shared Function SendMail(ByVal serializeableMailMessage As Framework.Network.SerializeableMailMessage) As Boolean
        Return DataServicesFactory.GetCommonDataservice.SendMail(serializeableMailMessage)
    End Function

    Public Shared Function SendTextCommunication(ByVal _flowdocument As String, ByVal _phonenumber As String, ByVal _fromemailaddress As String, ByVal _subject As String, ByVal _carrier As String) As Boolean
        Return DataServicesFactory.GetAppointmentDataService.SendTextCommunication(_flowdocument, _phonenumber, _fromemailaddress, _subject, _carrier)
    End Function

    Public Shared Function SendEmailCommunication(ByVal _flowdocument As String, ByVal _emailaddress As String, ByVal _fromemailaddress As String, ByVal _subject As String, Optional _attachments As List(Of AttachmentsList) = Nothing) As Boolean
        Return DataServicesFactory.GetAppointmentDataService.SendEmailCommunication(_flowdocument, _emailaddress, _fromemailaddress, _subject, _attachments)
    End Function

    Public Shared Function AutodialProcess(ByVal processStateId As Integer, Optional QueueIDList As List(Of Integer) = Nothing) As Integer
        Return DataServicesFactory.GetAppointmentDataService().AutodialProcess(processStateId, QueueIDList)
    End Function

#End Region

#Region "Helper Methods"

    ''' <summary>
    ''' Keeps each ClinicCheckout's back-reference in step with the collection it is added to or
    ''' removed from. Added items point at this clinic. Removed items are cleared only if they still
    ''' point here, so an item that already moved to another clinic is left alone.
    ''' </summary>
    Private Sub FixupClinicCheckouts(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.NewItems
                item.Clinic = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.OldItems
                If ReferenceEquals(item.Clinic, Me) Then
                    item.Clinic = Nothing
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Same back-reference rule, applied to FoodInstrument items.
    ''' </summary>
    Private Sub FixupFoodInstruments(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As FoodInstrument In e.NewItems
                item.Clinic = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As FoodInstrument In e.OldItems
                If ReferenceEquals(item.Clinic, Me) Then
                    item.Clinic = Nothing
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same back-reference rule, applied to ClinicToAddress items.
    ''' </summary>
    Private Sub FixupClinicToAddresses(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicToAddress In e.NewItems
                item.Clinic = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicToAddress In e.OldItems
                If ReferenceEquals(item.Clinic, Me) Then
                    item.Clinic = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Plain backing list: the address getters fill it, UpdatePhysicalAndMailingAddress edits it,
    ''' and SaveInfo replaces it with the saved list.
    ''' </summary>
    Private m_ClinicToAddresses As List(Of ClinicToAddress)
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property ClinicToAddresses() As List(Of ClinicToAddress)
        Get
            Return m_ClinicToAddresses
        End Get
        Set(value As List(Of ClinicToAddress))
            m_ClinicToAddresses = value
        End Set
    End Property

    ''' <summary>
    ''' Plain backing list that the Telephone and Fax getters fill, UpdateTelephoneAndFax edits, and
    ''' SaveInfo replaces.
    ''' </summary>
    Private m_ClinicToPhones As List(Of ClinicToPhone)
    <DataMember(EmitDefaultValue:=False)>
    Public Property ClinicToPhones() As List(Of ClinicToPhone)
        Get
            Return m_ClinicToPhones
        End Get
        Set(value As List(Of ClinicToPhone))
            m_ClinicToPhones = value
        End Set
    End Property

    ''' <summary>
    ''' Contact person whose phones and Person SaveInfo reads unconditionally.
    ''' </summary>
    Private m_Person As ClinicContactPerson
    <DataMember(EmitDefaultValue:=False)>
    Public Property ClinicContactPerson() As ClinicContactPerson
        Get
            Return m_Person
        End Get
        Set(value As ClinicContactPerson)
            m_Person = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by LoadClinicFunctionOrders or replaced by SaveInfo after a save.
    ''' </summary>
    Private m_ClinicFunctionOrders As List(Of ClinicFunctionOrder)
    <DataMember(EmitDefaultValue:=False)> _
    Public Property ClinicFunctionOrders() As List(Of ClinicFunctionOrder)
        Get
            Return m_ClinicFunctionOrders
        End Get
        Set(value As List(Of ClinicFunctionOrder))
            m_ClinicFunctionOrders = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read as a FixupCollection wired to FixupAppUsers, so each user added to it
    ''' gets its Clinic set to this clinic.
    ''' </summary>
    Private _appUsers As ICollection(Of AppUser)
    Public Overridable Property AppUsers() As ICollection(Of AppUser)
        Get
            If _appUsers Is Nothing Then
                Dim newCollection As New FixupCollection(Of AppUser)
                AddHandler newCollection.CollectionChanged, AddressOf FixupAppUsers
                _appUsers = newCollection
            End If
            Return _appUsers
        End Get
        Set(value As ICollection(Of AppUser))
            ' The handler moves with the collection: it is unhooked from the old FixupCollection
            ' and hooked to the new one. A value that is not a FixupCollection gets no handler, so
            ' its users' back-references are not maintained.
            If Not ReferenceEquals(_appUsers, value) Then
                Dim previousValue As FixupCollection(Of AppUser) = TryCast(_appUsers, FixupCollection(Of AppUser))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupAppUsers
                End If
                _appUsers = value
                Dim newValue As FixupCollection(Of AppUser) = TryCast(value, FixupCollection(Of AppUser))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupAppUsers
                End If
            End If
        End Set
    End Property

    Private _appUser As AppUser
    ''' <summary>
    ''' Assigning a different user calls FixupAppUser with the previous one, which moves this clinic
    ''' between the two users' Clinics lists and updates CreatedByAppUserID.
    ''' </summary>
    Public Overridable Property AppUser() As AppUser
        Get
            Return _appUser
        End Get
        Set(value As AppUser)
            If Not ReferenceEquals(_appUser, value) Then
                Dim previousValue As AppUser = _appUser
                _appUser = value
                FixupAppUser(previousValue)
            End If
        End Set
    End Property

    Private _appUser1 As AppUser
    ''' <summary>
    ''' Assigning a different user calls FixupAppUser1, which moves this clinic between the users'
    ''' Clinics1 lists and updates LastModifiedByAppUserID.
    ''' </summary>
    Public Overridable Property AppUser1() As AppUser
        Get
            Return _appUser1
        End Get
        Set(value As AppUser)
            If Not ReferenceEquals(_appUser1, value) Then
                Dim previousValue As AppUser = _appUser1
                _appUser1 = value
                FixupAppUser1(previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Removes this clinic from the old user's list only if it is present and adds it to the new
    ''' user's list only if it is absent, so repeated calls add no duplicates. The creator ID is
    ''' written only when it differs.
    ''' </summary>
    Private Sub FixupAppUser(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.Clinics.Contains(Me) Then
            previousValue.Clinics.Remove(Me)
        End If

        If Me.AppUser IsNot Nothing Then
            If Not Me.AppUser.Clinics.Contains(Me) Then
                Me.AppUser.Clinics.Add(Me)
            End If
            If Not Equals(CreatedByAppUserID, Me.AppUser.ID) Then
                CreatedByAppUserID = Me.AppUser.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as FixupAppUser, but for Clinics1 and LastModifiedByAppUserID.
    ''' </summary>
    Private Sub FixupAppUser1(previousValue As AppUser)
        If previousValue IsNot Nothing AndAlso previousValue.Clinics1.Contains(Me) Then
            previousValue.Clinics1.Remove(Me)
        End If

        If AppUser1 IsNot Nothing Then
            If Not AppUser1.Clinics1.Contains(Me) Then
                AppUser1.Clinics1.Add(Me)
            End If
            If Not Equals(LastModifiedByAppUserID, AppUser1.ID) Then
                LastModifiedByAppUserID = AppUser1.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same back-reference rule as the other Fixup handlers, setting or clearing each user's
    ''' Clinic.
    ''' </summary>
    Private Sub FixupAppUsers(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As AppUser In e.NewItems
                item.Clinic = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As AppUser In e.OldItems
                If ReferenceEquals(item.Clinic, Me) Then
                    item.Clinic = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Asks the common data service for checkout info by this clinic's ID; when none is returned,
    ''' CheckedOutDate keeps its previous value.
    ''' </summary>
    Private Sub SetCheckOutDateValue()
        Dim _checkoutinfo As DataSyncCheckOutInfo = DataServicesFactory.GetCommonDataservice().GetCheckOutInfo(ID)
        If Not _checkoutinfo Is Nothing Then
            CheckedOutDate = _checkoutinfo.CheckoutDate
        End If
    End Sub

    Public Function GetClinicAlternateIDByTruncatingLocalAgencyAlternateID() As String
        ' Reads this clinic's own AlternateId, which must not be Nothing because its Length is
        ' read.
        Dim localagencyalternateid As String = Me.AlternateId
        ' Keeps the last two characters, and a shorter value is then left-padded with "0"; for
        ' example, "A1234" gives "34" and "7" gives "07".
        Dim _AltId As String = (If(localagencyalternateid.Length >= 2, localagencyalternateid.Substring(localagencyalternateid.Length - 2), localagencyalternateid))
        _AltId = _AltId.PadLeft(2, "0"c)
        Return _AltId
    End Function
#End Region

End Class
