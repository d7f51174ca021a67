' Models a participant record from another state: a Long IDBIGINT key, the state abbreviation, and
' demographic and status text. Save sends the instance to the family data service and stores the
' returned Long back in IDBIGINT. The Shared delete works by state abbreviation.
Imports System.Runtime.Serialization

Public Class OtherStateParticipant
    Inherits ModelBase

    Public Sub New()

    End Sub

    <DataMember()>
    Public Overridable Property IDBIGINT As Long

    <DataMember()>
    Public Overridable Property StateAbbreviation As String

    <DataMember()>
    Public Overridable Property ParticipantId As String

    <DataMember()>
    Public Overridable Property FirstName As String

    <DataMember()>
    Public Overridable Property MiddleName As String

    <DataMember()>
    Public Overridable Property LastName As String

    <DataMember()>
    Public Overridable Property BirthDate As Date

    <DataMember()>
    Public Overridable Property Gender As String

    <DataMember()>
    Public Overridable Property ZipCode As String

    <DataMember()>
    Public Overridable Property Ethnicity As String

    <DataMember()>
    Public Overridable Property Race1 As String

    <DataMember()>
    Public Overridable Property Race2 As String

    <DataMember()>
    Public Overridable Property Race3 As String

    <DataMember()>
    Public Overridable Property Race4 As String

    <DataMember()>
    Public Overridable Property Race5 As String

    <DataMember()>
    Public Overridable Property Status As String

    Public Sub Save()
        ' IDBIGINT is overwritten with the service's return value, so code reusing this instance
        ' after Save sees the ID the service reports.
        IDBIGINT = DataServicesFactory.GetFamilyDataservice().AddorUpdateOtherStateParticipant(Me)
    End Sub

    ''' <summary>
    ''' Shared and keyed only by state abbreviation, so it acts on whatever records the service
    ''' matches for that state, not on one instance.
    ''' </summary>
    Public Shared Sub DeleteOtherStateparticipations(ByVal StateAbbreviation As String)
        DataServicesFactory.GetFamilyDataservice().DeleteOtherStateparticipations(StateAbbreviation)
    End Sub
End Class
