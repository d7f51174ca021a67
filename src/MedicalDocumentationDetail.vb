' Links a medical documentation record to a food subcategory, with a deletion flag, and offers a
' lookup through the food data service.
Imports System.Runtime.Serialization

''' <summary>
''' This class holds properties for MedicalDocumentationDetail
''' </summary>
<DataContract()>
Public Class MedicalDocumentationDetail
    Inherits ModelBase


    Public Sub New()
        ' Set explicitly, so every new detail starts unmarked for deletion.
        MarkedForDelete = False
    End Sub

    <DataMember()>
    Public Property MedicalDocumentationID As Integer
    <DataMember()>
    Public Property FoodSubcategoryID As Integer
    <DataMember()>
    Public Property MarkedForDelete As Boolean

    ''' <summary>
    ''' Returns the integer the food data service gives for subcategory FSID within the given
    ''' medical documentation.
    ''' </summary>
    Public Shared Function GetFoodsubcategoryInMedicalDocumentationDetail(FSID As Integer, MedicalDocumentationID As Integer) As Integer
        Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return ds.GetFoodsubcategoryInMedicalDocumentationDetail(FSID, MedicalDocumentationID)
    End Function

End Class
