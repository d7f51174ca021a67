' Entity Framework context for database version records and their scripts, opened through the
' VersioningContext connection string entry; OnModelCreating throws to stop code-first model
' building.
Imports Tormevo.Framework

Public Class VersioningContext
    Inherits ContextBase

    Public Sub New()
        MyBase.New("name=VersioningContext")
    End Sub

    Public Sub New(DataService As IDataService)
        MyBase.New("name=VersioningContext")
        Me.DataService = DataService
    End Sub

    Protected Overrides Sub OnModelCreating(modelBuilder As System.Data.Entity.DbModelBuilder)
        Throw New System.Data.Entity.Infrastructure.UnintentionalCodeFirstException()
    End Sub

    Public Overridable Property DatabaseVersions As System.Data.Entity.DbSet(Of DatabaseVersion)

    Public Overridable Property DatabaseVersionScripts As System.Data.Entity.DbSet(Of DatabaseVersionScript)

End Class
