Imports System.Runtime.Serialization
''' <summary>
''' Every property here is a DataMember, including SSN, MedicaidNumber and names, so all of them
''' travel with each serialized copy. IsMedicaid and MedicaidNumber are set independently and
''' nothing here keeps them consistent. DateOfBirth is a non-nullable Date, so an unset value is
''' Date.MinValue. IndividualId, ClinicID and CountyID default to 0, which cannot be told apart from
''' an explicit 0.
''' </summary>
<DataContract>
Public Class AdjunctProgramVerificationCriteria
    ''' <summary>
    ''' Gets or sets the unique code that identifies the program an individual is applying to, e.g. UPA code for a pregnancy test.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property ProgramID As String

    ''' <summary>
    ''' Gets or sets the name of the program an individual is applying to, e.g. "Pregnancy Test" for the UPA code for a pregnancy test.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property ProgramName As String

    ''' <summary>
    ''' Gets or sets the individual Id.
    ''' </summary>
    ''' <value>
    ''' An integer value.
    ''' </value>
    <DataMember>
    Public Property IndividualId As Integer

    ''' <summary>
    ''' Identifies whether or not the participant has a Medicaid Id.  
    ''' </summary>
    <DataMember>
    Public Property IsMedicaid As Boolean

    ''' <summary>
    ''' Gets or sets the Medicaid number for the individual.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property MedicaidNumber As String

    ''' <summary>
    ''' Gets or sets the SSN for the individual.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property SSN As String

    ''' <summary>
    ''' Gets or sets the first name of the individual.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property FirstName As String

    ''' <summary>
    ''' Gets or sets the middle name of the individual.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property MiddleName As String

    ''' <summary>
    ''' Gets or sets the last name of the individual.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property LastName As String

    ''' <summary>
    ''' Gets or sets the date of birth of the individual.
    ''' </summary>
    ''' <value>
    ''' A datetime value.
    ''' </value>
    <DataMember>
    Public Property DateOfBirth As Date

    ''' <summary>
    ''' Gets or sets the gender of the individual.
    ''' </summary>
    ''' <value>
    ''' A Gender value.
    ''' </value>
    <DataMember>
    Public Property Gender As Gender

    ''' <summary>
    ''' Gets or sets the participant id.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property ParticipantID As String

    ''' <summary>
    ''' Gets or sets the current clinic Id.
    ''' </summary>
    ''' <value>
    ''' An integer value.
    ''' </value>
    <DataMember>
    Public Property ClinicID As Integer

    ''' <summary>
    ''' Gets or sets the current app username.
    ''' </summary>
    ''' <value>
    ''' A string value.
    ''' </value>
    <DataMember>
    Public Property AppUserName As String

    ''' <summary>
    ''' Gets or sets the county id.
    ''' </summary>
    ''' <value>
    ''' The unique Id of the county.
    ''' </value>
    <DataMember>
    Public Property CountyID As Integer


End Class
