' Exposes the data-sync tables as Entity Framework sets and calls one database function. The
' connection string named DataSyncContext is read from configuration, and OnModelCreating throws,
' so the model must come from the mapping named there and never from code-first conventions. One
' constructor also stores an IDataService on DataService; the parameterless one leaves it unset.
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Partial Public Class DataSyncContext
    Inherits ContextBase

    Public Sub New(DataService As IDataService)
        MyBase.New("name=DataSyncContext")
        Me.DataService = DataService
    End Sub

    Public Sub New()
        MyBase.New("name=DataSyncContext")
    End Sub

    ''' <summary>
    ''' Entity Framework calls this only when it would build the model from the classes. Throwing
    ''' makes that path fail loudly instead of silently creating a different model.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        Throw New UnintentionalCodeFirstException()
    End Sub

    Public Overridable Property Clinics As Entity.DbSet(Of Clinic)
    Public Overridable Property Checkouts As Entity.DbSet(Of Checkout)
    Public Overridable Property ClinicCheckouts As Entity.DbSet(Of ClinicCheckout)
    Public Overridable Property ForcedCheckIns As Entity.DbSet(Of ForcedCheckIn)
    Public Overridable Property ClinicSynchronizationStatistics As Entity.DbSet(Of ClinicSynchronizationStatistic)
    Public Overridable Property SynchronizationStatistics As Entity.DbSet(Of SynchronizationStatistic)
    Public Overridable Property SynchronizationConflicts As Entity.DbSet(Of SynchronizationConflict)
    Public Overridable Property AppUsers As Entity.DbSet(Of AppUser)
    Public Overridable Property OfflineClinicFlags As Entity.DbSet(Of OfflineClinicFlag)

    Public Overridable Function GetAllTableMaxRowSize() As System.Data.Entity.Core.Objects.ObjectResult(Of TableMaxRowSizeResult)
        ' Reaches the underlying ObjectContext through IObjectContextAdapter and runs the function
        ' import named GetAllTableMaxRowSize. The returned ObjectResult can be enumerated only
        ' once.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of TableMaxRowSizeResult)("GetAllTableMaxRowSize")
    End Function
End Class
