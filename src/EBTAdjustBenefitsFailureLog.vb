' Log record that points at an optional food instrument or void transaction and an error code ID,
' with a communicated flag and nullable error and success timestamps.
Imports System.Runtime.Serialization

Public Class EBTAdjustBenefitsFailureLog
    Inherits ModelBase

#Region " Properties "
    <DataMember()>
    Public Property FoodInstrumentID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property EBTVoidTransactionID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property ctEBTErrorCodeID As Integer

    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    <DataMember()>
    Public Property ErrorDateTime As System.Nullable(Of DateTime)

    <DataMember()>
    Public Property SuccessfulDateTime As System.Nullable(Of DateTime)

    ''' <summary>
    ''' Finds the code text by matching ctEBTErrorCodeID against the configured EBTErrorCodes. It
    ''' yields Nothing when no entry matches and throws if several match.
    ''' </summary>
    Public ReadOnly Property EBTErrorCode As String
        Get
            Return (From o In Configuration.Current.EBTErrorCodes
                    Where o.ID = ctEBTErrorCodeID).
                Select(Function(o) o.ErrorCode).
                SingleOrDefault
        End Get
    End Property
#End Region

End Class
