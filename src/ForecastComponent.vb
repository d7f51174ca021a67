' Holds a named forecast component and its type ID, both serialized, and resolves that ID to a
' type entry from the current configuration. The shared methods read components through the
' finance data service, and one reads month-end totals through the food data service.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class ForecastComponent
    Inherits ModelBase
#Region " Properties "


    <DataMember()>
    Public Overridable Property Name As String


    <DataMember()>
    Public Overridable Property ctForecastComponentTypeID As Integer

    ''' <summary>
    ''' This is not a DataMember, so it is never serialized and is looked up again on each read.
    ''' </summary>
    Public ReadOnly Property ForecastComponentType As Lookup.ForecastComponentType
        Get
            ' A type ID of 0 or less means no type is set, so no search is made. SingleOrDefault
            ' gives Nothing when no configured type matches and throws when more than one matches.
            If ctForecastComponentTypeID > 0 Then
                Return (From _ForeCastComponent In Configuration.Current.ForecastComponentTypes
                        Where _ForeCastComponent.ID = ctForecastComponentTypeID).SingleOrDefault
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

    Public Shared Function GetForecastComponentsByTypeID(ForecastComponentTypeID As Lookup.ForecastComponentTypeEnum) As List(Of ForecastComponent)
        Return DataServicesFactory.GetFinanceDataService.GetForeCastComponentsbytypeId(ForecastComponentTypeID)
    End Function

    Public Shared Function GetAllForecastComponents() As IList(Of ForecastComponent)
        Return DataServicesFactory.GetFinanceDataService.GetAllForecastComponents
    End Function

    Public Shared Function GetForecastComponentbyId(forecastComponentId As Integer) As ForecastComponent
        Return DataServicesFactory.GetFinanceDataService.GetForecastComponentbyId(forecastComponentId)
    End Function

    ''' <summary>
    ''' Unlike the other lookups here, this reads from the food data service.
    ''' </summary>
    Shared Function GetMonthlyTotalsforthePastThreeYears() As List(Of MonthEndClose)
        Return DataServicesFactory.GetFoodDataService.GetMonthlyTotalsforthePastThreeYears
    End Function
End Class
