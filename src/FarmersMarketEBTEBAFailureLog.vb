' Holds a failure record for an EBA create or update, tied to an optional family, individual or
' mock participant, with error and success timestamps. It resolves its error code text from
' configuration and converts itself to EBTEBAFailureLog.
Imports Tormevo.Framework.Core
Imports System.Runtime.Serialization
Imports System.Drawing


''' <summary>
'''  This class maps the ebteba failure log table 
''' </summary>
Partial Public Class FarmersMarketEBTEBAFailureLog
    Inherits ModelBase

#Region "Simple Properties"

    ''' <summary>
    ''' FamilyID, IndividualID and MockParticipantID are all nullable, so any of them may be absent
    ''' on a given row.
    ''' </summary>
    <DataMember()>
    Public Property FamilyID As Nullable(Of Integer)

    <DataMember()>
    Public Property IndividualID As Nullable(Of Integer)

    <DataMember()>
    Public Property MockParticipantID As Nullable(Of Integer)

    <DataMember()>
    Public Property IsEBAActive As Boolean

    <DataMember()>
    Public Property IsCreate As Boolean


    <DataMember()>
    Public Property ctEBTErrorCodeID As Integer


    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    <DataMember()>
    Public Property ErrorDateTime As Date?

    <DataMember()>
    Public Property SuccessfulDateTime As Date?

    ''' <summary>
    ''' Looked up on every read. It gives Nothing when the ID is not among the configured codes and
    ''' throws InvalidOperationException if the ID appears more than once.
    ''' </summary>
    Public ReadOnly Property EbtErrorCode As String
        Get
            Return Configuration.Current.EBTErrorCodes.Where(Function(o) o.ID = Me.ctEBTErrorCodeID).Select(Function(o) o.ErrorCode).SingleOrDefault()

        End Get
    End Property

#End Region

#Region "Public Method"
    ''' <summary>
    ''' Builds a new EBTEBAFailureLog field by field. The nullable family and individual IDs are
    ''' copied as they are, including Nothing. Creator and modifier cross the differently named user
    ''' properties (CreatedByUser to CreatedByAppUser, LastModifiedByAppUser to LastModifiedByUser),
    ''' and audit dates carry over unchanged.
    ''' </summary>
    Public Function ConvertToEBTEBAFailureLog() As EBTEBAFailureLog
        Dim EbtEbaFailureLog = New EBTEBAFailureLog()

        EbtEbaFailureLog.CreatedByAppUser = Me.CreatedByUser
        EbtEbaFailureLog.CreatedDate = Me.CreatedDate
        EbtEbaFailureLog.ctEBTErrorCodeID = Me.ctEBTErrorCodeID
        EbtEbaFailureLog.FamilyID = Me.FamilyID
        EbtEbaFailureLog.ID = Me.ID
        EbtEbaFailureLog.IndividualID = Me.IndividualID
        EbtEbaFailureLog.IsCreate = Me.IsCreate
        EbtEbaFailureLog.IsEBAActive = Me.IsEBAActive
        EbtEbaFailureLog.IsSuccessfullyCommunicated = Me.IsSuccessfullyCommunicated
        EbtEbaFailureLog.SuccessfulDateTime = Me.SuccessfulDateTime
        EbtEbaFailureLog.ErrorDateTime = Me.ErrorDateTime
        EbtEbaFailureLog.LastModifiedDate = Me.LastModifiedDate
        EbtEbaFailureLog.LastModifiedByUser = Me.LastModifiedByAppUser
        EbtEbaFailureLog.IsCreate = Me.IsCreate

        Return EbtEbaFailureLog

    End Function
#End Region

End Class
