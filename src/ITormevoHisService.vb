' WCF contract that takes CndsId and CountyCode strings and returns a TormevoToHisResponse.
Imports System.ServiceModel
Imports Tormevo.Common.WebServices
<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface ITormevoHisService
    Inherits IServiceContract

    <OperationContract>
    Function GetTormevoParticipantInfo(ByVal CndsId As String, ByVal CountyCode As String) As TormevoToHisResponse

End Interface
