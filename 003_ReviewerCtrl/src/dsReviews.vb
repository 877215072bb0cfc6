''' <summary>
''' Typed DataSet of one product's reviews, the shape of the XMLPath\ProductID.xml files that Vote
''' writes: table REVIEW with ID_REVIEW (a number, so that it sorts as one), AUTHOR, REVIEW and VOTE.
''' </summary>
Public Class dsReviews
    Inherits DataSet

    ''' <summary>
    ''' Made with the DataSet and added in its constructor, so REVIEW is never Nothing and ReadXml
    ''' fills this same table.
    ''' </summary>
    Private ReadOnly _REVIEW As New REVIEWDataTable

    Public Sub New()
        DataSetName = "dsReviews"
        Tables.Add(_REVIEW)
    End Sub

    Public ReadOnly Property REVIEW() As REVIEWDataTable
        Get
            Return _REVIEW
        End Get
    End Property

    Public Class REVIEWDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("REVIEW")
            ' As text, "10" would sort before "9" in ListReviews' ID_REVIEW DESC order.
            Columns.Add("ID_REVIEW", GetType(Integer))
            Columns.Add("AUTHOR", GetType(String))
            Columns.Add("REVIEW", GetType(String))
            ' Short, so rows read back compare equal to values like 4S, not 4.
            Columns.Add("VOTE", GetType(Short))
        End Sub

        Public Function NewREVIEWRow() As REVIEWRow
            Return CType(NewRow(), REVIEWRow)
        End Function

        Public Sub AddREVIEWRow(ByVal row As REVIEWRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' This override and NewRowFromBuilder make every row the table creates, including those
        ''' ReadXml loads, a REVIEWRow, so the CType in NewREVIEWRow and the REVIEWRow loop in
        ''' AverageCtrl succeed.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(REVIEWRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New REVIEWRow(builder)
        End Function
    End Class

    Public Class REVIEWRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ID_REVIEW() As Integer
            Get
                ' A DBNull value, as from an element missing in the file, makes CInt throw
                ' InvalidCastException; the other getters do the same.
                Return CInt(Me("ID_REVIEW"))
            End Get
            Set(ByVal Value As Integer)
                Me("ID_REVIEW") = Value
            End Set
        End Property

        Public Property AUTHOR() As String
            Get
                Return CStr(Me("AUTHOR"))
            End Get
            Set(ByVal Value As String)
                Me("AUTHOR") = Value
            End Set
        End Property

        Public Property REVIEW() As String
            Get
                Return CStr(Me("REVIEW"))
            End Get
            Set(ByVal Value As String)
                Me("REVIEW") = Value
            End Set
        End Property

        Public Property VOTE() As Short
            Get
                Return CShort(Me("VOTE"))
            End Get
            Set(ByVal Value As Short)
                Me("VOTE") = Value
            End Set
        End Property
    End Class
End Class
