' Appends one review for a product to that product's own XML file through a typed dataset. Callers
' set ProductID and XMLPath first; InsertReview builds the file path from them, loads any existing
' file, gives the new row the next ID and writes the whole file back.
Option Explicit On 

Imports System
Imports System.IO
Imports System.Web


Public Class Vote

    Private m_lProductID As Integer = 0
    Private m_strXMLPath As String = "C:\"
    Private m_dsReviews As New ReviewerCtrl.dsReviews

    Public Sub InsertReview( _
        Author As String, _
        Review As String, _
        Vote As Integer)

        Dim strXMLPath As String

        Try

            ' A product ID of zero or below saves nothing and returns without error.
            If Me.ProductID <= 0 Then
                Exit Sub
            End If

            ' The separator is added only when missing, so "C:\data" and "C:\data\" both give
            ' "C:\data\7.xml" for product 7.
            If Not m_strXMLPath.EndsWith("\") Then
                strXMLPath = m_strXMLPath & "\" & _
                    m_lProductID.ToString & ".xml"
            Else
                strXMLPath = m_strXMLPath & _
                    m_lProductID.ToString & ".xml"
            End If

            Dim fi As New FileInfo(strXMLPath)

            Dim rw As dsReviews.REVIEWRow

            rw = m_dsReviews.REVIEW.NewREVIEWRow

            If fi.Exists Then
                m_dsReviews.ReadXml(strXMLPath)

                m_dsReviews.REVIEW.DefaultView.Sort = "ID_REVIEW DESC"

                ' After the descending sort the top row holds the highest ID, so stored IDs 1, 2
                ' and 5 give 6.
                rw.ID_REVIEW = CInt(m_dsReviews.REVIEW.DefaultView(0)(0) + 1)
            Else
                rw.ID_REVIEW = 1
            End If

            rw.AUTHOR = Author
            rw.REVIEW = Review
            rw.VOTE = CShort(Vote)

            m_dsReviews.REVIEW.AddREVIEWRow(rw)

            ' The file is rewritten with every loaded row plus the new one.
            m_dsReviews.WriteXml(strXMLPath)

        Catch ex As Exception
            ' A file that cannot be read or written means the review was not saved; the caller
            ' must learn that.
            Throw
        End Try

    End Sub

    Public Property ProductID() As Integer
        Get
            Return m_lProductID
        End Get
        Set(ByVal Value As Integer)
            m_lProductID = Value
        End Set
    End Property

    Public Property XMLPath() As String
        Get
            Return m_strXMLPath
        End Get
        Set(ByVal Value As String)
            m_strXMLPath = Value
        End Set
    End Property

End Class
