' Describes one line of an EBT replacement: the parent replacement and the void transaction it
' refers to, optional replacement and reversal food instruments, an optional reversal void
' transaction, and flags for what was attempted and what succeeded.
#Region " Imports "
Imports System.Runtime.Serialization

Imports Tormevo.DataSource.EntityModel
#End Region
Public Class EBTReplacementDetail
    Inherits ModelBase

#Region " Public Properties "

    <DataMember()>
    Public Overridable Property EBTReplacementID() As Integer

    <DataMember()>
    Public Overridable Property EBTVoidTransactionID() As Integer

    <DataMember()>
    Public Overridable Property ReplacementFoodInstrumentID() As Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property ReversalFoodInstrumentID() As Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property ReversalEBTVoidTransactionID() As Nullable(Of Integer)

    ''' <summary>
    ''' The Try flags and the IsSuccessfully flags are separate, so a row can record an attempt that
    ''' did not succeed.
    ''' </summary>
    <DataMember()>
    Public Overridable Property TryVoid() As Boolean

    <DataMember()>
    Public Overridable Property TryIssue() As Boolean

    <DataMember()>
    Public Overridable Property IsSuccessfullyVoided() As Boolean

    <DataMember()>
    Public Overridable Property IsSuccessfullyIssued() As Boolean

#End Region

End Class
