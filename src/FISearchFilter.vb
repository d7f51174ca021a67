' Holds search criteria as a plain data contract with no logic of its own. Every property is
' marked DataMember, so DataContractSerializer carries each of them, and any member the sender
' leaves unset comes through at its type's default.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FISearchFilter
    <DataMember()>
    Public Property FamilyID As Integer
    <DataMember()>
    Public Property IsPrinting As Boolean
    <DataMember()>
    Public Property IsPending As Boolean
    <DataMember()>
    Public Property IsIssued As Boolean
    <DataMember()>
    Public Property IsVoided As Boolean
    <DataMember()>
    Public Property IsRedeemed As Boolean
    <DataMember()>
    Public Property IsVoidedNIH As Boolean
    <DataMember()>
    Public Property FIRejectedReasonID As Integer
    <DataMember()>
    Public Property FoodInstrumentStartSerialNumber As Decimal
    <DataMember()>
    Public Property FoodInstrumentEndingSerialNumber As Decimal
    <DataMember()>
    Public Property VendorName As String
    <DataMember()>
    Public Property VendorStamp As String
    <DataMember()>
    Public Property FoodInstrumentStartDate As DateTime?
    <DataMember()>
    Public Property FoodInstrumentEndDate As DateTime?
    <DataMember()>
    Public Property DateSearchTypeID As Integer
    <DataMember()>
    Public Property IsFIChecked As Boolean
    <DataMember()>
    Public Property IsExceptionChecked As Boolean
    <DataMember()>
    Public Property IsOverrideChecked As Boolean
    <DataMember()>
    Public Property IsRejectedReasonSelected As Boolean
    <DataMember()>
    Public Property IsFarmersMarketProgram As Boolean
    <DataMember()>
    Public Property IsWicProgram As Boolean
    <DataMember()>
    Public Property FoodInstrumentType As String
    <DataMember()>
    Public Property FIExceptionReasonID As Integer
    <DataMember()>
    Public Property FIOverrideReasonID As Integer
    <DataMember()>
    Public Property PaidAmount As Decimal?
    <DataMember()>
    Public Property PresentmentAmount As Decimal?
    <DataMember()>
    Public Property IsComplianceBuySearch As Boolean
    <DataMember()>
    Public Property IncludeAllExceptions As Boolean
End Class
