' A list of Item whose AddMultipleItem sends the passed items, not the list's own contents, to the
' inventory data service.
Imports System.Collections.Generic

Public Class MultipleItems
    Inherits List(Of Item)
#Region " Methods "
    Public Function AddMultipleItem(itemToBeAdded As IList(Of Item)) As IList(Of Item)
        Return DataServicesFactory.GetInventoryDataservice().AddMultipleItem(itemToBeAdded)
    End Function
#End Region
End Class
