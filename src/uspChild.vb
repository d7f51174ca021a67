' Updates a child's gender and last-modified date through the uspChildUpdate stored procedure,
' keyed by the model's ID, optionally inside the caller's transaction.
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.SqlClient

Public Class uspChild

    Public Sub Update(ByVal Child As Tormevo.Model.Child, ByVal Connection As DbConnection, Optional ByVal Transaction As DbContextTransaction = Nothing)
        Dim utility As New uspUtility
        Dim cmd As SqlCommand = utility.GetCommand("uspChildUpdate", Connection, Transaction)
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.AddWithValue("@IndividualID", Child.ID)
        cmd.Parameters.AddWithValue("@Gender", Child.GenderValue)
        cmd.Parameters.AddWithValue("@LastModifiedDate", Child.LastModifiedDate)
        ' The row count returned by ExecuteNonQuery is discarded.
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

End Class
