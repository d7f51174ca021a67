''' <summary>
''' Search criteria for finding families or individuals. Boolean flags choose what kind of person to
''' look for. Name, birth date, telephone, alias, WIC, participant, SSN, Medicaid and EBT card
''' fields carry the values to match, and the location, row range and sort fields shape the results.
''' The class holds only auto-properties and enforces nothing between flags and criteria, so any
''' combination can be set. It carries both the Serializable and DataContract attributes, so it can
''' pass through either serialization model.
''' </summary>
<Serializable()>
<Runtime.Serialization.DataContractAttribute()> _
Public Class FamilySearchFilter
    'General search options
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsParentGuardianSearch As Boolean

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsIndividualSearch As Boolean

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsCaretakerSearch As Boolean

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsProxySearch As Boolean


    'Search by Name
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsFirstNameExact As Boolean

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property FirstName As String

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsLastNameExact As Boolean

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property LastName As String

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property MiddleInitial As String

    ''' <summary>
    ''' Nullable so that a missing birth date stays distinct from a real one, where a plain DateTime
    ''' would default to DateTime.MinValue.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property DateOfBirth As Nullable(Of DateTime)

    ''' <summary>
    ''' This flag has no effect on the object itself when DateOfBirth is Nothing; the two are stored
    ''' independently.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsDateOfBirthExact As Boolean

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property WicCategory As String


    'Search by Telephone number
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property TelephoneNumber As String


    'Search by Alias name
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property AliasName As String


    'Search by WicFamilyId
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property FamilyWicID As String


    'Search by WicParticipantId
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property ParticipantID As String


    'Search by SSN
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property SSN As String


    'Search by Medicaid number
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property MedicaidNumber As String


    'Location Search Option
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property SearchLocationOption As Short

    ''' <summary>
    ''' An Integer with no null state, so 0 is what remains when no location is given.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property SearchLocationID As Integer

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property IsOnlineSearch As Boolean


    'Search by EBT Card Number
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property EBTCardNumber As String


    ''' <summary>
    ''' Like every Boolean member here, this defaults to False when it is omitted from an incoming
    ''' message, since no member is marked IsRequired.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property ShowActive As Boolean


    ''' <summary>
    ''' StartRow and EndRow form a paging window; nothing here checks that StartRow is not greater
    ''' than EndRow or that either is positive.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property StartRow As Integer

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property EndRow As Integer

    ''' <summary>
    ''' SortFields has no initializer, so it is Nothing until assigned or deserialized from a
    ''' message that includes it.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property SortFields As List(Of SortDescription)
End Class
