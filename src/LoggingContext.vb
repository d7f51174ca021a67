' Entity Framework context for the log tables, opened through the LoggingContext connection string
' entry. The model is mapped elsewhere, so OnModelCreating throws to stop code-first model
' building.
Imports Tormevo.Framework

Public Class LoggingContext
    Inherits ContextBase

    Public Sub New()
        MyBase.New("name=LoggingContext")
    End Sub

    Public Sub New(DataService As IDataService)
        MyBase.New("name=LoggingContext")
        Me.DataService = DataService
    End Sub

    Protected Overrides Sub OnModelCreating(modelBuilder As System.Data.Entity.DbModelBuilder)
        Throw New System.Data.Entity.Infrastructure.UnintentionalCodeFirstException()
    End Sub

    Public Overridable Property ctLogTypes As System.Data.Entity.DbSet(Of ctLogType)

    Public Overridable Property Logs As System.Data.Entity.DbSet(Of Log)

    Public Overridable Property LogClasses As System.Data.Entity.DbSet(Of LogClass)

End Class
