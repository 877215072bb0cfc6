' Performs an optimistic-concurrency update: the first row is edited in memory, then a hand-built
' UPDATE writes the current name and age only where the row's original simpleid and ts still
' match. If another writer has changed the row, ts differs, no row is affected, and the adapter
' raises a DBConcurrencyException.
Imports System.Data
Imports System.Data.SqlClient
Public Class Listing2

    Public Sub UpdateWithTimestamp()
        Dim da As New SqlDataAdapter( _
            "select * from simple_with_ts", _
            "server=.;integrated security=sspi;database=pubs")

        Dim ds As New DataSet
        da.Fill(ds, "simple_with_ts")

        ds.Tables(0).Rows(0)(1) = "newname"
        ds.Tables(0).Rows(0)(2) = 50

        Dim cmd = New SqlCommand()
        cmd.Connection = da.SelectCommand.Connection
        cmd.CommandText = _
        "update simple_with_ts" _
        & " set name = @newname, age = @newage" _
        & " where simpleid = @oldid and ts = @oldts"
        Dim parm(3) As SqlParameter

        parm(0) = New SqlParameter( _
                "@newname", SqlDbType.VarChar, 20)
        parm(1) = New SqlParameter( _
                "@newage", SqlDbType.Int)
        parm(2) = New SqlParameter( _
                "@oldid", SqlDbType.Int)
        parm(3) = New SqlParameter( _
                "@oldts", SqlDbType.Binary)

        Dim i As Integer
        For i = 0 To 3
            cmd.Parameters.Add(parm(i))
        Next

        ' This loop maps @newname to column 1 and @newage to column 2, taking their edited values,
        ' so it relies on the table's column order.
        For i = 0 To 1
            parm(i).SourceVersion = _
                  DataRowVersion.Current
            parm(i).SourceColumn = _
              ds.Tables(0).Columns(i + 1).ColumnName
        Next

        parm(2).SourceVersion = _
              DataRowVersion.Original
        parm(2).SourceColumn = "simpleid"

        parm(3).SourceVersion = _
              DataRowVersion.Original
        parm(3).SourceColumn = "ts"

        da.UpdateCommand = cmd
        da.Update(ds, "simple_with_ts")
    End Sub

End Class
