Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Generates Vendor Authorization PDF.
    ''' </summary>
    ''' <param name="VendorAuthorizationID">Vendor Authorization ID to use for PDF generation.</param>
    ''' <returns>PDF.</returns>
    <OperationContract()>
    Function GetVendorAuthorizationPrintout(ByVal VendorAuthorizationID As Integer) As Byte()

#Region "Offline retrieval"
    ''' <summary>
    ''' Generates Vendor Authorization PDF.
    ''' </summary>
    ''' <param name="model">Vendor Information for Vendor Authorization from model</param>
    ''' <returns>PDF.</returns>
    <OperationContract()>
    Function GetVendorAuthorizationPrintoutByModel(ByVal model As VendorInformation) As Byte()
#End Region

    ''' <summary>
    ''' Takes the current expiration date and an Address along with the vendor ID, and returns a
    ''' VendorAuthorization.
    ''' </summary>
    <OperationContract()>
    Function BeginReauthorization(ByVal VendorID As Integer, ByVal CurrentExpirationDate As Date, ByVal Address As Address) As VendorAuthorization

    ''' <summary>
    ''' Three Booleans sit next to each other here (IsReAuthorization, SlotOverrideRequired,
    ''' SlotOverrideAuthorized), so callers must pass them in exactly this order, because a swap
    ''' still compiles.
    ''' </summary>
    <OperationContract()>
    Function CreateNewVendorAuthorization(ByVal VendorID As Integer, _
                                          ByVal VendorOperationID As Integer, _
                                          ByVal AssessmentAnswers As List(Of AssessmentAnswer), _
                                          ByVal IsReAuthorization As Boolean, _
                                          ByVal SlotOverrideRequired As Boolean, _
                                          ByVal SlotOverrideAuthorized As Boolean, _
                                          ByVal Address As Address) As VendorAuthorization

    ''' <summary>
    ''' Keyed by vendor ID, whereas GetVendorAuthorization takes an authorization ID; both return a
    ''' single VendorAuthorization.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentVendorAuthorization(ByVal VendorID As Integer) As VendorAuthorization

    <OperationContract()>
    Function GetReAuthorization(ByVal VendorID As Integer) As VendorAuthorization

    <OperationContract()>
    Function GetVendorAuthorization(ByVal VendorAuthorizationID As Integer) As VendorAuthorization

    ''' <summary>
    ''' Returns a list of every authorization for one vendor, while the other vendor-keyed gets
    ''' above each return one.
    ''' </summary>
    <OperationContract()>
    Function GetVendorAuthorizationHistory(ByVal VendorID As Integer) As List(Of VendorAuthorization)

    <OperationContract()>
    Function GetVendorAuthorizationStep(ByVal VendorAuthorizationStepID As Integer) As VendorAuthorizationStep

    ''' <summary>
    ''' Lists the steps for one authorization, while GetVendorAuthorizationStep fetches a single
    ''' step by its own step ID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorAuthorizationSteps(ByVal VendorAuthorizationID As Integer) As List(Of VendorAuthorizationStep)

    ''' <summary>
    ''' This is a Sub, so the caller gets nothing back, unlike UpdateVendorAuthorizationStep, which
    ''' returns a VendorAuthorizationStep.
    ''' </summary>
    <OperationContract()>
    Sub UpdateVendorAuthorization(ByVal VendorAuthorization As VendorAuthorization)

    <OperationContract()>
    Function UpdateVendorAuthorizationStep(ByVal VendorAuthorizationStep As VendorAuthorizationStep) As VendorAuthorizationStep

    ''' <summary>
    ''' Returns an Integer for the saved scanned-document record rather than the record itself.
    ''' </summary>
    <OperationContract()>
    Function SaveScannedFileInformation(ByVal ScannedDocument As VendorAuthorizationToScannedDocument) As Integer

    ''' <summary>
    ''' The signature is read by authorization ID, and SaveVendorSignature below returns nothing.
    ''' </summary>
    <OperationContract()>
    Function GetVendorSignature(ByVal VendorAuthorizationID As Integer) As VendorSignature

    <OperationContract()>
    Sub SaveVendorSignature(ByVal VendorSignature As VendorSignature)

End Interface
