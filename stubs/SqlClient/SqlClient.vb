' Stand-in for SQL Server and its client System.Data.SqlClient, which cannot be had here: every
' statement is handed to SQLite through Microsoft.Data.Sqlite. Only the members that the programs
' call are here.

''' <summary>
''' Opens the SQLite file X.db in the current directory for database=X; server, uid and
''' integrated security are ignored, as this stand-in has no sign-in.
''' </summary>
Public Class SqlConnection
    Inherits SqliteConnection

    Public Sub New(ByVal connectionString As String)
        ' The full path keeps pooled connections of other directories apart.
        MyBase.New("Data Source=" & IO.Path.GetFullPath(New DbConnectionStringBuilder() With {.ConnectionString = connectionString}("database") & ".db"))
    End Sub

    Public Shadows Function BeginTransaction(ByVal level As IsolationLevel) As SqlTransaction
        Return New SqlTransaction(MyBase.BeginTransaction(level))
    End Function
End Class

Public Class SqlTransaction
    Friend ReadOnly Inner As SqliteTransaction

    Friend Sub New(ByVal inner As SqliteTransaction)
        Me.Inner = inner
    End Sub

    Public Sub Commit()
        Inner.Commit()
    End Sub

    Public Sub Rollback()
        Inner.Rollback()
    End Sub
End Class

Public Class SqlCommand
    Inherits SqliteCommand

    Private _transaction As SqlTransaction

    Public Sub New()
    End Sub

    Public Sub New(ByVal text As String, ByVal connection As SqlConnection, ByVal transaction As SqlTransaction)
        MyBase.New(text, connection)
        Me.Transaction = transaction
    End Sub

    Public Shadows Property Transaction() As SqlTransaction
        Get
            Return _transaction
        End Get
        Set(ByVal Value As SqlTransaction)
            _transaction = Value
            MyBase.Transaction = If(Value Is Nothing, Nothing, Value.Inner)
        End Set
    End Property
End Class

Public Class SqlParameter
    Inherits SqliteParameter

    ' SQLite types each value by itself, so the SQL Server type is not passed on. A size that is
    ' set, even to 0, cuts text and blobs to it, so it is set only when given.
    Public Sub New(ByVal name As String, ByVal type As SqlDbType)
        ParameterName = name
    End Sub

    Public Sub New(ByVal name As String, ByVal type As SqlDbType, ByVal size As Integer)
        Me.New(name, type)
        Me.Size = size
    End Sub
End Class

Public Delegate Sub SqlRowUpdatingEventHandler(ByVal sender As Object, ByVal e As SqlRowUpdatingEventArgs)

Public Class SqlRowUpdatingEventArgs
    Inherits RowUpdatingEventArgs

    Public Sub New(ByVal row As DataRow, ByVal command As IDbCommand, ByVal statementType As StatementType, ByVal tableMapping As DataTableMapping)
        MyBase.New(row, command, statementType, tableMapping)
    End Sub
End Class

Public Class SqlDataAdapter
    Inherits DbDataAdapter

    Public Event RowUpdating As SqlRowUpdatingEventHandler

    Public Sub New(ByVal selectCommand As SqlCommand)
        Me.SelectCommand = selectCommand
    End Sub

    Public Sub New(ByVal selectText As String, ByVal connectionString As String)
        Me.New(New SqlCommand(selectText, New SqlConnection(connectionString), Nothing))
    End Sub

    Protected Overrides Function CreateRowUpdatingEvent(ByVal dataRow As DataRow, ByVal command As IDbCommand, ByVal statementType As StatementType, ByVal tableMapping As DataTableMapping) As RowUpdatingEventArgs
        Return New SqlRowUpdatingEventArgs(dataRow, command, statementType, tableMapping)
    End Function

    Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
        RaiseEvent RowUpdating(Me, value)
    End Sub
End Class

''' <summary>
''' Gives each updated row that has no update command a fresh one, on the select command's
''' connection and transaction, keyed by the key column of the select's schema:
''' UPDATE t SET c1 = @p1, ... WHERE ( (key = @pN) AND ((c IS NULL AND @pA IS NULL) OR (c = @pB)) ... )
''' SET parameters hold the row's current values, WHERE parameters its original ones.
''' </summary>
Public Class SqlCommandBuilder
    Private ReadOnly _adapter As SqlDataAdapter

    Public Sub New(ByVal adapter As SqlDataAdapter)
        _adapter = adapter
        AddHandler adapter.RowUpdating, AddressOf OnRowUpdating
    End Sub

    Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As SqlRowUpdatingEventArgs)
        If e.StatementType <> StatementType.Update OrElse e.Command IsNot Nothing Then Return

        Dim source As SqlCommand = _adapter.SelectCommand
        Dim table As String = Nothing
        Dim key As String = Nothing
        Dim wasClosed As Boolean = source.Connection.State = ConnectionState.Closed
        If wasClosed Then source.Connection.Open()
        Using reader As DbDataReader = source.ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
            For Each column As DataRow In reader.GetSchemaTable().Rows
                table = column("BaseTableName")
                If column("IsKey") Then key = column("BaseColumnName")
            Next
        End Using
        If wasClosed Then source.Connection.Close()

        Dim command As New SqlCommand("", source.Connection, source.Transaction)
        Dim columns As DataColumnCollection = e.Row.Table.Columns
        Dim text As New System.Text.StringBuilder("UPDATE " & table & " SET ")
        For Each column As DataColumn In columns
            text.Append(If(column.Ordinal = 0, "", ", ") & column.ColumnName & " = " & Add(command, e.Row(column, DataRowVersion.Current)))
        Next
        text.Append(" WHERE ( (" & key & " = " & Add(command, e.Row(key, DataRowVersion.Original)) & ")")
        For Each column As DataColumn In columns
            If column.ColumnName <> key Then
                Dim original As Object = e.Row(column, DataRowVersion.Original)
                text.Append(" AND ((" & column.ColumnName & " IS NULL AND " & Add(command, original) & " IS NULL) OR (" & _
                            column.ColumnName & " = " & Add(command, original) & "))")
            End If
        Next
        command.CommandText = text.Append(" )").ToString()
        e.Command = command
    End Sub

    ' Adds the next parameter, @p1, @p2 and so on, and returns its name.
    Private Shared Function Add(ByVal command As SqlCommand, ByVal value As Object) As String
        Dim parameter As New SqlParameter("@p" & (command.Parameters.Count + 1), SqlDbType.Variant)
        parameter.Value = value
        command.Parameters.Add(parameter)
        Return parameter.ParameterName
    End Function
End Class
