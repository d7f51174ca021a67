' Inserts one alert-family record through the uspAlertFamilyInsert stored procedure, mapping each
' model property to a parameter of the same name. The command comes from uspUtility, so passing a
' transaction runs the insert inside it, while commit or rollback stays with the caller.
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.SqlClient

Public Class uspAlertFamily

    Public Sub Insert(ByVal AlertFamily As Tormevo.Model.AlertFamily, ByVal Connection As DbConnection, Optional ByVal Transaction As DbContextTransaction = Nothing)
        Dim utility As New uspUtility
        ' The connection must be an open SqlConnection; GetCommand casts it and binds the optional
        ' transaction.
        Dim cmd As SqlCommand = utility.GetCommand("uspAlertFamilyInsert", Connection, Transaction)
        cmd.CommandType = CommandType.StoredProcedure
        ' AddWithValue infers each parameter's SQL type from the property's runtime value.
        cmd.Parameters.AddWithValue("@FamilyID", AlertFamily.FamilyID)
        cmd.Parameters.AddWithValue("@IndividualID", AlertFamily.IndividualID)
        cmd.Parameters.AddWithValue("@lkAlertTemplateID", AlertFamily.AlertTemplateID)
        cmd.Parameters.AddWithValue("@ctSystemAlertID", AlertFamily.SystemAlertID)
        cmd.Parameters.AddWithValue("@Title", AlertFamily.Title)
        cmd.Parameters.AddWithValue("@Text", AlertFamily.Text)
        cmd.Parameters.AddWithValue("@StartDate", AlertFamily.StartDate)
        cmd.Parameters.AddWithValue("@EndDate", AlertFamily.EndDate)
        cmd.Parameters.AddWithValue("@IsActive", AlertFamily.IsActive)
        cmd.Parameters.AddWithValue("@IsDismissed", AlertFamily.IsDismissed)
        cmd.Parameters.AddWithValue("@CreatedDate", AlertFamily.CreatedDate)
        cmd.Parameters.AddWithValue("@CreatedByAppUserID", AlertFamily.CreatedByAppUserID)
        cmd.Parameters.AddWithValue("@LastModifiedDate", AlertFamily.LastModifiedDate)
        cmd.Parameters.AddWithValue("@LastModifiedByAppUserID", AlertFamily.LastModifiedByAppUserID)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

End Class
