Imports System.Runtime.Serialization
Imports Tormevo.Common.WebServices.Contracts

''' <summary>
''' A named external series whose monthly values are held in DataPoints. It loads and saves
''' through the finance data service.
''' </summary>
<DataContract> Public Class ExternalFactor
	Inherits ModelBase

#Region "Properties"
	<DataMember> Public Property Name As String
	<DataMember> Public Property DataPoints As List(Of ExternalFactorDataPoint)

#End Region

	''' <summary> Returns the names of the <see cref="ExternalFactor"/>s that have been defined in the database, indexed by their <see cref="ModelBase.ID"/>.</summary>
	''' <remarks>Consider this when you need to show users a dropdown or other ui element to select a specific <see cref="ExternalFactor"/>.
	''' *This function makes very minimal requests to the database.</remarks>
	Public Shared Function GetNames() As Dictionary(Of Integer, String)
		Return DataServicesFactory.GetFinanceDataService().GetExternalFactorNames()
	End Function

	Public Shared Function GetByID(ID As Integer) As ExternalFactor
		Return DataServicesFactory.GetFinanceDataService().GetExternalFactorByID(ID)
	End Function

	Public Function Save() As Integer
		' The ID returned by the service is stored on this instance. A later Save on the same
		' object therefore sends that ID back.
		Me.ID = DataServicesFactory.GetFinanceDataService().SaveExternalFactor(Me)
		Return Me.ID
	End Function

End Class

<DataContract> Public Class ExternalFactorCorrelation
	Inherits ModelBase

#Region "Properties"
	<DataMember> Public Property ExternalFactorID As Integer
	<DataMember> Public Property ctExternalFactorComparisonMetricID As Integer
	''' <summary>
	''' Byte limits the lag to 0 through 255 months.
	''' </summary>
	<DataMember> Public Property LagTimeInMonths As Byte
	<DataMember> Public Property XSquaredCoefficient As Double
	<DataMember> Public Property XCoefficient As Double
	<DataMember> Public Property YIntercept As Double
	<DataMember> Public Property Name As String
	''' <summary>
	''' This is Shared and has no DataMember. One value is held per process for all callers, and
	''' it is never serialized with a correlation.
	''' </summary>
	Public Shared Property SelectedExternalFactorCorrelationID As Integer
#End Region

	Public Shared Function GetByID(ID As Integer) As ExternalFactorCorrelation
		Return DataServicesFactory.GetFinanceDataService().GetExternalFactorCorrelationByID(ID)
	End Function

	Public Function Save() As Integer
		' The returned ID is kept on this instance, the same as in ExternalFactor.Save.
		Me.ID = DataServicesFactory.GetFinanceDataService().SaveExternalFactorCorrelation(Me)
		Return Me.ID
	End Function

End Class


<DataContract> Public Class ExternalFactorDataPoint
	Inherits ModelBase

#Region "Properties"
	<DataMember> Public Property ExternalFactorID As Integer
	<DataMember> Public Property ParticipationMonthID As Integer
	''' <summary>
	''' This is nullable, so a month can exist with no value. Callers must handle Nothing
	''' separately from zero.
	''' </summary>
	<DataMember> Public Property DataPoint As Decimal?


	''' <summary>This property is not saved to the database when data is passed here from the client code.  Rather, it needs to be setup by the service based on the <see cref="ParticipationMonthID"/></summary>
	<DataMember> Public Property Month As Date

#End Region


End Class
