' Constructs InventoryContext against the InventoryContext connection name, optionally storing a
' supplied IDataService in DataService.
Imports System.Data.Entity
Imports System.Data.Entity.ModelConfiguration.Conventions

Partial Public Class InventoryContext
    Inherits ContextBase

    Public Sub New()
        MyBase.New("name=InventoryContext")
    End Sub
    Public Sub New(ByVal DataService As IDataService)
        MyBase.New("name=InventoryContext")
        Me.DataService = DataService
    End Sub

End Class
