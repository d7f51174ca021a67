Imports System.Runtime.Serialization
Imports System.Linq.Expressions

''' <summary>
''' Each instance pairs a resource, identified by ResourceID and StaffEventResourceType, with a
''' location, identified by LocationID and LocationType. Reason is free text kept next to the typed
''' ReasonType and ReasonSubType.
''' </summary>
<DataContract()>
Public Class StaffEventResourceAvailability
    Inherits TimespanBase

    <DataMember()>
    Public Property ResourceID As Integer

    <DataMember()>
    Public Property StaffEventResourceType As StaffEventResourceType

    <DataMember()>
    Public Property LocationID As Integer

    <DataMember()>
    Public Property LocationType As LocationContext

    <DataMember()>
    Public Property Reason As String

    <DataMember()>
    Public Property ReasonType As StaffEventResourceUnavailableReasonType

    <DataMember()>
    Public Property ReasonSubType As StaffEventResourceUnavailableReasonSubType

End Class

''' <summary>
''' These are staff search criteria: location lists and SateAgencyID alongside LocationContext, and
''' name fields that each have an exactness flag defaulting to False. The lists start as Nothing.
''' </summary>
<DataContract()>
Public Class StaffEventWICStaffSearchCriteria
    <DataMember()>
    Public Property LocationContext As LocationContext
    <DataMember()>
    Public Property ClinicIDs As List(Of Integer)
    <DataMember()>
    Public Property LocalAgencyIDs As List(Of Integer)
    <DataMember()>
    Public Property SateAgencyID As Integer
    <DataMember()>
    Public Property StaffFirstName As String
    <DataMember()>
    Public Property IsFirstNameExact As Boolean
    <DataMember()>
    Public Property StaffLastName As String
    <DataMember()>
    Public Property IsLastNameExact As Boolean
End Class

''' <summary>
''' Each result bundles the staff record with Clinic, LocalAgency and State objects and a
''' LocationType. Any of these absent from the received data deserializes as Nothing.
''' </summary>
<DataContract()>
Public Class StaffEventWICStaffSearchResult
    <DataMember()>
    Public Property WICStaff As WICStaff
    <DataMember()>
    Public Property Clinic As Clinic
    <DataMember()>
    Public Property LocalAgency As LocalAgency
    <DataMember()>
    Public Property State As StateAgency
    <DataMember()>
    Public Property LocationType As LocationContext
End Class
