' Carries the filters for a vendor training history search as a serializable data contract. Every
' property is nullable, a string or a list, so any filter can be left as Nothing.
Imports System.Runtime.Serialization

<DataContract()>
Public Class VendorTrainingHistorySearchCriteria
    Inherits ModelBase

    <DataMember()>
    Public Property [StartEventDate] As Date?
    <DataMember()>
    Public Property [EndEventDate] As Date?
    <DataMember()>
    Public Property [EventTypeTitle] As String
    <DataMember()>
    Public Property EventTypeID As Integer?
    <DataMember()>
    Public Property [TrainerID] As Integer?
    <DataMember()>
    Public Property [VendorWICID] As String
    <DataMember()>
    Public Property [VendorName] As String
    <DataMember()>
    Public Property [VendorLocalAgencyIDs] As List(Of Integer)
    <DataMember()>
    Public Property [VendorCorporationID] As Integer?
    <DataMember()>
    Public Property [Status] As Integer?

End Class
