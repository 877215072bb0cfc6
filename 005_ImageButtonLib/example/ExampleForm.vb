''' <summary>
''' The library's example: an ImageButton on images drawn in code, and beside it a PropertyGrid
''' showing that button, whose three image index properties open ImageButtonEditor as a designer's
''' grid would.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Public Sub New()
        Dim images As New ImageList()
        images.ImageSize = New Size(32, 32)
        For Each c As Color In New Color() {Color.SteelBlue, Color.Gold, Color.Firebrick}
            Dim bmp As New Bitmap(32, 32)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(c)
                g.DrawEllipse(Pens.White, 4, 4, 23, 23)
            End Using
            images.Images.Add(bmp)
        Next

        Dim button As New ImageButtonLib.ImageButton()
        button.Location = New Point(12, 12)
        button.ImageList = images
        button.UpImageIndex = 0
        button.HoverImageIndex = 1
        button.DownImageIndex = 2

        Dim grid As New PropertyGrid()
        grid.SetBounds(60, 12, 300, 400)
        grid.SelectedObject = button

        Controls.Add(button)
        Controls.Add(grid)
        ClientSize = New Size(372, 424)
        Text = "ImageButton example"
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.Run(New ExampleForm())
    End Sub
End Class
