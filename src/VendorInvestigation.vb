' Model linking an investigation record to a vendor through VendorID alone.
Imports System.Runtime.Serialization

Public Class VendorInvestigation
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property VendorID As Integer

End Class
