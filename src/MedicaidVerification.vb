' Records a check of an individual's Medicaid number and eligibility period as a data contract,
' and passes such checks to the food data service for storing and reading back.
Imports Tormevo.Framework.DataServices
Imports System.Runtime.Serialization

<DataContract>
Public Class MedicaidVerification : Inherits ModelBase
    <DataMember>
    Public Property IndividualID As Integer
    <DataMember>
    Public Property MedicaidNumber As String
    <DataMember>
    Public Property lkAdjunctProofID As Integer?
    <DataMember>
    Public Property ctMedicaidVerificationResponseID As Integer?
    <DataMember>
    Public Property VerifiedByAppUserID As Integer
    <DataMember>
    Public Property EligibilityFromDate As Date
    <DataMember>
    Public Property EligibilityToDate As Date
    Public Shared Sub WriteVerificationRecord(verification As MedicaidVerification)
        DataServicesFactory.GetFoodDataService.AddMedicaidVerification(verification)
    End Sub
    ''' <summary>
    ''' Lookup is left entirely to the food data service, including what comes back when the
    ''' individual has no matching record.
    ''' </summary>
    Public Shared Function GetTodayVerificationRecord(IndividualID As Integer) As MedicaidVerification
        Return DataServicesFactory.GetFoodDataService.GetTodayMedicaidVerification(IndividualID)
    End Function
End Class
