Imports System.Runtime.Serialization

''' <summary> Family Communication data class </summary>
<DataContract()> <Serializable()>
Public Class CommunicationQueue
    Inherits Tormevo.Model.ModelBase

    ''' <summary> FK to CommunicationType </summary>
    <DataMember()> Public Property CommunicationTypeID As Integer

    ''' <summary> CommunicationTemplate type of communication.  ONLY for tracking TemplateEnumID.  This is used to get the list of available communication templates </summary>
    <DataMember()> Public Property TemplateEnumID As Integer

    ''' <summary> used to get rctAppointmentStatusID, used to get list of available communication templates </summary>
    <DataMember()> Public Property ctCommunicationTemplateTypeID As Integer?

    ''' <summary> FK to Family </summary>
    <DataMember()> Public Property FamilyID As Integer?

    ''' <summary> FK to Individual (aka client) </summary>
    <DataMember()> Public Overridable Property IndividualID As Integer?

    ''' <summary> FK to Appointment.  THIS indicates that this is an Appointment-related communication (i.e. Appontment Reminders, Certification Results, Appointment Letters) </summary>
    <DataMember()> Public Property AppointmentID As Integer?

    ''' <summary> FK to ClassAttendee.  THIS indicates that this is a ClassAttendee-related communication (i.e. Appontment Reminders </summary>
    <DataMember()> Public Property ClassAttendeeID As Integer?

    ''' <summary> not currently used.  FK to StaffEventID. </summary>
    <DataMember()> Public Property StaffEventID As Integer?

    ''' <summary> FK to Clinic.  Used for Clinic-level communications (i.e. WIC Holiday Closures) </summary>
    <DataMember()> Public Property ClinicID As Integer?

    ''' <summary> FK to LocalAgency.  Used for LocalAgency-level communications (i.e. Staff clinic assignments) </summary>
    <DataMember()> Public Property LocalAgencyID As Integer?

    ''' <summary> FK to StateAgency.  Used for StateAgency-level communications (i.e. Provisional Staff credentials) </summary>
    <DataMember()> Public Property StateAgencyID As Integer?

    ''' <summary> boolean indicating if a message was sent for this reminder </summary>
    <DataMember()> Public Property CommunicationSent As Boolean

    ''' <summary> DateTime a message was sent or null </summary>
    <DataMember()> Public Property CommunicationSentDate As DateTime?

    ''' <summary>
    ''' Per-channel send results. Nothing means the channel was not recorded.
    ''' </summary>
    <DataMember()> Public Property CommunicationSentEmail As Boolean?
    <DataMember()> Public Property CommunicationSentMail As Boolean?
    <DataMember()> Public Property CommunicationSentPhone As Boolean?

    <DataMember()> Public Property AutoDialerResponseDate As DateTime?
    <DataMember()> Public Property AutoDialerCallOutcome As String
    <DataMember()> Public Property ReferredOrganizationID As Integer
    ''' <summary> tests if the AppointmentID property has a value </summary>
    Private ReadOnly Property HasAppointmentID As Boolean
        Get
            Return Me.AppointmentID.HasValue
        End Get
    End Property
    ''' <summary>
    ''' Unlike AppointmentID, this only switches template matching to appointment status. It
    ''' never changes the communication type.
    ''' </summary>
    Private ReadOnly Property HasClassAttendeeID As Boolean
        Get
            Return Me.ClassAttendeeID.HasValue
        End Get
    End Property

    ''' <summary> Save changes to an existing Communication Queue record, or create a new one if no record exists. </summary>
    Public Shared Function AddOrUpdateToCommunicationQueue(CommunicationQueue As CommunicationQueue) As Boolean
        ' All queue persistence goes through the appointment data service. The Boolean result
        ' comes from that service.
        Return Model.DataServicesFactory.GetAppointmentDataService().AddOrUpdateToCommunicationQueue(CommunicationQueue)
    End Function
    Public Shared Function AddOrUpdateToCommunicationQueueResults(CommunicationQueue As CommunicationQueue, _flowdoc As String) As Boolean
        Return Model.DataServicesFactory.GetAppointmentDataService().AddOrUpdateToCommunicationQueueResults(CommunicationQueue, _flowdoc)
    End Function
    Public Shared Function AddOrUpdateToCommunicationQueueByAppointmentID(AppointmentID As Integer) As Boolean
        Return Model.DataServicesFactory.GetAppointmentDataService().AddOrUpdateToCommunicationQueueByAppointmentID(AppointmentID)
    End Function

#Region "Nutrition Education"
    Public Shared Function RescheduleCommunicationQueue(_NewAppointmentID As Integer) As Boolean
        Return Model.DataServicesFactory.GetAppointmentDataService().RescheduleCommunicationQueue(_NewAppointmentID)
    End Function
    ''' <summary> Save changes to an existing Communication Queue record for Updateing NutritionClassReminder, or create a new one if no record exists. </summary>
    Public Shared Function AddOrUpdateNutritionEducationToCommunicationQueue(_ClassAttendeesToBeScheduled As List(Of NutritionEducationClassAttendee)) As Boolean
        Return Model.DataServicesFactory.GetAppointmentDataService().AddOrUpdateNutritionEducationToCommunicationQueue(_ClassAttendeesToBeScheduled)
    End Function

#End Region

    ''' <summary> Delete a record from the Communication Queue table </summary>
    Public Shared Function DeleteCommunicationQueue(CommunicationQueue As CommunicationQueue) As Boolean
        Return Model.DataServicesFactory.GetAppointmentDataService().DeleteCommunicationQueue(CommunicationQueue)
    End Function

    ''' <summary> Delete a record from the Communication Queue table by ID </summary>
    Public Shared Function DeleteFamilyCommunicationByID(ByVal ID As Integer) As Boolean
        ' When no record has this ID, the function ends without a Return and yields False.
        Dim _CommunicationQueue = CommunicationQueue.GetCommunicationQueueByID(ID)
        If _CommunicationQueue IsNot Nothing Then
            Return CommunicationQueue.DeleteCommunicationQueue(_CommunicationQueue)
        End If
    End Function

    ''' <summary> Returns all Communication Queue records for the clinic </summary>
    Public Shared Function GetAllCommunicationQueue(ClinicID As Integer) As List(Of CommunicationQueue)
        Return Model.DataServicesFactory.GetAppointmentDataService().GetAllCommunicationQueue(ClinicID)
    End Function
    Public Shared Function GetAllCommunicationQueueforLocalAgency(LocalAgencyID As Integer) As List(Of CommunicationQueue)
        Return Model.DataServicesFactory.GetAppointmentDataService().GetAllCommunicationQueueforLocalAgency(LocalAgencyID)
    End Function
    Public Shared Function GetAllCommunicationQueueforStateAgency(StateAgencyID As Integer) As List(Of CommunicationQueue)
        Return Model.DataServicesFactory.GetAppointmentDataService().GetAllCommunicationQueueforStateAgency(StateAgencyID)
    End Function
    Public Shared Function GetAllCommunicationQueueFiltered(ClinicID As Integer, filter As CommunicationQueueFilter) As List(Of CommunicationQueue)
        Return Model.DataServicesFactory.GetAppointmentDataService().GetAllCommunicationQueueFiltered(ClinicID, filter)
    End Function

    ''' <summary> Check for any records of this type that exist at the agency/clinic for this family </summary>
    Public Shared Function GetAllCommunicationQueueByFamily(FamilyID As Integer, CommunicationTypeID As Integer) As Boolean
        Dim _Flag As Boolean
        Dim _CommunicationQueueList As New List(Of CommunicationQueue)
        ' Only the queue of the current clinic is searched, whatever the family's own clinic
        ' is.
        _CommunicationQueueList = CommunicationQueue.GetAllCommunicationQueue(Clinic.Current.ID)
        For Each CQ In _CommunicationQueueList
            ' FamilyID is nullable, so entries without a family never match. The loop reads
            ' every entry even after a match.
            If CQ.FamilyID = FamilyID And CQ.CommunicationTypeID = CommunicationTypeID Then
                _Flag = True
            End If
        Next
        Return _Flag
    End Function

#Region "Get Function"
    ''' <summary> Returns the parent Appointment </summary>
    Public Function GetAppointment() As Appointment
        ' With no AppointmentID this returns Nothing without calling the appointment lookup.
        If HasAppointmentID Then
            Return AppointmentModule.GetAppointmentByID(AppointmentID.Value)
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GetCommunicationQueueByID(_CommunicationQueueID As Integer) As CommunicationQueue
        Return Model.DataServicesFactory.GetAppointmentDataService().GetCommunicationQueueByID(_CommunicationQueueID)
    End Function

    ''' <summary> Returns a CommunicationTemplate object using the preferred method of contact </summary>
    Public Overridable Function GetCommunicationTemplate() As CommunicationTemplate
        ' The contact method comes from the family, or from the defaults in
        ' GetPreferredMethodOfContact.
        Return GetCommunicationTemplate(GetPreferredMethodOfContact())
    End Function

    ''' <summary> Returns a CommunicationTemplate object given the _PreferredMethodOfContactID provided </summary>
    Public Function GetCommunicationTemplate(_PreferredMethodOfContactID As Integer) As CommunicationTemplate
        Dim _CommunicationTypeID As Integer = CommunicationTypeID
        If HasAppointmentID Then
            ' Only entries with an AppointmentID get here. A TemplateEnumID of 99 or 999 means
            ' the communication type comes from the appointment type's name. Any other value
            ' is used directly as the CommunicationTypeID, and the stored CommunicationTypeID
            ' is ignored.
            If TemplateEnumID = 99 OrElse TemplateEnumID = 999 Then
                Dim _Appointment = GetAppointment()
                _CommunicationTypeID = GetCommunicationTypeFromAppointmentName(_Appointment.AppointmentType.Name)
            Else
                _CommunicationTypeID = TemplateEnumID
            End If
        End If
        Dim _CT = Model.CommunicationType.GetCommunicationTypeByID(_CommunicationTypeID)
        ' TemplateManagerID chooses the level that owns the templates: 1 is state agency, 2 is
        ' local agency and 3 is clinic. Any other value throws ArgumentException, so every
        ' CommunicationType must carry one of these three.
        Select Case _CT.TemplateManagerID
            Case 1 : Return GetCommunicationTemplate_State(_PreferredMethodOfContactID, _CommunicationTypeID)
            Case 2 : Return GetCommunicationTemplate_Agency(_PreferredMethodOfContactID, _CommunicationTypeID)
            Case 3 : Return GetCommunicationTemplate_Clinic(_PreferredMethodOfContactID, _CommunicationTypeID)
            Case Else : Throw New ArgumentException($"{_CT.TemplateManagerID.ToString} is an invalid argument for TemplateManagerID")
        End Select
    End Function
    Private Function GetCommunicationTemplate_State(_PreferredMethodOfContactID As Integer, _CommunicationTypeID As Integer) As CommunicationTemplate
        Dim _CommunicationTemplateList As List(Of CommunicationTemplate) = CommunicationTemplate.GetCommunicationTemplatesForStateAgencyByCommunicationType(_CommunicationTypeID, GetStateAgencyID, 0, 0)
        Dim _CT = GetCommunicationDeliveryMethod(_PreferredMethodOfContactID)
        Dim _Template As New CommunicationTemplate
        If HasAppointmentID OrElse HasClassAttendeeID Then
            Dim _AppointmentStatusID = GetAppointmentStatusFromTemplateTypeID(ctCommunicationTemplateTypeID.GetValueOrDefault())
            ' Appointment and class entries match on the appointment status taken from
            ' ctCommunicationTemplateTypeID and on the exact delivery method. There is no
            ' fallback to another method, so the result is Nothing when no template fits. The
            ' New CommunicationTemplate above is always replaced.
            _Template = _CommunicationTemplateList.Where(Function(_template1)
                                                             Return If(_template1.ctAppointmentStatusID = _AppointmentStatusID And _template1.ClinicID Is Nothing And _template1.LocalAgencyID Is Nothing And _template1.ctCommunicationDeliveryMethodID = _CT, False)
                                                         End Function).FirstOrDefault
        Else
            '  this block is for Family-level Communications
            Dim _status = _CommunicationTemplateList.Where(Function(x) x.TemplateEnumID = Me.TemplateEnumID AndAlso x.ClinicID Is Nothing AndAlso x.LocalAgencyID Is Nothing)
            ' Prefer a template for the family's delivery method. If none exists, take the
            ' first template with the same TemplateEnumID in any method. The result is Nothing
            ' only when none exists at all.
            _Template = _status.FirstOrDefault(Function(x) x.ctCommunicationDeliveryMethodID = _CT)
            If _Template Is Nothing Then
                _Template = _status.FirstOrDefault
            End If
        End If
        Return _Template
    End Function
    Private Function GetCommunicationTemplate_Agency(_PreferredMethodOfContactID As Integer, _CommunicationTypeID As Integer) As CommunicationTemplate
        ' The list is loaded for the agency GetLocalAgency resolves, which may come from the
        ' clinic or family. The filters below still compare against this entry's own
        ' LocalAgencyID.
        Dim _CommunicationTemplateList As List(Of CommunicationTemplate) = CommunicationTemplate.GetCommunicationTemplatesForLocalAgencyByCommunicationType(_CommunicationTypeID, GetLocalAgency.ID, 0)
        Dim _CT = GetCommunicationDeliveryMethod(_PreferredMethodOfContactID)
        Dim _Template As New CommunicationTemplate
        If HasAppointmentID OrElse HasClassAttendeeID Then
            Dim _AppointmentStatusID = GetAppointmentStatusFromTemplateTypeID(ctCommunicationTemplateTypeID.GetValueOrDefault())
            _Template = _CommunicationTemplateList.Where(Function(_template1)
                                                             ' These nullable comparisons yield Nothing, which
                                                             ' the filter treats as False, when either
                                                             ' LocalAgencyID is empty. Templates without a
                                                             ' LocalAgencyID therefore never match, and neither
                                                             ' does anything when this entry has none.
                                                             Return If(_template1.LocalAgencyID = Me.LocalAgencyID And _template1.ClinicID Is Nothing And _template1.ctCommunicationDeliveryMethodID = _CT And _template1.ctAppointmentStatusID = _AppointmentStatusID, False)
                                                         End Function).FirstOrDefault
        Else
            '  this block is for Family-level Communications
            Dim _status = _CommunicationTemplateList.Where(Function(x) x.TemplateEnumID = Me.TemplateEnumID AndAlso x.ClinicID Is Nothing AndAlso Object.Equals(Me.LocalAgencyID, x.LocalAgencyID.Value))
            _Template = _status.FirstOrDefault(Function(x) x.ctCommunicationDeliveryMethodID = _CT)
            If _Template Is Nothing Then
                _Template = _status.FirstOrDefault
            End If
        End If
        Return _Template
    End Function
    Private Function GetCommunicationTemplate_Clinic(_PreferredMethodOfContactID As Integer, _CommunicationTypeID As Integer) As CommunicationTemplate
        ' A missing ClinicID loads templates for clinic 0.
        Dim _CommunicationTemplateList As List(Of CommunicationTemplate) = CommunicationTemplate.GetCommunicationTemplatesForClinicByCommunicationType(_CommunicationTypeID, ClinicID.GetValueOrDefault())
        Dim _CT = GetCommunicationDeliveryMethod(_PreferredMethodOfContactID)
        Dim _Template As New CommunicationTemplate
        If HasAppointmentID OrElse HasClassAttendeeID Then
            Dim _AppointmentStatusID = GetAppointmentStatusFromTemplateTypeID(ctCommunicationTemplateTypeID.GetValueOrDefault())
            _Template = _CommunicationTemplateList.Where(Function(_template1)
                                                             ' Nullable equality: when this entry has no
                                                             ' ClinicID, no template matches and Nothing is
                                                             ' returned.
                                                             Return If(_template1.ClinicID = Me.ClinicID And _template1.ctCommunicationDeliveryMethodID = _CT And _template1.ctAppointmentStatusID = _AppointmentStatusID, False)
                                                         End Function).FirstOrDefault
        Else
            '  this block is for Family-level Communications
            Dim _status = _CommunicationTemplateList.Where(Function(x) x.TemplateEnumID = Me.TemplateEnumID AndAlso Object.Equals(x.ClinicID, Me.ClinicID))
            _Template = _status.FirstOrDefault(Function(x) x.ctCommunicationDeliveryMethodID = _CT)
            If _Template Is Nothing Then
                _Template = _status.FirstOrDefault
            End If
        End If
        Return _Template
    End Function

    ''' <summary> Returns the parent CommunicationType </summary>
    Public Function GetCommunicationType() As CommunicationType
        Return CommunicationType.GetCommunicationTypeByID(CommunicationTypeID)
    End Function

    ''' <summary> Returns the parent Family </summary>
    Public Function GetFamily() As Family
        ' FamilyID wins over IndividualID. With neither set, the result is Nothing.
        If FamilyID.HasValue Then
            Return Family.GetFamily(FamilyID.Value)
        ElseIf IndividualID.HasValue Then
            Return Family.GetFamilyByIndividualId(IndividualID.Value)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary> Returns the parent Clinic </summary>
    Public Function GetClinic() As Clinic
        ' Fallback chain: the explicit clinic first, then the clinic of the linked family.
        If ClinicID.HasValue Then
            Return Clinic.GetClinicByID(ClinicID.Value)
        ElseIf FamilyID.HasValue OrElse IndividualID.HasValue Then
            Dim fam = GetFamily()
            Return fam.Clinic
        Else
            Return Nothing
        End If
    End Function

    ''' <summary> Returns the parent Local Agency </summary>
    Public Function GetLocalAgency() As LocalAgency
        ' Fallback chain: the explicit agency first, then the agency of the clinic resolved
        ' through GetClinic.
        If LocalAgencyID.HasValue Then
            Return Model.DataServicesFactory.GetCommonDataservice().GetLocalAgencyByID(LocalAgencyID.Value)
        ElseIf ClinicID.HasValue OrElse FamilyID.HasValue OrElse IndividualID.HasValue Then
            Dim _clinic = GetClinic()
            Return _clinic.LocalAgency
        Else
            Return Nothing
        End If
    End Function

    ''' <summary> Returns the Parents email address </summary>
    Public Function GetEmailAddress() As String
        ' The first owner set wins: family, then clinic, then local agency. An IndividualID
        ' alone is not checked, so such entries return an empty string.
        If FamilyID.HasValue Then
            Return GetFamily().EmailAddress
        ElseIf ClinicID.HasValue Then
            Return GetClinic().EmailAddress
        ElseIf LocalAgencyID.HasValue Then
            Return GetLocalAgency.EmailAddress
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Only 1, 2 and 5 have their own mapping. Every other contact method, including 0, is
    ''' treated as e-mail.
    ''' </summary>
    Private Function GetCommunicationDeliveryMethod(_PreferredMethodOfContactID As Integer) As CommunicationDeliveryMethod
        Select Case _PreferredMethodOfContactID
            Case 2 : Return CommunicationDeliveryMethod.E_mail
            Case 1 : Return CommunicationDeliveryMethod.Print
            Case 5 : Return CommunicationDeliveryMethod.Text
            Case Else : Return CommunicationDeliveryMethod.E_mail
        End Select
    End Function
    ''' <summary>
    ''' Template types 3 and 4 map to the opposite appointment status. Every other value passes
    ''' through unchanged, so 6 gives 6 and a missing type (0) gives status 0.
    ''' </summary>
    Public Shared Function GetAppointmentStatusFromTemplateTypeID(_CommunicationTemplateTypeID As Integer) As Integer
        Select Case _CommunicationTemplateTypeID
            Case 3 : Return 4
            Case 4 : Return 3
            Case Else : Return _CommunicationTemplateTypeID
        End Select
    End Function
    ''' <summary>
    ''' The names must equal the appointment type names exactly. Note that Nutrition Education
    ''' maps to 3 and Food Benefit Issuance to 4. Any other name keeps this entry's
    ''' CommunicationTypeID.
    ''' </summary>
    Private Function GetCommunicationTypeFromAppointmentName(_AppointmentName As String) As Integer
        Select Case _AppointmentName
            Case "Initial Certification" : Return 1
            Case "Subsequent Certification" : Return 2
            Case "Food Benefit Issuance" : Return 4
            Case "Nutrition Education - Individual" : Return 3
            Case Else : Return Me.CommunicationTypeID
        End Select
    End Function
    Public Function GetPreferredMethodOfContact() As Integer
        ' Defaults to 1, which GetCommunicationDeliveryMethod turns into Print.
        Dim _PreferredMethodOfContactID As Integer = 1
        Dim _Family As Family = GetFamily()
        ' A family without a preferred method gets the same defaults as no family.
        If _Family IsNot Nothing AndAlso _Family.PreferredMethodOfContactID.HasValue Then
            _PreferredMethodOfContactID = _Family.PreferredMethodOfContactID.Value
        ElseIf ctCommunicationTemplateTypeID = 6 Then
            _PreferredMethodOfContactID = 2
        End If
        Return _PreferredMethodOfContactID
    End Function
    ''' <summary>
    ''' Lookup order: this entry's own state agency, then the user's selected state agency, then
    ''' the state agency of the resolved local agency.
    ''' </summary>
    Private Function GetStateAgencyID() As Integer
        If StateAgencyID.HasValue Then
            Return StateAgencyID.Value
        ElseIf AppUser.SelectedStateAgency IsNot Nothing Then
            Return AppUser.SelectedStateAgency.ID
        Else
            Return GetLocalAgency().StateAgencyID
        End If
    End Function
#End Region

    ''' <summary>copies values from this object to the one passed in by ref</summary>
    Public Sub CopyValuesTo(ByRef Target As CommunicationQueue)

        ' ReferredOrganizationID is not copied, so the target keeps its own value for it.
        With Target
            .ID = Me.ID
            .CommunicationTypeID = Me.CommunicationTypeID
            .TemplateEnumID = Me.TemplateEnumID
            .ctCommunicationTemplateTypeID = Me.ctCommunicationTemplateTypeID
            .FamilyID = Me.FamilyID
            .AppointmentID = Me.AppointmentID
            .ClassAttendeeID = Me.ClassAttendeeID
            .StaffEventID = Me.StaffEventID
            .ClinicID = Me.ClinicID
            .LocalAgencyID = Me.LocalAgencyID
            .StateAgencyID = Me.StateAgencyID
            .IndividualID = Me.IndividualID
            .CommunicationSent = Me.CommunicationSent
            .CommunicationSentDate = Me.CommunicationSentDate
            .CommunicationSentEmail = Me.CommunicationSentEmail
            .CommunicationSentMail = Me.CommunicationSentMail
            .CommunicationSentPhone = Me.CommunicationSentPhone
            .AutoDialerResponseDate = Me.AutoDialerResponseDate
            .AutoDialerCallOutcome = Me.AutoDialerCallOutcome
        End With

    End Sub

    ''' <summary>Print output of this object's properties</summary>
    Public Overrides Function ToString() As String
        Return "CommunicationQueue " & Me.ID
    End Function

End Class
Public Class AttachmentsList
    Inherits Tormevo.Model.ModelBase
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    Private m_Name As String

End Class
