' Holds a card replacement failure record that ties an issuance ID and a deactivation ID to an
' error code, a success flag and timestamps. ConvertToEBTCardReplacementFailureLog maps it onto
' EBTCardReplacementFailurelog.
Imports Tormevo.Framework.Core
Imports System.Runtime.Serialization
Imports System.Drawing


''' <summary>
'''  This class maps the ebtCardReplacementFaillogfailure log table 
''' </summary>
Partial Public Class FarmersMarketEBTCardReplacementFailurelog
    Inherits ModelBase

#Region "Simple Properties"

    <DataMember()>
    Public Property CardIssuanceID As Integer

    <DataMember()>
    Public Property CardDeactivationID As Integer

    ''' <summary>
    ''' Unlike the other failure logs, this error code ID has no ct prefix, and the conversion below
    ''' maps it to EBTErrorCodeID on the target.
    ''' </summary>
    <DataMember()>
    Public Property EBTErrorCodeID As Integer

    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    <DataMember()>
    Public Property ErrorDateTime As Date?

    <DataMember()>
    Public Property SuccessfulDateTime As Date?

#End Region

#Region "Public Method"
    ''' <summary>
    ''' Copies the IDs, error code, flag, timestamps and audit fields into a new object. Creator and
    ''' modifier map across the differently named user properties (CreatedByUser to
    ''' CreatedByAppUser, LastModifiedByAppUser to LastModifiedByUser).
    ''' </summary>
    Public Function ConvertToEBTCardReplacementFailureLog() As EBTCardReplacementFailurelog
        Dim EbtReplaceCardFailure As New EBTCardReplacementFailurelog()

        EbtReplaceCardFailure.CreatedByAppUser = Me.CreatedByUser
        EbtReplaceCardFailure.CreatedDate = Me.CreatedDate
        EbtReplaceCardFailure.CardIssuanceID = Me.CardIssuanceID
        EbtReplaceCardFailure.CardDeactivationID = Me.CardDeactivationID
        EbtReplaceCardFailure.ID = Me.ID
        EbtReplaceCardFailure.EBTErrorCodeID = Me.EBTErrorCodeID
        EbtReplaceCardFailure.IsSuccessfullyCommunicated = Me.IsSuccessfullyCommunicated
        EbtReplaceCardFailure.SuccessfulDateTime = Me.SuccessfulDateTime
        EbtReplaceCardFailure.ErrorDateTime = Me.ErrorDateTime
        EbtReplaceCardFailure.LastModifiedDate = Me.LastModifiedDate
        EbtReplaceCardFailure.LastModifiedByUser = Me.LastModifiedByAppUser

        Return EbtReplaceCardFailure
    End Function
#End Region

End Class
