' Holds a letter of credit record for a grant: tracking and amendment numbers, the authorized
' amount, and required effective and received dates.
Imports System.Runtime.Serialization
Imports Tormevo.Utilities

Public Class LetterOfCredit
    Inherits ModelBase

    <DataMember()>
    Public Property GrantID As Integer

    <DataMember()>
    Public Property TrackingNumber As Integer

    <DataMember()>
    Public Property AmendmentNumber As Integer

    <DataMember()>
    Public Property AuthorizedAmount As Decimal

    <DataMember()>
    Public Property EffectiveDate As Date

    <DataMember()>
    Public Property ReceivedDate As Date

    Public Sub New()

    End Sub

End Class
