' Builds a SqlCommand on the caller's connection, enlisted in an Entity Framework transaction when
' one is given.
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.SqlClient

Public Class uspUtility

    Public Function GetCommand(ByVal SQL As String, ByVal Connection As DbConnection, Optional ByVal Transaction As DbContextTransaction = Nothing) As SqlCommand
        Dim cmd As SqlCommand
        Dim cn As SqlConnection = DirectCast(Connection, SqlConnection)
        If Transaction Is Nothing Then
            cmd = New SqlCommand(SQL, cn)
        Else
            ' SqlClient rejects commands on a connection with a pending transaction unless they
            ' carry it.
            Dim tx As SqlTransaction = DirectCast(Transaction.UnderlyingTransaction, SqlTransaction)
            cmd = New SqlCommand(SQL, cn, tx)
        End If
        Return cmd
    End Function

End Class
