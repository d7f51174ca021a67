' Describes a nutrition education provider, with name, website, description and integrated and
' active flags, and forwards lookups and saving to the care plan data service.
Imports Tormevo.Common.Logging
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionalEducationProvider
    Inherits ModelBase

#Region "Contract Properties"
    <DataMember()>
    Property Name As String

    <DataMember()>
    Property WebsiteURL As String

    <DataMember()>
    Property Description As String

    <DataMember()>
    Property IsIntegrated As Boolean

    <DataMember()>
    Property IsActive As Boolean
#End Region

#Region "Constructors"
#End Region

#Region "Methods"
    Public Shared Function GetNutritionalEducationProviderByID(GetNutritionalEducationProviderID As Integer) As NutritionalEducationProvider
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionalEducationProviderByID(GetNutritionalEducationProviderID)
    End Function

    Public Shared Function GetNutritionEducationProviders() As List(Of NutritionalEducationProvider)
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionEducationProviders()
    End Function

    ''' <summary>
    ''' Sends this instance itself and stores the returned integer as its ID. On any error it writes
    ''' the exception to the trace output, leaves ID unchanged and returns False.
    ''' </summary>
    Public Function SaveOrUpdateNutritionEducationProvider() As Boolean
        Try
            Dim objNutritionEducationProvider As New NutritionalEducationProvider
            objNutritionEducationProvider = Me
            ID = DataServicesFactory.GetCarePlanDataService.SaveOrUpdateNutritionEducationProvider(objNutritionEducationProvider)
            Return True
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
            Return False
        End Try
    End Function

#End Region

End Class
