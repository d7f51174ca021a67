' Links a food instrument to an optional warehouse and an optional formula order, and exposes
' lookups that pick out food instrument IDs by their inventory or CAP warehouse association.
' AddOrUpdate saves the instance and stores the returned value in ID. Each shared function passes
' its argument straight to the food data service and returns that service's list unchanged, so all
' matching rules are decided by the service.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FormulaInventoryFoodInstrument

    Inherits ModelBase

#Region " Public Properties "
    ''' <summary>
    ''' Gets or sets a value representing the  FoodInstrumentID
    ''' </summary>
    ''' <returns>A Integer value.</returns>
    <DataMember()> Public Property FoodInstrumentID As Integer

    ''' <summary>
    ''' Gets or sets a value representing the WarehouseID
    ''' </summary>
    ''' <returns>A Nullable Integer value.</returns>
    <DataMember()> Public Property WarehouseID As Integer?

    ''' <summary>
    ''' Gets or sets a value representing the FormulaOrderID
    ''' </summary>
    ''' <returns>A Nullable Integer value.</returns>
    <DataMember()> Public Property FormulaOrderID As Integer?

#End Region

#Region " Methods "

    ''' <summary>
    ''' The saved instance's ID becomes whatever the service returns, so a new row picks up its
    ''' assigned key here.
    ''' </summary>
    Public Sub AddOrUpdate()
        Me.ID = DataServicesFactory.GetFoodDataService.AddOrUpdateFormulaInventoryFoodInstrument(Me)
    End Sub

    ''' <summary>
    ''' Takes a list of candidate food instrument IDs and returns the service's result for the
    ''' inventory association. The next two functions take the same kind of list and differ only in
    ''' the service method they call.
    ''' </summary>
    Public Shared Function FindFoodInstrumentIDListAssociatedToInventory(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService.FindFoodInstrumentIDListAssociatedToInventory(FoodInstrumentIDList)
    End Function

    Public Shared Function FindFoodInstrumentIDListAssociatedToCAPWarehouse(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService.FindFoodInstrumentIDListAssociatedToCAPWarehouse(FoodInstrumentIDList)
    End Function

    Public Shared Function FindFoodInstrumentIDListAssociatedToInventoryOrCAPWarehouse(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService.FindFoodInstrumentIDListAssociatedToInventoryOrCAPWarehouse(FoodInstrumentIDList)
    End Function

    ''' <summary>
    ''' Unlike the Find functions, the two Get functions start from a clinic ID instead of a
    ''' candidate list, and return the IDs the service reports as having a pending signature.
    ''' </summary>
    Public Shared Function GetFoodInstrumentIDListAssociatedToInventoryWithSignaturePending(ByVal ClinicID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService.GetFoodInstrumentIDListAssociatedToInventoryWithSignaturePending(ClinicID)
    End Function

    Public Shared Function GetFoodInstrumentIDListAssociatedToCAPWarehouseWithSignaturePending(ByVal ClinicID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService.GetFoodInstrumentIDListAssociatedToCAPWarehouseWithSignaturePending(ClinicID)
    End Function
#End Region

End Class
