' Log record holding a card issuance ID, an error code ID, a communicated flag and nullable error
' and success timestamps; it adds no behaviour to ModelBase.
Imports System.Runtime.Serialization

Public Class EBTUnlockPinFailureLog
    Inherits ModelBase

#Region " Properties "
    <DataMember()>
    Public Property CardIssuanceID As Integer

    <DataMember()>
    Public Property ctEBTErrorCodeID As Integer

    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    <DataMember()>
    Public Property ErrorDateTime As System.Nullable(Of DateTime)

    <DataMember()>
    Public Property SuccessfulDateTime As System.Nullable(Of DateTime)
#End Region


End Class
