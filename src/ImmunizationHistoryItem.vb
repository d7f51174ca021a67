' Holds one immunization history record and fetches a person's list of them.
' GetImmunizationHistory passes its arguments unchanged to the certification data service obtained
' from DataServicesFactory and returns that service's list, so the service decides the contents.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Represents Immunization History Item.
''' </summary>
<DataContract>
Public Class ImmunizationHistoryItem

    <DataMember()>
    Public Property AdminSubIDCounter As String
    <DataMember()>
    Public Property StartDateAndTime As DateTime
    <DataMember()>
    Public Property EndDateAndTime As DateTime
    <DataMember()>
    Public Property CVXCode As String
    <DataMember()>
    Public Property CPTCode As String
    ''' <summary>
    ''' Amount is nullable, so a record may carry no amount, and VaccineExpirationDate below may
    ''' likewise be empty.
    ''' </summary>
    <DataMember()>
    Public Property Amount As Decimal?
    <DataMember()>
    Public Property Notes As String
    <DataMember()>
    Public Property ProviderName As String
    <DataMember()>
    Public Property ManufacturerLotNumber As String
    <DataMember()>
    Public Property VaccineExpirationDate As DateTime?
    <DataMember()>
    Public Property ManufacturerName As String
    <DataMember()>
    Public Property ManufacturerStatus As String

    ''' <summary>
    ''' Errormessage is passed ByRef, so any message the data service writes to it reaches the
    ''' caller.
    ''' </summary>
    Public Shared Function GetImmunizationHistory(Individual As Individual, LoggedInUser As String, ClinicID As Integer, ByRef Errormessage As String) As List(Of ImmunizationHistoryItem)
        Return DataServicesFactory.GetCertificationDataService().GetImmunizationHistory(Individual, LoggedInUser, ClinicID, Errormessage)
    End Function

End Class
