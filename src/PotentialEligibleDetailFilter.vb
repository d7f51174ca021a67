' Serializable filter for looking up potential-eligible records by ID, optional category, state,
' agency and clinic IDs, county, ZIP, census tract and ZCTA, minus excluded IDs.
Imports System.Runtime.Serialization

<DataContract()>
Public Class PotentialEligibleDetailFilter

    <DataMember()>
    Public Property PotentialEligibleID As Integer

    <DataMember()>
    Public Property WICCategoryID As Nullable(Of Integer)

    <DataMember()>
    Public Property StateID As Nullable(Of Integer)

    <DataMember()>
    Public Property LocalAgencyID As Nullable(Of Integer)

    <DataMember()>
    Public Property ClinicID As Nullable(Of Integer)

    <DataMember()>
    Public Property CountyFipsCode As String

    <DataMember()>
    Public Property ZipCode As String

    <DataMember()>
    Public Property CensusTract As Nullable(Of Decimal)

    <DataMember()>
    Public Property ZCTA As String

    ''' <summary>
    ''' Not initialized, so it is Nothing until a caller assigns a list.
    ''' </summary>
    <DataMember()>
    Public Property ExcludedIDs As List(Of Integer)

End Class
