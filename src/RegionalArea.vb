' Model for a regional area under a state agency: its name and SOUNDEX form, alternate ID, email,
' effective date range, addresses, phones and contact person. Instance methods send parts of the
' current state to the security data service and, on success, update or clear the matching local
' property. Shared methods look up or save areas and clinic assignments. Nothing is sent
' automatically, so callers set properties and then call the matching update method. The SOUNDEX
' value is stored as given and is never computed here.
Imports System.Runtime.Serialization

<Serializable()> <DataContract()> Public Class RegionalArea
    Inherits ModelBase

    Private m_RegionalAreaName As String
    <DataMember()> Public Property RegionalAreaName As String
        Get
            Return m_RegionalAreaName
        End Get
        Set(value As String)
            m_RegionalAreaName = value
        End Set
    End Property

    Private m_RegionalAreaNameSOUNDEX As String
    <DataMember()> Public Property RegionalAreaNameSOUNDEX As String
        Get
            Return m_RegionalAreaNameSOUNDEX
        End Get
        Set(value As String)
            m_RegionalAreaNameSOUNDEX = value
        End Set
    End Property

    Private m_AlternateId As String
    <DataMember()> Public Property AlternateId As String
        Get
            Return m_AlternateId
        End Get
        Set(value As String)
            m_AlternateId = value
        End Set
    End Property

    Private m_EmailAddress As String
    ''' <summary>
    ''' EmitDefaultValue False leaves this member, and the others marked the same way, out of the
    ''' serialized output when it is Nothing.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property EmailAddress As String
        Get
            Return m_EmailAddress
        End Get
        Set(value As String)
            m_EmailAddress = value
        End Set
    End Property

    Private m_stateAgencyID As Integer
    <DataMember()> Public Overridable Property StateAgencyID As Integer
        Get
            Return m_stateAgencyID
        End Get
        Set(value As Integer)
            ' Object.Equals compares the boxed values, so assigning the current value leaves the
            ' field untouched. The result is the same as a plain assignment.
            If Not Object.Equals(m_stateAgencyID, value) Then
                m_stateAgencyID = value
            End If
        End Set
    End Property

    Private m_EffectiveStartDate As Date
    <DataMember()> Public Property EffectiveStartDate As Date
        Get
            Return m_EffectiveStartDate
        End Get
        Set(value As Date)
            m_EffectiveStartDate = value
        End Set
    End Property

    Private m_EffectiveEndDate As Date?
    <DataMember()> Public Property EffectiveEndDate As Date?
        Get
            Return m_EffectiveEndDate
        End Get
        Set(value As Date?)
            m_EffectiveEndDate = value
        End Set
    End Property

    Private _StateAgency As StateAgency
    ''' <summary>
    ''' Not a DataMember, so the agency object is lost in data contract serialization and only
    ''' StateAgencyID is carried.
    ''' </summary>
    Public Property StateAgency As StateAgency
        Get
            Return _StateAgency
        End Get
        Set(value As StateAgency)
            _StateAgency = value
        End Set
    End Property

    Private m_IsMailingAddressDifferent As Boolean?
    <DataMember(EmitDefaultValue:=False)> Public Property IsMailingAddressDifferent As Boolean?
        Get
            Return m_IsMailingAddressDifferent
        End Get
        Set(value As Boolean?)
            ' With a nullable Boolean, Not Nothing is Nothing and If treats it as false, so the
            ' mailing address is cleared only when value is False. Setting Nothing or True keeps
            ' it. The field is written directly, bypassing the MailingAddress setter.
            If Not value Then m_MailingAddress = Nothing
            m_IsMailingAddressDifferent = value
        End Set
    End Property

    Private m_MailingAddress As RegionalAreaToAddress
    <DataMember(EmitDefaultValue:=False)> Public Property MailingAddress As RegionalAreaToAddress
        Get
            Return m_MailingAddress
        End Get
        Set(value As RegionalAreaToAddress)
            m_MailingAddress = value
        End Set
    End Property

    Private m_PhysicalAddress As RegionalAreaToAddress
    <DataMember(EmitDefaultValue:=False)> Public Property PhysicalAddress As RegionalAreaToAddress
        Get
            Return m_PhysicalAddress
        End Get
        Set(value As RegionalAreaToAddress)
            m_PhysicalAddress = value
        End Set
    End Property

    Private m_Telephone As RegionalAreaToPhone
    <DataMember(EmitDefaultValue:=False)> Public Property Telephone As RegionalAreaToPhone
        Get
            Return m_Telephone
        End Get
        Set(value As RegionalAreaToPhone)
            m_Telephone = value
        End Set
    End Property

    Private m_FaxNumber As RegionalAreaToPhone
    <DataMember(EmitDefaultValue:=False)> Public Property FaxNumber As RegionalAreaToPhone
        Get
            Return m_FaxNumber
        End Get
        Set(value As RegionalAreaToPhone)
            m_FaxNumber = value
        End Set
    End Property

    Private m_Person As RegionalAreaContactPerson
    <DataMember(EmitDefaultValue:=False)> Public Property ContactPerson As RegionalAreaContactPerson
        Get
            Return m_Person
        End Get
        Set(value As RegionalAreaContactPerson)
            m_Person = value
        End Set
    End Property

    Private m_RegionalAreaToPhones As List(Of RegionalAreaToPhone)
    <DataMember(EmitDefaultValue:=False)> Public Property RegionalAreaToPhones As List(Of RegionalAreaToPhone)
        Get
            Return m_RegionalAreaToPhones
        End Get
        Set(value As List(Of RegionalAreaToPhone))
            m_RegionalAreaToPhones = value

            ' Flags the first phone whose ID matches the contact's primary telephone ID. Other
            ' phones keep their IsPrimary value. No phone is flagged unless ContactPerson is set
            ' first, so renaming either property can change that order.
            If Not m_RegionalAreaToPhones Is Nothing AndAlso m_RegionalAreaToPhones.Count > 0 AndAlso ContactPerson IsNot Nothing Then
                ' Matches on the RegionalAreaToPhone ID, not the inner Phone's ID, and then sets
                ' the flag on the inner Phone.
                Dim i = m_RegionalAreaToPhones.Where(Function(x) x.ID = ContactPerson.PrimaryTelephoneID).FirstOrDefault
                If Not i Is Nothing Then i.Phone.IsPrimary = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' For AlternateId "12" and name "North" this gives "12 - North". The &amp; operator turns a
    ''' Nothing part into an empty string, so an unset name yields "12 - ".
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            Return AlternateId & " - " & RegionalAreaName
        End Get
    End Property

    ''' <summary>
    ''' Copies the navigation user's ID into the foreign-key property when the two differ, keeping
    ''' them in step. A Nothing user leaves the stored ID alone.
    ''' </summary>
    Private Sub FixupCreatedByAppUser(previousValue As AppUser)
        If CreatedByAppUser IsNot Nothing Then
            If Not Object.Equals(CreatedByAppUserID, CreatedByAppUser.ID) Then
                CreatedByAppUserID = CreatedByAppUser.ID
            End If
        End If
    End Sub

    Private Sub FixupLastModifiedByAppUser(previousValue As AppUser)
        If LastModifiedByAppUser IsNot Nothing Then
            If Not Object.Equals(LastModifiedByAppUserID, LastModifiedByAppUser.ID) Then
                LastModifiedByAppUserID = LastModifiedByAppUser.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Instance method that uses only its arguments, not this object's state. The service decides
    ''' what counts as a duplicate for the given area ID.
    ''' </summary>
    Public Function IsRegionalAreaNameDuplicate(RegionalAreaID As Integer, RegionalAreaName As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice().IsRegionalAreaNameDuplicate(RegionalAreaID, RegionalAreaName)
    End Function

    Public Function UpdateBasicInfo() As Integer
        ' Sends only the basic fields, including ID. Addresses, phones and the contact are saved
        ' by their own methods, and the returned Integer comes straight from the service.
        Return DataServicesFactory.GetSecurityDataservice().UpdateRegionalAreaBasicInfo(ID, m_stateAgencyID, m_AlternateId, m_RegionalAreaName, m_EmailAddress, m_EffectiveStartDate, m_EffectiveEndDate)
    End Function

    Public Shared Function GetRegionalArea(RegionalAreaID As Integer) As RegionalArea
        Return DataServicesFactory.GetSecurityDataservice().GetRegionalArea(RegionalAreaID)
    End Function

    Public Shared Function GetRegionalAreaAssociations(StateAgencyID As Integer, EffectiveDate As Date) As List(Of RegionalAreaTransport)
        Return DataServicesFactory.GetSecurityDataservice().GetRegionalAreaAssociations(StateAgencyID, EffectiveDate)
    End Function

    Public Shared Function GetRegionalAreaClinicsForClinic(ClinicID As Integer) As List(Of RegionalAreaClinic)
        Return DataServicesFactory.GetSecurityDataservice().GetRegionalAreaClinicsForClinic(ClinicID)
    End Function

    Public Shared Function GetEffectiveRegionalAreaForClinic(ClinicID As Integer, EffectiveDate As Date) As RegionalAreaClinic
        Dim l_EffectiveDate = EffectiveDate
        Dim l As List(Of RegionalAreaClinic) = DataServicesFactory.GetSecurityDataservice().GetRegionalAreaClinicsForClinic(ClinicID)
        ' Returns the first assignment, in service order, whose range contains EffectiveDate, with
        ' both bounds inclusive; an end date of Nothing counts as open. For an assignment running
        ' from day 1 to day 10, days 1 through 10 match and day 11 does not. Returns Nothing when
        ' nothing matches.
        Return l.Where(Function(_I) ((Not _I.EffectiveEndDate.HasValue OrElse _I.EffectiveEndDate >= l_EffectiveDate) AndAlso _I.EffectiveStartDate <= l_EffectiveDate)).FirstOrDefault
    End Function

    Public Shared Function SaveRegionalAreaClinic(ClinicAssignmentTimeframe As Tormevo.Model.RegionalAreaClinic) As Integer
        Return DataServicesFactory.GetSecurityDataservice().SaveRegionalAreaClinic(ClinicAssignmentTimeframe)
    End Function

    Public Shared Function DeleteRegionalAreaClinic(TimeframeID As Integer) As Boolean
        Return DataServicesFactory.GetSecurityDataservice().DeleteRegionalAreaClinic(TimeframeID)
    End Function

    Public Function DeleteRegionalAreaToPhone(RegionalAreaToPhoneID As Integer) As Boolean
        ' The local Telephone is cleared only when the service reports success. On False, nothing
        ' local changes.
        If DataServicesFactory.GetSecurityDataservice().DeleteRegionalAreaToPhone(RegionalAreaToPhoneID) Then
            Telephone = Nothing
            Return True
        Else
            Return False
        End If
    End Function

    Public Function RegionalAreaDeleteMailingAddress() As Boolean
        ' Requires MailingAddress to be set, because its ID is read first; the overload below
        ' takes the ID directly. In both cases the local address is cleared only on success.
        If DataServicesFactory.GetSecurityDataservice().RegionalAreaDeleteMailingAddress(MailingAddress.ID) Then
            MailingAddress = Nothing
            Return True
        Else
            Return False
        End If
    End Function

    Public Function RegionalAreaDeleteMailingAddress(RegionalAreaToMailingAddressID As Integer) As Boolean
        If DataServicesFactory.GetSecurityDataservice().RegionalAreaDeleteMailingAddress(RegionalAreaToMailingAddressID) Then
            MailingAddress = Nothing
            Return True
        Else
            Return False
        End If
    End Function

    Public Function UpdatePhysicalAddress() As Boolean
        ' On any exception the error is traced and the function returns False. The stored
        ' address is then left unchanged.
        Try
            ' Passes False as the mailing flag, where UpdateMailingAddress passes True. The
            ' address the service returns replaces the local one, so any values the service
            ' assigns are kept.
            PhysicalAddress = DataServicesFactory.GetSecurityDataservice().RegionalAreaUpdateAddress(ID, False, m_PhysicalAddress)
            Return True
        Catch ex As System.Exception
            Trace.TraceError(ex.ToString())
            Return False
        End Try
    End Function

    Public Function UpdateMailingAddress() As Boolean
        Try
            MailingAddress = DataServicesFactory.GetSecurityDataservice().RegionalAreaUpdateAddress(ID, True, m_MailingAddress)
            Return True
        Catch ex As System.Exception
            Trace.TraceError(ex.ToString())
            Return False
        End Try
    End Function

    Public Function AddOrUpdateContactPerson(Obj As RegionalAreaContactPerson) As RegionalAreaContactPerson
        ' Uses this area's ID and returns the service's result. ContactPerson itself is not
        ' updated here, so the caller assigns it.
        Return DataServicesFactory.GetSecurityDataservice().RegionalAreaAddOrUpdateContactPerson(ID, Obj)
    End Function

    Public Function UpdateTelephones(RegionalAreaContactPersonID As Integer, PrimaryTelephone As Phone, Telephones As List(Of Phone)) As Boolean
        ' Stays -1 when PrimaryTelephone is Nothing or no phone in the list is flagged IsPrimary.
        ' Otherwise it holds the index of the first flagged phone: with three phones flagged
        ' False, True, True, it is 1.
        Dim PrimaryIdx As Integer = -1

        If Not PrimaryTelephone Is Nothing Then
            For i As Integer = 0 To Telephones.Count - 1
                If Telephones(i).IsPrimary Then
                    PrimaryIdx = i
                    Exit For
                End If
            Next
        End If

        Dim l_ListOfIDs As New List(Of Integer)
        ' The service adds the stored IDs to this list, which is read back below.
        Dim Success As Boolean = DataServicesFactory.GetSecurityDataservice().UpdateRegionalAreaContactTelephones(RegionalAreaContactPersonID, Telephones, PrimaryIdx, l_ListOfIDs)

        If Success Then
            If l_ListOfIDs.Count > 0 Then
                For l_idx As Integer = 0 To l_ListOfIDs.Count - 1
                    ' IDs are assigned by position, so the service must return them in the order
                    ' of Telephones and no more than that list holds. ContactPerson must be set at
                    ' this point, and its primary phone is reselected from its own Telephones list
                    ' by the IsPrimary flag.
                    Telephones(l_idx).ID = l_ListOfIDs(l_idx)
                Next
                ContactPerson.PrimaryTelephone = ContactPerson.Telephones.Where(Function(x) x.IsPrimary).Select(Function(x) x).FirstOrDefault
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AddOrUpdateRegionalAreaFaxNumber(RegionalAreaID As Integer, FaxNumber As String) As RegionalAreaToPhone
        ' The fax type is found by a case-insensitive name match in the configured phone types,
        ' and is Nothing when no type is named fax. Uses the RegionalAreaID argument, not this
        ' object's ID.
        Dim l_phone As Phone = New Phone With {
            .Number = FaxNumber,
            .Type = Configuration.Current.PhoneTypes.Where(Function(x) x.Name.ToLower = "fax").Select(Function(x) x).FirstOrDefault
        }
        Return DataServicesFactory.GetSecurityDataservice().AddOrUpdateRegionalAreaTelephone(RegionalAreaID, l_phone)
    End Function
    Public Function AddOrUpdateRegionalAreaTelephone(RegionalAreaID As Integer, TelePhoneNumber As String) As RegionalAreaToPhone
        ' Sets the type by a fixed type ID rather than looking it up by name as the fax method
        ' does.
        Dim l_phone As Phone = New Phone With {
            .Number = TelePhoneNumber,
            .PhoneTypeID = 1
        }
        Return DataServicesFactory.GetSecurityDataservice().AddOrUpdateRegionalAreaTelephone(RegionalAreaID, l_phone)
    End Function
    Public Function GetAlternateIDByPadLeftZero() As String
        ' Pads to at least three characters with leading zeros: "7" becomes "007", and "1234" is
        ' returned unchanged. AlternateId must not be Nothing.
        Return AlternateId.PadLeft(3, "0"c)
    End Function

End Class
