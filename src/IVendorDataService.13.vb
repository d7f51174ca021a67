Imports System.ServiceModel
Partial Public Interface IVendorDataService


#Region "Price Survey"
    ''' <summary>
    ''' Both lookups return Integer?, so Nothing is a possible result. EffectiveDate may also be
    ''' Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetPriceSurveyID(ByVal VendorID As Integer, ByVal EffectiveDate As Date?) As Integer?

    <OperationContract()>
    Function GetPriceSurveyStatusID(ByVal VendorID As Integer, ByVal EffectiveDate As Date?) As Integer?


#End Region
End Interface
