' Exposes a database-first Entity Framework context over eligibility tables, plus wrappers for
' three function imports. Both constructors bind to the connection string named
' Tormevo_MedicaidEntities in configuration, and the second also stores an IDataService on the
' inherited DataService member. Each DbSet property gives LINQ access to one mapped table. Each
' function turns its nullable arguments into ObjectParameters and runs the matching function
' import through the underlying ObjectContext. Results come back as ObjectResult sequences, which
' can be enumerated only once.
Imports System
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity.Infrastructure
Imports Tormevo.Framework
Imports Tormevo.Framework.Application.Exceptions
Imports Tormevo.Framework.Application.Context

Partial Public Class Tormevo_MedicaidEntities
    Inherits ContextBase

    ''' <summary>
    ''' DataService is not assigned in this form, so code that needs it should use the other
    ''' constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New("name=Tormevo_MedicaidEntities")
    End Sub

    ' Constructor that accepts an IDataService data service object
    Public Sub New(ByVal DataService As IDataService)
        ' The "name=" prefix makes Entity Framework look the connection string up in the
        ' configuration file by that exact name.
        MyBase.New("name=Tormevo_MedicaidEntities")
        ' This runs after the base constructor has finished, so nothing done inside the base
        ' constructor can see this service.
        Me.DataService = DataService
    End Sub

    ''' <summary>
    ''' Throwing UnintentionalCodeFirstException stops Entity Framework from building the model by
    ''' convention, so the mapping comes only from the model metadata named in the connection
    ''' string.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        Throw New UnintentionalCodeFirstException()
    End Sub

    ''' <summary>
    ''' Each set queries one mapped table, and nothing is read until a query over it is enumerated.
    ''' </summary>
    Public Overloads Overridable Property BT270Receiver() As DbSet(Of BT270Receiver)
    Public Overloads Overridable Property BT270Source() As DbSet(Of BT270Source)
    Public Overloads Overridable Property BT270Submitter() As DbSet(Of BT270Submitter)
    Public Overloads Overridable Property BT270Subscriber() As DbSet(Of BT270Subscriber)
    Public Overloads Overridable Property BT271EB() As DbSet(Of BT271EB)
    Public Overloads Overridable Property BT271Excp() As DbSet(Of BT271Excp)
    Public Overloads Overridable Property BT271File() As DbSet(Of BT271File)
    Public Overloads Overridable Property BT271Message() As DbSet(Of BT271Message)
    Public Overloads Overridable Property BT271Related() As DbSet(Of BT271Related)
    Public Overloads Overridable Property BT271Subscriber() As DbSet(Of BT271Subscriber)
    Public Overloads Overridable Property zennotiaSysCodes() As DbSet(Of zennotiaSysCode)
    Public Overloads Overridable Property ClaimFilingIndicators() As DbSet(Of ClaimFilingIndicator)
    Public Overloads Overridable Property FREligibilities() As DbSet(Of FREligibility)
    Public Overloads Overridable Property FREligibilityArchives() As DbSet(Of FREligibilityArchive)
    Public Overloads Overridable Property FREligibilityTypes() As DbSet(Of FREligibilityType)
    Public Overloads Overridable Property HIPAAIdentifications() As DbSet(Of HIPAAIdentification)
    Public Overloads Overridable Property HIPAAIdentificationTypes() As DbSet(Of HIPAAIdentificationType)
    Public Overloads Overridable Property IdentificationQualifiers() As DbSet(Of IdentificationQualifier)

    ''' <summary>
    ''' The caller owns outval and outerr and passes them straight through, so it must create them
    ''' with the names and types the import expects. It should read their Value only after the
    ''' returned sequence has been fully enumerated.
    ''' </summary>
    Public Overloads Overridable Function MedicaidEligiblePerDay(userfk As Nullable(Of Integer), outval As ObjectParameter, outerr As ObjectParameter) As ObjectResult(Of Nullable(Of Integer))
        ' A missing userfk is still sent, as an Integer-typed parameter with no value, which the
        ' database receives as NULL. For example, userfk = Nothing yields
        ' ObjectParameter("userfk", Integer) with Value Nothing.
        Dim userfkParameter As ObjectParameter = If(userfk.HasValue,
            New ObjectParameter("userfk", userfk),
            New ObjectParameter("userfk", GetType(Integer)))

        ' The cast reaches the ObjectContext behind this context, because ExecuteFunction lives
        ' there. The name string must match the function import in the model exactly.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Integer))("MedicaidEligiblePerDay", userfkParameter, outval, outerr)
    End Function

    ''' <summary>
    ''' Asks the database whether one participant is eligible, using nine identifying values, any of
    ''' which may be Nothing.
    ''' </summary>
    Public Overloads Overridable Function spIsParticipantMedicaidEligible(individualId As Nullable(Of Integer), firstName As String, lastName As String, middleName As String, dateOfBirth As Nullable(Of Date), participantID As String, sSN As String, medicaidNumber As String, gender As String) As ObjectResult(Of Nullable(Of Integer))
        Dim individualIdParameter As ObjectParameter = If(individualId.HasValue,
            New ObjectParameter("IndividualId", individualId),
            New ObjectParameter("IndividualId", GetType(Integer)))

        ' Strings are tested only for Nothing, so an empty string is sent as a value and not as
        ' NULL.
        Dim firstNameParameter As ObjectParameter = If(firstName IsNot Nothing,
            New ObjectParameter("FirstName", firstName),
            New ObjectParameter("FirstName", GetType(String)))

        Dim lastNameParameter As ObjectParameter = If(lastName IsNot Nothing,
            New ObjectParameter("LastName", lastName),
            New ObjectParameter("LastName", GetType(String)))

        Dim middleNameParameter As ObjectParameter = If(middleName IsNot Nothing,
            New ObjectParameter("MiddleName", middleName),
            New ObjectParameter("MiddleName", GetType(String)))

        ' A dateOfBirth of Nothing becomes a Date-typed NULL parameter, the same way the Integer
        ' case is handled.
        Dim dateOfBirthParameter As ObjectParameter = If(dateOfBirth.HasValue,
            New ObjectParameter("DateOfBirth", dateOfBirth),
            New ObjectParameter("DateOfBirth", GetType(Date)))

        Dim participantIDParameter As ObjectParameter = If(participantID IsNot Nothing,
            New ObjectParameter("ParticipantID", participantID),
            New ObjectParameter("ParticipantID", GetType(String)))

        Dim sSNParameter As ObjectParameter = If(sSN IsNot Nothing,
            New ObjectParameter("SSN", sSN),
            New ObjectParameter("SSN", GetType(String)))

        Dim medicaidNumberParameter As ObjectParameter = If(medicaidNumber IsNot Nothing,
            New ObjectParameter("MedicaidNumber", medicaidNumber),
            New ObjectParameter("MedicaidNumber", GetType(String)))

        Dim genderParameter As ObjectParameter = If(gender IsNot Nothing,
            New ObjectParameter("Gender", gender),
            New ObjectParameter("Gender", GetType(String)))

        ' Each row is read as Nullable(Of Integer), so a NULL column comes back as Nothing instead
        ' of raising an error.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Integer))("spIsParticipantMedicaidEligible", individualIdParameter, firstNameParameter, lastNameParameter, middleNameParameter, dateOfBirthParameter, participantIDParameter, sSNParameter, medicaidNumberParameter, genderParameter)
    End Function

    ''' <summary>
    ''' Looks up a participant's identifier from demographic fields. Unlike
    ''' spIsParticipantMedicaidEligible, it takes no individual id or middle name.
    ''' </summary>
    Public Overloads Overridable Function GetParticipantMedicaidID(firstName As String, lastName As String, dateOfBirth As Nullable(Of Date), sSN As String, participantID As String, gender As String) As ObjectResult(Of String)
        Dim firstNameParameter As ObjectParameter = If(firstName IsNot Nothing,
            New ObjectParameter("FirstName", firstName),
            New ObjectParameter("FirstName", GetType(String)))

        Dim lastNameParameter As ObjectParameter = If(lastName IsNot Nothing,
            New ObjectParameter("LastName", lastName),
            New ObjectParameter("LastName", GetType(String)))

        Dim dateOfBirthParameter As ObjectParameter = If(dateOfBirth.HasValue,
            New ObjectParameter("DateOfBirth", dateOfBirth),
            New ObjectParameter("DateOfBirth", GetType(Date)))

        Dim sSNParameter As ObjectParameter = If(sSN IsNot Nothing,
            New ObjectParameter("SSN", sSN),
            New ObjectParameter("SSN", GetType(String)))

        Dim participantIDParameter As ObjectParameter = If(participantID IsNot Nothing,
            New ObjectParameter("ParticipantID", participantID),
            New ObjectParameter("ParticipantID", GetType(String)))

        Dim genderParameter As ObjectParameter = If(gender IsNot Nothing,
            New ObjectParameter("Gender", gender),
            New ObjectParameter("Gender", GetType(String)))

        ' The sequence may hold zero, one or several strings, so a caller expecting a single
        ' identifier must handle the empty and multiple cases itself.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of String)("GetParticipantMedicaidID", firstNameParameter, lastNameParameter, dateOfBirthParameter, sSNParameter, participantIDParameter, genderParameter)
    End Function


End Class
