' Records one change to an individual's data item, with its before and after values as text. Every
' property carries DataMember, so the DataContract serializer includes them all, the related
' Individual too.
Imports System.Runtime.Serialization

<Serializable, DataContract>
Public Class UpdateDataItemAudit
    Inherits ModelBase

    <DataMember>
    Public Property IndividualID _
        As Integer

    <DataMember>
    Public Property DataItemUpdated _
        As String

    <DataMember>
    Public Property Description _
        As String

    <DataMember>
    Public Property ValueBeforeChange _
        As String

    <DataMember>
    Public Property ValueAfterChange _
        As String

    <DataMember>
    Public Property Individual _
        As Individual


End Class
