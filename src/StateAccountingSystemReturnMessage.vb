''' <summary>
''' Data contracts for a reply from the state accounting system: an overall status and failure
''' information, plus a list of per-record errors. ErrorCount and ErrorList are set separately, and
''' nothing keeps the count equal to the list's length.
''' </summary>
<Runtime.Serialization.DataContractAttribute()> _
Public Class StateAccountingSystemReturnMessage


    <Runtime.Serialization.DataMemberAttribute()>
    Public Property StatusCode As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property FailureCode As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property FailureDescription As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ResponseDate As Date


    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ErrorCount As Integer

    ''' <summary>
    ''' ErrorList is Nothing until assigned, even when ErrorCount is 0.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ErrorList As List(Of StateAccountingError)

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property MessageID As String
End Class


''' <summary>
''' One record-level error in a StateAccountingSystemReturnMessage, tied to a transaction by its
''' string TransactionID.
''' </summary>
<Runtime.Serialization.DataContractAttribute()> _
Public Class StateAccountingError


    <Runtime.Serialization.DataMemberAttribute()>
    Public Property RecordErrorCode As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property TransmittedDate As Date

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property TransactionID As String

End Class
