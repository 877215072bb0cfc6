''' <summary>
''' Runs the pessimistic listing, then the timestamp-based optimistic one.
''' </summary>
Module Module1

    Sub Main()
        Dim l1 As New Listing1()
        Dim l2 As New Listing2()
        l1.DoPessimistic()
        l2.UpdateWithTimestamp()
    End Sub

End Module
