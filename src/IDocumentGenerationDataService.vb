' WCF contract for Word templates: a template name plus a string-to-string value map yields PDF
' bytes or text, and templates move as raw bytes by name, with uploads reporting success as a
' Boolean.
Imports System.ServiceModel
Imports Tormevo.Common.WebServices

<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IDocumentGenerationDataService
    Inherits IServiceContract

    <OperationContract()>
    Function GeneratePDFFromWord(ByVal TemplateName As String, ByVal DataDictionary As Dictionary(Of String, String)) As Byte()

    <OperationContract()>
    Function GenerateTextFromWord(ByVal TemplateName As String, ByVal DataDictionary As Dictionary(Of String, String)) As String

    <OperationContract()>
    Function DownloadWordTemplate(ByVal TemplateName As String) As Byte()

    <OperationContract()>
    Function UploadWordTemplate(ByVal Data As Byte(), ByVal TemplateName As String) As Boolean


End Interface
