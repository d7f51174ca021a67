' Carries one participant's detail row over the data contract and defines when two search results
' of that kind count as the same. DualParticipationDetail is a plain set of DataMember properties
' plus a birth weight that is turned into a Weight object on first read.
' DualParticipationSearchResultComparer lets Distinct, HashSet or dictionary lookups treat two
' results as one when they name the same pair of individuals and the same food instruments, in
' either order.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization
Imports Tormevo.Framework

<Serializable()>
<DataContract()>
Public Class DualParticipationDetail
    <DataMember()>
    Public Property IndividualID As Integer

    <DataMember()>
    Public Property LocalAgencyID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property LocalAgencyName As String

    <DataMember()>
    Public Property ClinicID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property ClinicName As String

    <DataMember()>
    Public Property ParticipantID As String

    <DataMember()>
    Public Property ParticipantName As String

    <DataMember()>
    Public Property FamilyWicID As String

    <DataMember()>
    Public Property ParentGuardianName As String

    <DataMember()>
    Public Property WICCategory As String

    <DataMember()>
    Public Property CertificationStartDate As Nullable(Of Date)

    <DataMember()>
    Public Property CertificationEffectiveDate As Nullable(Of Date)

    <DataMember()>
    Public Property CertificationEndDate As Nullable(Of Date)

    <DataMember()>
    Public Property Gender As String

    <DataMember()>
    Public Property DateofBirth As Date

    <DataMember()>
    Public Property BirthWeight As Nullable(Of Decimal)

    <DataMember()>
    Public Property AuthorizedRepresentativeName As String

    <DataMember()>
    Public Property AuthorizedRepresentativeStreetAddress As String

    <DataMember()>
    Public Property AuthorizedRepresentativeCityStateZip As String

    <DataMember()>
    Public Property FoodInstrumentSerialNumber As Nullable(Of Decimal)

    <DataMember()>
    Public Property FoodInstrumentIssuedDate As Nullable(Of Date)

    <DataMember()>
    Public Property FoodInstrumentPaidDate As Nullable(Of Date)

    <DataMember()>
    Public Property ParticipationMonth As String

    <DataMember()>
    Public Property Source As String

    <DataMember()>
    Public Property IsOtherState As Boolean

    <DataMember()>
    Public Property ClinicAlternateID As String

    ''' <summary>
    ''' Cache for BirthWeightCalculated. It has no DataMember, so it stays out of the contract and
    ''' is built again on first read after deserialization. Once set, it is not refreshed if
    ''' BirthWeight changes.
    ''' </summary>
    Private m_BirthWeightCalculated As Weight
    Public ReadOnly Property BirthWeightCalculated As Weight
        Get
            ' A Nothing or zero birth weight yields Nothing, and this check runs again on each
            ' read while the cache is empty, so the Weight appears as soon as a nonzero value is
            ' assigned. For example, BirthWeight 7.5 builds an English Weight of 7.5.
            If m_BirthWeightCalculated Is Nothing AndAlso BirthWeight.HasValue AndAlso BirthWeight.Value <> 0 Then
                m_BirthWeightCalculated = New Weight(MeasurementType.English, BirthWeight.Value)
            End If
            Return m_BirthWeightCalculated
        End Get
    End Property

End Class

Public Class DualParticipationSearchResultComparer
    Implements System.Collections.Generic.IEqualityComparer(Of DualParticipationSearchResult)

    ''' <summary>
    ''' Both pairs are matched ignoring order. For example, x with IDs (A, B) and serials (10, 20)
    ''' equals y with IDs (B, A) and serials (20, 10). Results whose four serial numbers are all
    ''' Nothing match on their IDs alone.
    ''' </summary>
    Public Overloads Function Equals(x As DualParticipationSearchResult, y As DualParticipationSearchResult) As Boolean Implements IEqualityComparer(Of DualParticipationSearchResult).Equals
        Dim matches As Boolean = False

        'Compare IndividualID1 of one to IndividualID2 of other, e.g. Compare (A, B) equals (B, A)
        If (x.IndividualID1 = y.IndividualID1 And x.IndividualID2 = y.IndividualID2) OrElse (x.IndividualID1 = y.IndividualID2 And x.IndividualID2 = y.IndividualID1) Then
            If (x.FoodInstrumentSerialNumber1 Is Nothing AndAlso
                x.FoodInstrumentSerialNumber2 Is Nothing AndAlso
                y.FoodInstrumentSerialNumber1 Is Nothing AndAlso
                y.FoodInstrumentSerialNumber2 Is Nothing) OrElse
                (x.FoodInstrumentSerialNumber1 = y.FoodInstrumentSerialNumber1 AndAlso x.FoodInstrumentSerialNumber2 = y.FoodInstrumentSerialNumber2) OrElse
                (x.FoodInstrumentSerialNumber1 = y.FoodInstrumentSerialNumber2 AndAlso x.FoodInstrumentSerialNumber2 = y.FoodInstrumentSerialNumber1) Then
                matches = True
            End If
        End If

        If matches Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A constant hash puts every result in one bucket, so Equals alone decides matches and its
    ''' order-insensitive rule never conflicts with hashing.
    ''' </summary>
    Public Overloads Function GetHashCode(obj As DualParticipationSearchResult) As Integer Implements IEqualityComparer(Of DualParticipationSearchResult).GetHashCode
        Return 0
    End Function
End Class
