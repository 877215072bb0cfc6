' Updates one row under pessimistic locking: a RepeatableRead transaction holds shared locks on
' the rows Fill reads until Commit, and any exception rolls it back.
Imports System.Data.SqlClient
Public Class Listing1
    Public Sub DoPessimistic()
        Dim ds As New DataSet
        Dim conn As New SqlConnection( _
            "server=localhost;integrated security=sspi;database=pubs")
        Dim trans As SqlTransaction
        Dim cmd As New SqlCommand("select * from simple", _
                                  conn, trans)
        Dim da As New SqlDataAdapter(cmd)
        Try
            conn.Open()
            trans = conn.BeginTransaction( _
                     IsolationLevel.RepeatableRead)
            ' The command was created before BeginTransaction, so the transaction must be attached
            ' now for Fill and Update to run inside it.
            cmd.Transaction = trans
            da.Fill(ds, "simple")
            ds.Tables(0).Rows(1)(1) = "Fred"
            Dim sb As New SqlCommandBuilder(da)
            da.Update(ds, "simple")
            trans.Commit()
        Catch e As Exception
            Console.WriteLine(e.Message)
            If trans IsNot Nothing Then
                trans.Rollback()
            End If
        Finally
            da.Dispose()
            conn.Close()
        End Try
    End Sub
End Class
