''' <summary>
''' Drop-down list with one row per image. Each row shows the index in a TextWid-wide column, then
''' the image, and each row is one image high.
''' </summary>
Public Class ImageBar
    Inherits System.Windows.Forms.Control

    ' Event that indicates which index has been selected
    Public Event IndexChanged(ByVal source As Object, ByVal e As System.EventArgs)

    Private _ImageIndex As Integer
    Private _ImageList As System.Windows.Forms.ImageList
    Private Const TextWid As Integer = 20

    Public Property ImageIndex() As Integer
        Get
            Return _ImageIndex
        End Get
        Set(ByVal Value As Integer)
            ' IndexChanged is raised on every set, even if the value is unchanged.
            _ImageIndex = Value
            OnIndexChanged(EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Paint event for ImageBar

        ' All custom painting is done here
        Dim g As Graphics = e.Graphics

        Dim f As Font = New Font(FontFamily.GenericSansSerif, 8)
        Dim f2 As Font = New Font(f, FontStyle.Bold)
        If Not IsNothing(_ImageList) AndAlso _ImageList.Images.Count <> 0 Then
            Dim iHt As Integer = _ImageList.ImageSize.Height
            Dim iWt As Integer = _ImageList.ImageSize.Width
            Dim sFont As Font
            For ct As Integer = 0 To _ImageList.Images.Count - 1
                sFont = f
                If ct = _ImageIndex Then
                    sFont = f2
                End If
                g.DrawString(ct.ToString, sFont, Brushes.Black, 2, ct * iHt + 6)
                ' x = 21 places the image just past the 20-pixel text column and the 1-pixel
                ' border.
                g.DrawImage(_ImageList.Images(ct), 21, 1 + ct * iHt, iWt, iHt)
            Next

            ' Current index highlight
            Dim rSel As New Rectangle(2, 2 + _ImageIndex * iHt, _
                TextWid + iWt - 2, iHt - 2)
            g.DrawRectangle(Pens.Blue, rSel)
        End If

        ' border of whole control
        Dim r As New Rectangle(1, 1, Size.Width - 2, Size.Height - 2)
        g.DrawRectangle(Pens.Black, r)

        ' clean up GDI objects
        f.Dispose()
        f2.Dispose()
        ' Called last so Paint handlers draw over the custom painting.
        MyBase.OnPaint(e)
    End Sub

    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ImageList = Value
            SetSize()
        End Set
    End Property

    Private Sub SetSize()
        If IsNothing(_ImageList) OrElse _ImageList.Images.Count = 0 Then
            Me.Size = New Size(TextWid + 23, 22)
        Else
            ' For example, five 16x16 images give 20+16+2 = 38 wide and 16*5+2 = 82 high.
            Dim nwSize As New Size(TextWid + _ImageList.ImageSize.Width + 2, _
                _ImageList.ImageSize.Height * _ImageList.Images.Count + 2)
            MyBase.Size = nwSize
        End If

        Invalidate()
    End Sub

    Protected Sub OnIndexChanged(ByVal e As EventArgs)
        Try
            ' Exceptions thrown by handlers are swallowed here.
            RaiseEvent IndexChanged(Me, e)
        Catch
        End Try
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Handle mouse clicks and fire index changed
        ' if required
        Dim iHt As Integer
        If IsNothing(_ImageList) OrElse _ImageList.Images.Count = 0 Then
            Return
        End If

        iHt = _ImageList.ImageSize.Height
        ' Integer division maps y to a row. With 16-pixel rows, y = 40 gives 39 \ 16 = 2.
        ' The bottom border pixel falls past the last row, so it counts as the last row.
        _ImageIndex = Math.Min((e.Y - 1) \ iHt, _ImageList.Images.Count - 1)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The event is raised on release, not on press, so the editor closes only after the click
        ' completes.
        OnIndexChanged(EventArgs.Empty)
    End Sub
End Class
