Module Module1
    Sub Main()
        Dim c As UpdatingDemo
        c = New UpdatingDemo
        c.instanceMain()

    End Sub

End Module

Class UpdatingDemo
    Shared savecmd As SqlClient.SqlCommand

    'modifies commands to only update changed fields.
    'assumes largest number of params in command is 
    'effectively the same as last.
    Shared Sub MyUpdateHandler(ByVal adapter As Object, _
                       ByVal e As SqlClient.SqlRowUpdatingEventArgs)

        'used to find out where to insert (split) 
        Dim changepat As New System.Text.RegularExpressions.Regex(" AND \x28\x28")
        Dim segment_param_count As Integer

        ' Insert and delete commands pass through unchanged.
        If e.StatementType = StatementType.Update Then
            If e.Command Is Nothing Then Exit Sub

            Dim tokens As String()
            Dim where_commandset As System.Text.StringBuilder

            where_commandset = New System.Text.StringBuilder

            ' Counts the parameters kept so far, so it is also the index of the current segment's
            ' first parameter.
            Dim paramcount As Integer = 0
            Console.WriteLine(e.Command.CommandText)
            Console.WriteLine(e.Command.Parameters.Count)

            'parsing appears to be solid.
            tokens = changepat.Split(e.Command.CommandText)

            'append everything up to AND ((
            'this block is only done once.
            where_commandset.Append(tokens(0))
            'initialize parameter count to parameters in 1st token (update ....command)
            paramcount += count_parms(tokens(0))
            'now combine tokens based on change in original.
            For i As Integer = 1 To tokens.Length - 1
                'point where parameter was changed... so include this in where clause.
                Dim sub_tokens As String()
                sub_tokens = tokens(i).Split(" ")

                segment_param_count = count_parms(tokens(i))
                ' The segment starts with the column name, so its original and current values are
                ' compared as text to decide whether the segment stays in the where clause.
                If e.Row(sub_tokens(0), Data.DataRowVersion.Original).ToString <> e.Row(sub_tokens(0), Data.DataRowVersion.Current).ToString Then
                    where_commandset.Append(" AND ((")
                    where_commandset.Append(tokens(i))
                    paramcount += segment_param_count
                Else
                    'remove excess parameters
                    For j As Integer = 0 To segment_param_count - 1
                        ' Kept parameters come first, so this segment's parameters always sit at
                        ' index paramcount; each removal shifts the next one into that slot.
                        e.Command.Parameters.RemoveAt(paramcount)
                    Next
                    'last token, then should put ')' in???
                    If i = tokens.Length - 1 Then where_commandset.Append(" )")
                End If

            Next
            Console.WriteLine("")
            Console.WriteLine(e.Command.CommandText)
            Console.WriteLine("")

            Console.WriteLine(where_commandset.ToString)
            Dim t As SqlClient.SqlParameter
            For Each t In e.Command.Parameters
                Console.WriteLine("{0} = {1}", t.ParameterName, t.Value)
            Next

            ' Replaced before the adapter runs the command, so the rewritten text is what gets
            ' executed.
            e.Command.CommandText = where_commandset.ToString
        End If
    End Sub

    Shared Function count_parms(ByVal ins As String) As Integer
        Dim pieces As String()

        'counts parameters not contained as field names..
        pieces = ins.Split("@"c)
        ' Splitting on "@" yields one more piece than there are markers: "x = @p1 OR @p2" gives 3
        ' pieces, so 2 parameters.
        Return pieces.Length - 1
    End Function

    Shared Sub PrintEventArgs(ByVal args As SqlClient.SqlRowUpdatingEventArgs)
        Console.WriteLine("OnRowUpdating")
        If Not args.Command Is Nothing Then
            Console.WriteLine("  event args: (" & _
                              " command=" & args.Command.CommandText & _
                              " commandType=" & CStr(args.StatementType) & _
                              " status=" & CStr(args.Status) & ")")
        Else
            Console.WriteLine("no command during event")
        End If
    End Sub

    Sub instanceMain()
        Dim adapter As New SqlClient.SqlDataAdapter("select * from authors", "server=localhost;" & _
                              "uid=sa;" & _
                              "database=pubs")
        Dim newds As DataSet
        Dim builder As SqlClient.SqlCommandBuilder
        builder = New SqlClient.SqlCommandBuilder(adapter)
        AddHandler adapter.RowUpdating, _
                      New SqlClient.SqlRowUpdatingEventHandler(AddressOf MyUpdateHandler)

        ' Loads the primary key, which the command builder needs to generate the update command.
        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        newds = New DataSet()
        adapter.Fill(newds)

        ' Row 0 changes one column and row 1 changes two, so each rewrite keeps a different set of
        ' checks.
        newds.Tables(0).Rows(0)(1) = "Bob"
        newds.Tables(0).Rows(1)(1) = "Bob"
        newds.Tables(0).Rows(1)(2) = "JJJ"

        adapter.Update(newds)
        Console.ReadLine()
    End Sub
End Class
