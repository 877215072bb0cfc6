Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Reflection
Imports System.Windows.Forms.Design

''' <summary>
''' Drives ImageButton, ImageBar and ImageButtonEditor directly, without a form: mouse events go in
''' by reflection, and what the button shows is read from one drawn pixel.
''' </summary>
Public Class ImageButtonTests
    Private Shared ReadOnly Colors As Color() = {Color.Red, Color.Lime, Color.Blue}

    Private Shared Function MakeImages(ByVal count As Integer) As ImageList
        Dim list As New ImageList()
        list.ImageSize = New Size(16, 16)
        For i As Integer = 0 To count - 1
            Dim bmp As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' Image i is filled with Colors(i Mod 3), so indexes 0, 1 and 2 are red, lime and
                ' blue, and a fourth image would be red again.
                g.Clear(Colors(i Mod 3))
            End Using
            list.Images.Add(bmp)
        Next
        Return list
    End Function

    ' Raises a protected mouse handler as Windows Forms would.
    Private Shared Sub Mouse(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        ' The method is looked up on the control's own type and invoked on it, so an override in
        ' the control is what runs.
        c.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    Private Shared Function Face(ByVal b As ImageButtonLib.ImageButton) As Integer
        Using bmp As New Bitmap(b.Size.Width, b.Size.Height)
            b.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            ' Pixel (8, 8) lies well inside the image, so it shows the image's solid colour.
            Return bmp.GetPixel(8, 8).ToArgb()
        End Using
    End Function

    <Fact>
    Public Sub ButtonDrawsTheImageOfItsMouseStateAndTakesItsSize()
        Dim b As New ImageButtonLib.ImageButton()
        b.ImageList = MakeImages(3)
        b.UpImageIndex = 0
        b.HoverImageIndex = 1
        b.DownImageIndex = 2
        ' Three 16 by 16 images give an 18 by 18 button, two pixels larger each way.
        Assert.Equal(New Size(18, 18), b.Size)
        Assert.Equal(Color.Red.ToArgb(), Face(b))
        Mouse(b, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal(Color.Lime.ToArgb(), Face(b))
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, 8, 8, 0)
        Mouse(b, "OnMouseDown", e)
        Assert.Equal(Color.Blue.ToArgb(), Face(b))
        ' Releasing while still over the button goes back to the hover image, not the up one.
        Mouse(b, "OnMouseUp", e)
        Assert.Equal(Color.Lime.ToArgb(), Face(b))
        Mouse(b, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal(Color.Red.ToArgb(), Face(b))
    End Sub

    <Fact>
    Public Sub EditorDropsDownTheImagesAndReturnsTheClickedRow()
        Dim b As New ImageButtonLib.ImageButton()
        b.ImageList = MakeImages(3)
        Dim host As New Host(b, 40)
        Dim editor As New ImageButtonLib.ImageButtonEditor()
        Assert.Equal(UITypeEditorEditStyle.DropDown, editor.GetEditStyle(host))
        ' The host serves as both context and service provider; the starting value 0 is replaced
        ' by the clicked row.
        Dim result As Object = editor.EditValue(host, host, 0)
        Dim bar As ImageButtonLib.ImageBar = Assert.IsType(Of ImageButtonLib.ImageBar)(host.Shown)
        Assert.Same(b.ImageList, bar.ImageList)
        Assert.True(host.Closed)
        ' The bar test shows rows changing between y 16 and 17, and y 40 falls in the third row,
        ' index 2.
        Assert.Equal(2, result)
    End Sub

    <Fact>
    Public Sub ImageBarHasARowPerImageAndMapsAClickToItsRow()
        Dim bar As New ImageButtonLib.ImageBar()
        bar.ImageList = Nothing
        ' With no list the bar still has a size, 43 by 22.
        Assert.Equal(New Size(43, 22), bar.Size)
        bar.ImageList = MakeImages(5)
        ' Five 16-pixel rows plus 2 give the height 82.
        Assert.Equal(New Size(38, 82), bar.Size)
        Mouse(bar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 16, 0))
        Assert.Equal(0, bar.ImageIndex)
        Mouse(bar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 17, 0))
        Assert.Equal(1, bar.ImageIndex)
    End Sub

    <Fact>
    Public Sub EditorWithoutAContextEditsNothing()
        Dim editor As New ImageButtonLib.ImageButtonEditor()
        ' Without a context there is nothing to edit: EditValue gives Nothing and the style is
        ' None.
        Assert.Null(editor.EditValue(Nothing, Nothing, 1))
        Assert.Equal(UITypeEditorEditStyle.None, editor.GetEditStyle(Nothing))
    End Sub

    ' A designer's property grid: the context of one property, and the service that drops the
    ' editor's control down and clicks at height ClickY in it.
    Private Class Host
        Implements ITypeDescriptorContext, IWindowsFormsEditorService
        Private ReadOnly ClickY As Integer
        Public Shown As Control
        Public Closed As Boolean

        Public Sub New(ByVal button As ImageButtonLib.ImageButton, ByVal y As Integer)
            Instance = button
            ClickY = y
        End Sub

        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container

        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                ' Always the DownImageIndex property, whatever the editor is asked about.
                Return TypeDescriptor.GetProperties(Instance)("DownImageIndex")
            End Get
        End Property

        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Returns itself for any service type, so the editor's request for
            ' IWindowsFormsEditorService finds this host.
            Return Me
        End Function

        ''' <summary>
        ''' Clicks at once and returns, in place of a real drop-down that waits for the user; Closed
        ''' records whether the editor then calls CloseDropDown.
        ''' </summary>
        Public Sub DropDownControl(ByVal c As Control) Implements IWindowsFormsEditorService.DropDownControl
            Shown = c
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, 5, ClickY, 0)
            Mouse(c, "OnMouseDown", e)
            Mouse(c, "OnMouseUp", e)
        End Sub

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            Closed = True
        End Sub

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return DialogResult.None
        End Function
    End Class
End Class
