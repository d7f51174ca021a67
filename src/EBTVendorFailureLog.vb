' Serializable record that logs an EBT error code against one vendor, with a success flag and
' optional times for the error and for a later success.
#Region " Imports "
Imports System.Runtime.Serialization
Imports Tormevo.DataSource.EntityModel
#End Region

Public Class EBTVendorFailureLog
    Inherits ModelBase

#Region " Public Properties "

    <DataMember()>
    Public Property VendorID() As Integer

    <DataMember()>
    Public Property ctEBTErrorCodeID() As Integer

    <DataMember()>
    Public Property IsSuccessfullyCommunicated() As Boolean

    ''' <summary>
    ''' Both timestamps are nullable, so either can stay empty instead of holding a default date.
    ''' </summary>
    <DataMember()>
    Public Property ErrorDateTime() As Nullable(Of DateTime)

    <DataMember()>
    Public Property SuccessfulDateTime() As Nullable(Of DateTime)

#End Region

End Class
