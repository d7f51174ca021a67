' Data-contract summary of one person, carrying a string ID, first, last and middle names, and an
' optional special-need ID.
Imports System.Runtime.Serialization

<DataContract>
Public Class CalendarResourceIndividualQuickInfo
    <DataMember>
    Public Property IndividualID As String

    <DataMember>
    Public Property IndividualFirstName As String

    <DataMember>
    Public Property IndividualLastName As String

    <DataMember>
    Public Property IndividualMiddleName As String

    ''' <summary>
    ''' Nullable, so a person with no special need serializes as null rather than as zero.
    ''' </summary>
    <DataMember>
    Public Property SpecialNeedID As Integer?
End Class
