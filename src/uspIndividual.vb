Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.SqlClient

Public Class uspIndividual

    ''' <summary>
    ''' Updates only the date of birth and the two audit fields for one individual, running the
    ''' stored procedure on the caller's connection and, when given, inside the caller's transaction
    ''' through uspUtility.GetCommand.
    ''' </summary>
    Public Sub UpdatePartial(ByVal IndividualID As Integer, ByVal DateOfBirth As Date, ByVal AppUserID As Integer, ByVal DateStamp As Date, ByVal Connection As DbConnection, Optional ByVal Transaction As DbContextTransaction = Nothing)
        Dim utility As New uspUtility
        Dim cmd As SqlCommand = utility.GetCommand("uspIndividualUpdatePartial", Connection, Transaction)
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.AddWithValue("@IndividualID", IndividualID)
        cmd.Parameters.AddWithValue("@DateOfBirth", DateOfBirth)
        ' The caller supplies the modification timestamp and user, so several updates in one
        ' transaction can share one DateStamp.
        cmd.Parameters.AddWithValue("@LastModifiedDate", DateStamp)
        cmd.Parameters.AddWithValue("@LastModifiedByAppUserID", AppUserID)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

End Class
