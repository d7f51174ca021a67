' Holds a set of duplicate-participation match switches and comparison settings that is carried as
' a data contract and turned into a named parameter collection by ToObjectParameters. Each Boolean
' switch goes into the collection as a plain name/value pair, while the nullable integers and the
' participant ID string go through EF6Extensions.CreateNullableParameter. The parameter names are
' string literals that happen to equal the property names, so renaming a property does not rename
' its parameter, and the two must be kept in step by hand.
Imports System.Runtime.Serialization
<DataContract>
Public Class DualParticipationSearchFilter

    ''' <summary>
    ''' Nullable, like the four settings near the end of the class, so ToObjectParameters builds its
    ''' parameter with EF6Extensions.CreateNullableParameter instead of the plain pair used for the
    ''' Boolean switches.
    ''' </summary>
    <DataMember>
    Public Property StandardOptionSelected() As Integer?

    ''' <summary>
    ''' Every Boolean switch defaults to False, so a criterion stays off unless a caller sets it or
    ''' the serialized payload carries True for it.
    ''' </summary>
    <DataMember>
    Public Property SSNEqualSelected() As Boolean

    <DataMember>
    Public Property DateofBirthEqualSelected() As Boolean

    <DataMember>
    Public Property FirstInitialEqualSelected() As Boolean

    <DataMember>
    Public Property FirstNameEqualSelected() As Boolean

    <DataMember>
    Public Property LastNameEqualSelected() As Boolean

    <DataMember>
    Public Property FirstNameSoundexEqualSelected() As Boolean

    <DataMember>
    Public Property LastNameSoundexEqualSelected() As Boolean

    <DataMember>
    Public Property MaidenNameEqualSelected() As Boolean

    <DataMember>
    Public Property LastNameLikeSelected() As Boolean

    <DataMember>
    Public Property LastNameLikeMaidenNameSelected() As Boolean

    <DataMember>
    Public Property LastNameEqualMaidenNameSelected() As Boolean

    <DataMember>
    Public Property DateofBirth30DaysSelected() As Boolean

    <DataMember>
    Public Property RaceEqualSelected() As Boolean

    <DataMember>
    Public Property GenderEqualSelected() As Boolean

    <DataMember>
    Public Property StreetAddressEqualSelected() As Boolean

    <DataMember>
    Public Property ZipCodeEqualSelected() As Boolean

    <DataMember>
    Public Property CertificationStartDate60DaysSelected() As Boolean

    <DataMember>
    Public Property CertificationEndDate60DaysSelected() As Boolean

    <DataMember>
    Public Property BirthWeightEqualSelected() As Boolean

    <DataMember>
    Public Property MedicaidNumberEqualSelected() As Boolean

    <DataMember>
    Public Property LocalAgencyEqualSelected() As Boolean

    <DataMember>
    Public Property ClinicEqualSelected() As Boolean

    <DataMember>
    Public Property WICCertifyingStaffEqualSelected() As Boolean

    <DataMember>
    Public Property WICStaffClearedEqualSelected() As Boolean

    <DataMember>
    Public Property LanguageReadEqualSelected() As Boolean

    <DataMember>
    Public Property LanguageSpokenEqualSelected() As Boolean

    <DataMember>
    Public Property PhysicalAddressEqualSelected() As Boolean

    ''' <summary>
    ''' These comparison settings are independent values; nothing in this class checks them against
    ''' the switches above or limits their range before they are passed on.
    ''' </summary>
    <DataMember>
    Public Property DateofBirthNoofDaysToCompare() As Integer?

    <DataMember>
    Public Property FirstNameNumberofCharactersToCompare() As Integer?

    <DataMember>
    Public Property LastNameNumberofCharactersToCompare() As Integer?

    <DataMember>
    Public Property ClinicIDSelected() As Integer?

    ''' <summary>
    ''' Passed through the same CreateNullableParameter helper as the nullable integers, even though
    ''' it is a String and not an Integer?.
    ''' </summary>
    <DataMember>
    Public Property ParticipantIDSelected() As String

    ''' <summary>
    ''' Builds a new collection on each call with one parameter for each of the 33 properties, in
    ''' declaration order: first StandardOptionSelected, then the 27 switches, then the five
    ''' nullable values.
    ''' </summary>
    Function ToObjectParameters() As ObjectParameters
        ' In a Visual Basic collection initializer, each {name, value} pair becomes an Add(name,
        ' value) call, and each CreateNullableParameter result is passed to Add as a single item.
        Dim parameters As New ObjectParameters From {
            EF6Extensions.CreateNullableParameter("StandardOptionSelected", StandardOptionSelected),
            {"SSNEqualSelected", SSNEqualSelected},
            {"DateofBirthEqualSelected", DateofBirthEqualSelected},
            {"FirstInitialEqualSelected", FirstInitialEqualSelected},
            {"FirstNameEqualSelected", FirstNameEqualSelected},
            {"LastNameEqualSelected", LastNameEqualSelected},
            {"FirstNameSoundexEqualSelected", FirstNameSoundexEqualSelected},
            {"LastNameSoundexEqualSelected", LastNameSoundexEqualSelected},
            {"MaidenNameEqualSelected", MaidenNameEqualSelected},
            {"LastNameLikeSelected", LastNameLikeSelected},
            {"LastNameLikeMaidenNameSelected", LastNameLikeMaidenNameSelected},
            {"LastNameEqualMaidenNameSelected", LastNameEqualMaidenNameSelected},
            {"DateofBirth30DaysSelected", DateofBirth30DaysSelected},
            {"RaceEqualSelected", RaceEqualSelected},
            {"GenderEqualSelected", GenderEqualSelected},
            {"StreetAddressEqualSelected", StreetAddressEqualSelected},
            {"ZipCodeEqualSelected", ZipCodeEqualSelected},
            {"CertificationStartDate60DaysSelected", CertificationStartDate60DaysSelected},
            {"CertificationEndDate60DaysSelected", CertificationEndDate60DaysSelected},
            {"BirthWeightEqualSelected", BirthWeightEqualSelected},
            {"MedicaidNumberEqualSelected", MedicaidNumberEqualSelected},
            {"LocalAgencyEqualSelected", LocalAgencyEqualSelected},
            {"ClinicEqualSelected", ClinicEqualSelected},
            {"WICCertifyingStaffEqualSelected", WICCertifyingStaffEqualSelected},
            {"WICStaffClearedEqualSelected", WICStaffClearedEqualSelected},
            {"LanguageReadEqualSelected", LanguageReadEqualSelected},
            {"LanguageSpokenEqualSelected", LanguageSpokenEqualSelected},
            {"PhysicalAddressEqualSelected", PhysicalAddressEqualSelected},
            EF6Extensions.CreateNullableParameter("DateofBirthNoofDaysToCompare", DateofBirthNoofDaysToCompare),
            EF6Extensions.CreateNullableParameter("FirstNameNumberofCharactersToCompare", FirstNameNumberofCharactersToCompare),
            EF6Extensions.CreateNullableParameter("LastNameNumberofCharactersToCompare", LastNameNumberofCharactersToCompare),
            EF6Extensions.CreateNullableParameter("ClinicIDSelected", ClinicIDSelected),
            EF6Extensions.CreateNullableParameter("ParticipantIDSelected", ParticipantIDSelected)
                }
        Return parameters
    End Function

End Class
