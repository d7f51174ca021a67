' Serializable service response giving status and failure details, record and duplicate counts, a
' note, and the duplicate transactions found.
Imports System.Collections.Generic
Imports System.Runtime.Serialization

<DataContract()>
Public Class ResponseTransaction

    <DataMember()>
    Public Property StatusCode As String

    <DataMember()>
    Public Property FailureCode As String

    <DataMember()>
    Public Property FailureDescription As String

    <DataMember()>
    Public Property ResponseDate As String

    <DataMember()>
    Public Property RecordCount As Int32

    <DataMember()>
    Public Property DuplicateCount As Int32

    <DataMember()>
    Public Property Note As String

    <DataMember()>
    Public Property Duplicates As List(Of Duplicate)

    ''' <summary>
    ''' Carries no data-contract attributes of its own; each entry pairs a transaction ID with its
    ''' transmission date.
    ''' </summary>
    Public Class Duplicate
        Public Property TransactionID As String
        Public Property TransmittedDate As Date
    End Class

End Class
