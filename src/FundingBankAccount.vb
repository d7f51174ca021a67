' Describes a funding bank account as a serializable data contract whose members
' DataContractSerializer transfers.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FundingBankAccount

    <DataMember()>
    Public Property FundingBankAccountId As Integer

    <DataMember()>
    Public Property Code As String

    <DataMember()>
    Public Property Description As String

    <DataMember()>
    Public Property PrefixChar As String

    <DataMember()>
    Public Property StartingCheckNumber As Long

    <DataMember()>
    Public Property AccountingCodeId As Integer

    ''' <summary>
    ''' Leaves strings Nothing and numbers 0 until set.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
