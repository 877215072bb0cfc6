''' <summary>
''' Reads a product's reviews from the file that Vote writes for it, found as Vote builds its
''' path: XMLPath\ProductID.xml. A missing file gives no reviews.
''' </summary>
Friend Module ReviewFile
    Function Load(ByVal xmlPath As String, ByVal productID As Integer) As dsReviews
        Dim reviews As New dsReviews
        If Not xmlPath.EndsWith("\") Then
            xmlPath &= "\"
        End If
        Dim file As String = xmlPath & productID.ToString & ".xml"
        If IO.File.Exists(file) Then
            reviews.ReadXml(file)
        End If
        Return reviews
    End Function
End Module
