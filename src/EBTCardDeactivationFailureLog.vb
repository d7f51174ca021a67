' Defines two failure-log records for EBT card work, one keyed by a card deactivation ID and one
' by a card issuance ID. Each holds an error code ID, a success flag and nullable error and
' success times. The deactivation record can also turn its error code ID into error code text
' through the configuration's EBT error code list. Neither class loads or saves itself here; they
' only carry values.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class EBTCardDeactivationFailureLog
    Inherits ModelBase

    Private _CardDeactivationID As Integer
    <DataMember()> _
    Public Property CardDeactivationID As Integer
        Get
            Return _CardDeactivationID
        End Get
        Set(value As Integer)
            _CardDeactivationID = value
        End Set
    End Property

    Private _ctEBTErrorCodeID As Integer
    <DataMember()> _
    Public Property ctEBTErrorCodeID As Integer
        Get
            Return _ctEBTErrorCodeID
        End Get
        Set(value As Integer)
            _ctEBTErrorCodeID = value
        End Set
    End Property

    Private _IsSuccessfullyCommunicated As Boolean
    <DataMember()> _
    Public Property IsSuccessfullyCommunicated As Boolean
        Get
            Return _IsSuccessfullyCommunicated
        End Get
        Set(value As Boolean)
            _IsSuccessfullyCommunicated = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a log entry can carry no error time; the success time below works the same way.
    ''' </summary>
    Private _ErrorDateTime As Nullable(Of DateTime)
    <DataMember()>
    Public Property ErrorDateTime As Nullable(Of DateTime)
        Get
            Return _ErrorDateTime
        End Get
        Set(value As Nullable(Of DateTime))
            _ErrorDateTime = value
        End Set
    End Property

    Private _SuccessfulDateTime As Nullable(Of DateTime)
    <DataMember()>
    Public Property SuccessfulDateTime As Nullable(Of DateTime)
        Get
            Return _SuccessfulDateTime
        End Get
        Set(value As Nullable(Of DateTime))
            _SuccessfulDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' Looked up on every read, not cached: it filters the current configuration's EBTErrorCodes by
    ''' ID and takes the ErrorCode. It returns Nothing when no entry matches, for example while
    ''' ctEBTErrorCodeID is still 0, and SingleOrDefault throws if two entries share the ID.
    ''' </summary>
    ReadOnly Property EbtErrorCode As String
        Get
            Return Configuration.Current.EBTErrorCodes.Where(Function(o) o.ID = ctEBTErrorCodeID).Select(Function(o) o.ErrorCode).SingleOrDefault
        End Get
    End Property

End Class

Partial Public Class EBTCardIssuanceFailureLog
    Inherits ModelBase

    Private _CardIssuanceID As Integer
    <DataMember()> _
    Public Property CardIssuanceID As Integer
        Get
            Return _CardIssuanceID
        End Get
        Set(value As Integer)
            _CardIssuanceID = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the deactivation log, this class has no property that turns this ID into error code
    ''' text.
    ''' </summary>
    Private _ctEBTErrorCodeID As Integer
    <DataMember()> _
    Public Property ctEBTErrorCodeID As Integer
        Get
            Return _ctEBTErrorCodeID
        End Get
        Set(value As Integer)
            _ctEBTErrorCodeID = value
        End Set
    End Property

    Private _IsSuccessfullyCommunicated As Boolean
    <DataMember()> _
    Public Property IsSuccessfullyCommunicated As Boolean
        Get
            Return _IsSuccessfullyCommunicated
        End Get
        Set(value As Boolean)
            _IsSuccessfullyCommunicated = value
        End Set
    End Property

    Private _ErrorDateTime As Nullable(Of DateTime)
    <DataMember()> _
    Public Property ErrorDateTime As Nullable(Of DateTime)
        Get
            Return _ErrorDateTime
        End Get
        Set(value As Nullable(Of DateTime))
            _ErrorDateTime = value
        End Set
    End Property

    Private _SuccessfulDateTime As Nullable(Of DateTime)
    <DataMember()> _
    Public Property SuccessfulDateTime As Nullable(Of DateTime)
        Get
            Return _SuccessfulDateTime
        End Get
        Set(value As Nullable(Of DateTime))
            _SuccessfulDateTime = value
        End Set
    End Property

End Class
