' Links a scanned document to a rebate contract by ID and by object reference, both set by
' RebateContract.AddScannedDocument.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

<DataContract()>
Public Class RebateContractScannedDocument
    Inherits ScannedDocument

    <DataMember()>
    Public Property ScannedDocumentID As Integer

    <DataMember()>
    Public Property RebateContractID As Integer

    Public Property RebateContract As RebateContract

End Class
