Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.SqlClient

Public Class uspWoman

    ''' <summary>
    ''' Sends the Woman's fields to uspWomanUpdate in one stored procedure call on the caller's
    ''' connection, optionally within its transaction.
    ''' </summary>
    Public Sub Update(ByVal Woman As Tormevo.Model.Woman, ByVal Connection As DbConnection, Optional ByVal Transaction As DbContextTransaction = Nothing)
        Dim utility As New uspUtility
        Dim cmd As SqlCommand = utility.GetCommand("uspWomanUpdate", Connection, Transaction)
        cmd.CommandType = CommandType.StoredProcedure
        ' The model's ID is passed as @IndividualID, the same key that uspIndividual.UpdatePartial
        ' uses.
        cmd.Parameters.AddWithValue("@IndividualID", Woman.ID)
        cmd.Parameters.AddWithValue("@MaidenName", Woman.MaidenName)
        cmd.Parameters.AddWithValue("@ctEducationID", Woman.EducationID)
        cmd.Parameters.AddWithValue("@IsIncarceratedStatus", Woman.IsIncarceratedStatus)
        cmd.Parameters.AddWithValue("@lkEmploymentStatusID", Woman.EmploymentStatusID)
        cmd.Parameters.AddWithValue("@ctMaritalStatusID", Woman.MaritalStatusID)
        ' The procedure parameter is named WicCategory but takes the model's WicCategoryData
        ' value.
        cmd.Parameters.AddWithValue("@WicCategory", Woman.WicCategoryData)
        ' Only the modification date comes from the model here; no modifying user is passed.
        cmd.Parameters.AddWithValue("@LastModifiedDate", Woman.LastModifiedDate)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

End Class
