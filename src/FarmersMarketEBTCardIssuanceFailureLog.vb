' Holds a card issuance failure record with its error code ID, success flag and timestamps.
' ConvertToEBTCardIssuanceFailureLog maps it onto the EBTCardIssuanceFailureLog type.
Imports Tormevo.Framework.Core
Imports System.Runtime.Serialization
Imports System.Drawing


''' <summary>
'''  This class maps the ebtcardissuancefailure log table 
''' </summary>
Partial Public Class FarmersMarketEBTCardIssuanceFailureLog
    Inherits ModelBase

#Region "Simple Properties"

    <DataMember()>
    Public Property CardIssuanceID As Integer

    <DataMember()>
    Public Property ctEBTErrorCodeID As Integer

    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    <DataMember()>
    Public Property ErrorDateTime As Date?

    <DataMember()>
    Public Property SuccessfulDateTime As Date?

#End Region

#Region "Public Method"
    ''' <summary>
    ''' Builds a new object field by field, including ID and the audit fields. The user fields
    ''' change names across the two types: CreatedByUser goes to CreatedByAppUser, and
    ''' LastModifiedByAppUser goes to LastModifiedByUser. A property added to either class is not
    ''' carried over unless it is added here too.
    ''' </summary>
    Public Function ConvertToEBTCardIssuanceFailureLog() As EBTCardIssuanceFailureLog
        Dim EbtIssueCardFailure As New EBTCardIssuanceFailureLog()

        EbtIssueCardFailure.CreatedByAppUser = Me.CreatedByUser
        EbtIssueCardFailure.CreatedDate = Me.CreatedDate
        EbtIssueCardFailure.ctEBTErrorCodeID = Me.ctEBTErrorCodeID
        EbtIssueCardFailure.CardIssuanceID = Me.CardIssuanceID
        EbtIssueCardFailure.ID = Me.ID
        EbtIssueCardFailure.IsSuccessfullyCommunicated = Me.IsSuccessfullyCommunicated
        EbtIssueCardFailure.SuccessfulDateTime = Me.SuccessfulDateTime
        EbtIssueCardFailure.ErrorDateTime = Me.ErrorDateTime
        EbtIssueCardFailure.LastModifiedDate = Me.LastModifiedDate
        EbtIssueCardFailure.LastModifiedByUser = Me.LastModifiedByAppUser

        Return EbtIssueCardFailure

    End Function
#End Region

End Class
