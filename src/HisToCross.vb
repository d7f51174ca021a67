' Defines the data-contract response and its parts for patient data passed from Tormevo to HIS.
' The response groups status, appointments, demographics, name and two addresses, and every date
' and time is held as a string. The constructor fills each part with an empty object, so code
' building a response can set members without null checks.
Imports System.Runtime.Serialization

''' <summary>
''' Only this root class is marked as a data contract; the part classes are plain classes with
''' public properties.
''' </summary>
<DataContract>
Public Class TormevoToHisResponse
    <DataMember>
    Public Property Status() As TormevoToHisStatus
    <DataMember>
    Public Property Appointments() As List(Of TormevoToHisAppointments)
    <DataMember>
    Public Property PatientDemographics() As TormevoToHiPatientDemographics
    <DataMember>
    Public Property PatientIdentifier() As TormevoToHisPatientIdentifier
    <DataMember>
    Public Property MailingAddress() As TormevoToHisMailingAddress
    <DataMember>
    Public Property HomeAddress() As TormevoToHisHomeAddress

    ''' <summary>
    ''' DataContractSerializer does not run constructors when deserializing, so these defaults apply
    ''' only to instances created in code, and a deserialized response may still have Nothing parts.
    ''' </summary>
    Public Sub New()
        Status = New TormevoToHisStatus
        ' The list starts empty, so a response with no appointments serializes an empty collection
        ' rather than Nothing.
        Appointments = New List(Of TormevoToHisAppointments)
        PatientDemographics = New TormevoToHiPatientDemographics
        PatientIdentifier = New TormevoToHisPatientIdentifier
        HomeAddress = New TormevoToHisHomeAddress
        MailingAddress = New TormevoToHisMailingAddress
    End Sub
End Class

Public Class TormevoToHisStatus
    Public Property StatusCode() As String
    Public Property StatusMessage() As String
End Class

Public Class TormevoToHisAppointments
    Public Property AppointmentDate() As String
    Public Property AppointmentTime() As String
    Public Property AppointmentDayOfWeek() As String
    Public Property AppointmentStatus() As String
    Public Property AppointmentNote() As String
End Class

Public Class TormevoToHiPatientDemographics
    Public Property SocialSecurityNumber() As String
    Public Property DateOfBirth() As String
    Public Property PrimaryRace() As String
    Public Property HispanicIndicator() As String
    Public Property Gender() As String
    Public Property PreferredLanguage() As String
    ''' <summary>
    ''' Being a Boolean, this always has a value and defaults to False when never set.
    ''' </summary>
    Public Property EnglishSpeakingIndicator() As Boolean
    Public Property FamilyID() As String
End Class

Public Class TormevoToHisPatientIdentifier
    Public Property LastName() As String
    Public Property FirstName() As String
    Public Property MiddleName() As String
    Public Property NameSuffix() As String
End Class

Public Class TormevoToHisHomeAddress
    Public Property Street1() As String
    Public Property Street2() As String
    Public Property City() As String
    Public Property State() As String
    Public Property ZipCodePlus4() As String
    ''' <summary>
    ''' EmitDefaultValue True marks these dates to be written even when they are Nothing, so an
    ''' open-ended address still carries the field.
    ''' </summary>
    <DataMember(EmitDefaultValue:=True)>
    Public Property EffectiveStartDate() As String
    <DataMember(EmitDefaultValue:=True)>
    Public Property EffectiveEndDate() As String
End Class

Public Class TormevoToHisMailingAddress
    Public Property Street1() As String
    Public Property Street2() As String
    Public Property City() As String
    Public Property State() As String
    Public Property ZipCodePlus4() As String
    ''' <summary>
    ''' Same treatment as the home address: the effective dates are marked to be emitted even when
    ''' empty.
    ''' </summary>
    <DataMember(EmitDefaultValue:=True)>
    Public Property EffectiveStartDate() As String
    <DataMember(EmitDefaultValue:=True)>
    Public Property EffectiveEndDate() As String
End Class
