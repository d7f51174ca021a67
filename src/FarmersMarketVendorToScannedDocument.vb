' Scanned document that also carries a farmers market vendor ID and is serialized as a data
' contract.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FarmersMarketVendorToScannedDocument
    Inherits ScannedDocument


    <DataMember()>
    Public Property FarmersMarketVendorID As Integer

End Class
