' Defines a log entry as a data contract, so each property marked DataMember is included when the
' object is serialized with DataContractSerializer. Nullable fields such as LogClassID,
' NavModuleID and the audit fields can be absent. ID and LogDate always hold a value.
Imports System.Runtime.Serialization

<DataContract>
Public Class Log


  <DataMember()>
  Public Property ID As Integer

  <DataMember()>
  Public Property LogClassID As Integer?

  <DataMember()>
  Public Property LogDate As DateTime

  <DataMember()>
  Public Property GUID As String

  <DataMember()>
  Public Property ParentLogGUID As String

  <DataMember()>
  Public Property NavModuleID As Integer?

  <DataMember()>
  Public Property ApplicationVersion As String

  <DataMember()>
  Public Property Title As String

  ''' <summary>
  ''' Ten free-form text slots. Nothing in this class gives them fixed meanings.
  ''' </summary>
  <DataMember()>
  Public Property AdditionalInformation1 As String

  <DataMember()>
  Public Property AdditionalInformation2 As String

  <DataMember()>
  Public Property AdditionalInformation3 As String

  <DataMember()>
  Public Property AdditionalInformation4 As String

  <DataMember()>
  Public Property AdditionalInformation5 As String

  <DataMember()>
  Public Property AdditionalInformation6 As String

  <DataMember()>
  Public Property AdditionalInformation7 As String

  <DataMember()>
  Public Property AdditionalInformation8 As String

  <DataMember()>
  Public Property AdditionalInformation9 As String

  <DataMember()>
  Public Property AdditionalInformation10 As String

  ''' <summary>
  ''' Raw bytes. The data contract serializer writes a byte array as base64 text.
  ''' </summary>
  <DataMember()>
  Public Property SerializedContent As Byte()

  <DataMember()>
  Public Property Notes As String

  <DataMember()>
  Public Property CreatedDate As DateTime?

  <DataMember()>
  Public Property CreatedByAppUserID As Integer?

  <DataMember()>
  Public Property LastModifiedDate As DateTime?

  <DataMember()>
  Public Property LastModifiedByAppUserID As Integer?

End Class
