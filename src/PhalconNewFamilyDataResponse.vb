' Data contract that groups the identifiers for a family and its related people, phones, addresses
' and applications; every member carries DataMember, so DataContractSerializer includes each one.
Imports System.Runtime.Serialization

<DataContract()>
Public Class PhalconNewFamilyDataResponse
    <DataMember()>
    Public Property FamilyID As Integer

    <DataMember()>
    Public Property WICID As String

    <DataMember()>
    Public Property ParentGuardian1ID As Integer

    ''' <summary>
    ''' This is a plain Integer, so an unset value serializes as 0.
    ''' </summary>
    <DataMember()>
    Public Property ParentGuardian2ID As Integer

    <DataMember()>
    Public Property CareTakerID As Integer

    <DataMember()>
    Public Property Proxy1ID As Integer

    <DataMember()>
    Public Property Proxy2ID As Integer

    <DataMember()>
    Public Property TelephoneIDs As List(Of Integer)

    <DataMember()>
    Public Property IndividualIDs As List(Of Integer)

    ''' <summary>
    ''' These IDs are strings, unlike the other ID lists, which hold integers.
    ''' </summary>
    <DataMember()>
    Public Property ParticipantIDs As List(Of String)

    <DataMember()>
    Public Property IndividualIDsAddedToCallList As List(Of Integer)

    ''' <summary>
    ''' The Application type must itself be serializable by the data contract serializer for this
    ''' list to serialize.
    ''' </summary>
    <DataMember()>
    Public Property Applications As List(Of Application)

    <DataMember()>
    Public Property PhysicalAddressID As Integer

    <DataMember()>
    Public Property MailingAddressID As Integer
End Class
