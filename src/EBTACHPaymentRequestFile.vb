' Serializable data-contract record of a file name and the date and time it was transmitted; its
' ID and other shared members come from ModelBase.
Imports System.Runtime.Serialization

<DataContract()>
Public Class EBTACHPaymentRequestFile : Inherits ModelBase

    <DataMember()>
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property
    Private _FileName As String

    <DataMember()>
    Public Property TransmittedDateTime() As Date
        Get
            Return _TransmittedDateTime
        End Get
        Set(ByVal value As Date)
            _TransmittedDateTime = value
        End Set
    End Property
    Private _TransmittedDateTime As Date

End Class
