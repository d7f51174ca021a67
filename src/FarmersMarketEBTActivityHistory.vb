' Holds one activity history row: failure log ID, time, result flag, message type and error code.
' Its shared methods call the food data service to list history for a family or a single
' individual, or to reprocess one failure.
Imports Tormevo.Framework.Core
Imports System.Runtime.Serialization
Imports System.Drawing


<DataContract()>
Public Class FarmersMarketEBTActivityHistory
    Inherits ModelBase


#Region "Simple Properties"

    <DataMember()>
    Public Property FailureLogID As Integer

    <DataMember()>
    Public Property [DateTime] As Date

    <DataMember()>
    Public Property [Result] As Boolean

    <DataMember()>
    Public Property messageTypeID As Integer

    <DataMember()>
    Public Property ErrorCode As String

#End Region

#Region "Public Method"

    Public Shared Function GetAllEBTActivityHistory(familyid As Integer) As List(Of Model.EBTActivityHistory)

        ' Passes 0 as the individual ID so the query is by family. The returned items are
        ' Model.EBTActivityHistory, not this class.
        Return DataServicesFactory.GetFoodDataService().GetAllEBTActivityHistoryforFamily(familyid, 0)
    End Function

    Public Shared Function GetFosterChildEBTActivityHistory(IndividualID As Integer) As List(Of Model.EBTActivityHistory)

        ' The same service call with 0 as the family ID, so the lookup is by the individual
        ' instead.
        Return DataServicesFactory.GetFoodDataService().GetAllEBTActivityHistoryforFamily(0, IndividualID)
    End Function

    Public Shared Function ReprocessEBTFailures(FailureLogID As Integer, MessageTypeID As Integer) As String

        ' CType turns any integer into the enum without a range check, so an undefined message
        ' type is passed through unchanged.
        Dim result = DataServicesFactory.GetFoodDataService().ReprocessEBTFailuresByFailureLogID(FailureLogID, CType(MessageTypeID, EBTActivityMessageTypeEnum))

        Return result

    End Function

#End Region

End Class
