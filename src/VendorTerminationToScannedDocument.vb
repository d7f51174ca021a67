' Links a scanned document to a vendor termination, with VendorTerminationID as its only own data
' member.
Imports System.Runtime.Serialization

<DataContract()>
Public Class VendorTerminationToScannedDocument
    Inherits ScannedDocument

    <DataMember()>
    Public Property VendorTerminationID As Integer

    Public Property VendorTermination As VendorTermination

    Public Property Dummy As Boolean

End Class
