' Log record for an EBT card replacement attempt, tying a card issuance and a deactivation to an
' error code and a success flag.
Option Explicit On
Imports System
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Messages
Imports Tormevo.Utilities.Enums
Imports System.Runtime.Serialization

Public Class EBTCardReplacementFailurelog
    Inherits ModelBase

#Region "properties"
    <DataMember()>
    Public Property CardIssuanceID As Integer
    <DataMember()>
    Public Property CardDeactivationID As Integer


    <DataMember()>
    Public Property EBTErrorCodeID As Integer
    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    ''' <summary>
    ''' Both timestamps are nullable, so a row can record an error time, a success time, or neither.
    ''' </summary>
    <DataMember()>
    Public Property ErrorDateTime As Nullable(Of DateTime)
    <DataMember()>
    Public Property SuccessfulDateTime As Nullable(Of DateTime)

#End Region
End Class
