''' <summary>
''' Exposes a shared lookup that fetches, for one ID, the vendor PDF form records held by the vendor
''' data service.
''' </summary>
Public Class VendorDocuments
    Inherits ModelBase

    Public Shared Function GetVendorFormByID(ByVal ID As Integer) As List(Of VendorPDFForms)
        Return DataServicesFactory.GetVendorDataservice().GetVendorFormByID(ID)
    End Function
End Class
