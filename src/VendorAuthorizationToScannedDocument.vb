' A scanned document tied to a vendor authorization by ID, with the object reference set through
' AddScannedDocument.
Imports System.Runtime.Serialization
Imports Tormevo.Framework
Imports Tormevo.Framework.Utilities

<DataContract()>
Public Class VendorAuthorizationToScannedDocument
    Inherits ScannedDocument

    <DataMember()>
    Public Property VendorAuthorizationID As Integer

    Public Property VendorAuthorization As VendorAuthorization

    Public Property Dummy As Boolean

End Class
