Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Represents a regional area.
''' </summary>
<DataContract()>
Public Class RegionalAreaTransport

    ''' <summary>
    ''' Identifier of the regional area.
    ''' </summary>
    <DataMember()>
    Public Property ID As Integer

    ''' <summary>
    ''' Regional Area description
    ''' </summary>
    <DataMember()>
    Public Property Name As String

    <DataMember()>
    Public Property AlternateId As String


    <DataMember()>
    Public Property PhysicalAddressString As String


    <DataMember()>
    Public Property TelephoneNumber As String


    <DataMember()>
    Public Property ClinicIDs As List(Of Integer)

    <DataMember()>
    Public Property EffectiveStartDate As String

    <DataMember()>
    Public Property EffectiveEndDate As String

    ''' <summary>
    ''' Not a DataMember, so it is never serialized and is recomputed from AlternateId and Name. For
    ''' example, "07" and "North" give "07 - North". A Nothing part joins as empty text.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            Return AlternateId + " - " + Name
        End Get
    End Property

End Class
