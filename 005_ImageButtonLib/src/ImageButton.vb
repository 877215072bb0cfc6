' Draws one image from an assigned ImageList as a button face, with separate image indexes for the
' up, hover and down looks. The mouse handlers move a shared state field between Up, Hover and
' Down and invalidate, and OnPaint picks the image from that state, or from the design-time
' display state while in the designer. It then draws a frame whose color and width reflect that
' state and keyboard focus. Assigning the list or any resize recomputes the control size from the
' image size, and the three index properties use ImageButtonEditor as a drop-down picker in the
' property grid.
Option Explicit On
Imports System.ComponentModel
Imports System.Drawing.Design


<DefaultPropertyAttribute("DisplayImageIndex")> _
Public Class ImageButton
    Inherits System.Windows.Forms.Control

    ' Button Image value properties.
    Private _UpImageIndex As Integer
    Private _HoverImageIndex As Integer
    Private _DownImageIndex As Integer
    Private _HasFocus As Boolean
    Private _ImageList As System.Windows.Forms.ImageList

    ''' <summary>
    ''' Up is 0, so it matches the DefaultValue of 0 declared on DisplayImageState.
    ''' </summary>
    Enum MouseButtonStates
        Up = 0
        Hover = 1
        Down = 2
    End Enum

    Private _MouseButtonState As MouseButtonStates

    ''' <summary>
    ''' Read only while DesignMode is true, which lets a designer preview the hover or down image
    ''' without moving the mouse.
    ''' </summary>
    Private _DesignTimeDisplayState As MouseButtonStates

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Fixes the size at the image size plus one pixel of frame on each side, so a 16x16 list gives
    ''' 18x18; with no list the size falls back to 23x22.
    ''' </summary>
    Private Sub UpdateDisplay()
        Dim CSize As Size
        If IsNothing(ImageList) Then
            CSize = New Size(23, 22)
            MyBase.Size = CSize
        Else
            CSize = ImageList.ImageSize
            CSize = New Size(CSize.Width + 2, ImageList.ImageSize.Height + 2)
            MyBase.Size = CSize
        End If

        MyBase.Invalidate()
    End Sub
    ' Provides custom UI Type Editor for image Indexes
    ' of Image Buttons.
    <CategoryAttribute("Behavior"), _
   EditorAttribute(GetType(ImageButtonEditor), _
   GetType(UITypeEditor))> _
    Public Property HoverImageIndex() As Integer
        ' Image shown when the button is hovering, but not clicked.
        Get
            Return _HoverImageIndex
        End Get

        Set(ByVal Value As Integer)
            ' No range check here; an index outside the list only fails inside OnPaint's Try
            ' block, leaving just the frame drawn.
            _HoverImageIndex = Value
            Invalidate()
        End Set
    End Property

    <CategoryAttribute("Behavior"), _
    EditorAttribute(GetType(ImageButtonEditor), _
    GetType(UITypeEditor))> _
    Public Property UpImageIndex() As Integer
        ' Image shown when button is in it's normal unclicked state.
        Get
            Return _UpImageIndex
        End Get

        Set(ByVal Value As Integer)
            _UpImageIndex = Value
            Invalidate()
        End Set
    End Property

    <CategoryAttribute("Behavior"), _
     EditorAttribute(GetType(ImageButtonEditor), _
     GetType(UITypeEditor))> _
    Public Property DownImageIndex() As Integer
        ' Image shown when button is depressed.
        Get
            Return _DownImageIndex
        End Get
        Set(ByVal Value As Integer)
            _DownImageIndex = Value
            Invalidate()
        End Set
    End Property

    ' Controls which image is shown at design time.
    <DesignOnlyAttribute(True), _
       CategoryAttribute("Design"), _
       DefaultValueAttribute(0)> _
    Public Property DisplayImageState() As MouseButtonStates
        Get
            Return _DesignTimeDisplayState
        End Get

        Set(ByVal Value As MouseButtonStates)
            _DesignTimeDisplayState = Value
            ' Calls UpdateDisplay rather than Invalidate alone, so the control is also resized and
            ' repainted.
            UpdateDisplay()
        End Set

    End Property

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        _MouseButtonState = MouseButtonStates.Hover
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave( _
        ByVal eventargs As System.EventArgs)

        MyBase.OnMouseLeave(eventargs)
        ' Leaving always returns to Up, even while a mouse button is still held.
        _MouseButtonState = MouseButtonStates.Up
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown( _
        ByVal mevent As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseDown(mevent)
        _MouseButtonState = MouseButtonStates.Down

        ' Taking focus on press lets OnGotFocus set _HasFocus for the frame logic.
        Me.Focus()
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp( _
        ByVal mevent As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseUp(mevent)
        ' After release the pointer is still over the control, so the state becomes Hover, not Up.
        _MouseButtonState = MouseButtonStates.Hover
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        MyBase.OnPaint(e)

        Dim ACTIVESTATE As MouseButtonStates
        Dim framePen As Pen
        Dim r As Rectangle
        Dim w As Integer
        ' A missing ImageList, a bad index or an unexpected state makes imageDraw or the lookup
        ' fail; the exception is swallowed so the frame below is still drawn.
        Try
            ' Displays image based on the current state of the button
            If Me.DesignMode Then
                ACTIVESTATE = _DesignTimeDisplayState
            Else
                ACTIVESTATE = _MouseButtonState
            End If

            Dim imageDraw As Image
            Select Case ACTIVESTATE
                Case MouseButtonStates.Down
                    imageDraw = ImageList.Images(_DownImageIndex)

                Case MouseButtonStates.Hover
                    imageDraw = ImageList.Images(_HoverImageIndex)

                Case MouseButtonStates.Up
                    imageDraw = ImageList.Images(_UpImageIndex)
            End Select
            g.DrawImage(imageDraw, 1, 1, imageDraw.Width, imageDraw.Height)
            ' The image list hands out a new bitmap on each read, so it is released once drawn.
            imageDraw.Dispose()
        Catch ex As Exception
            ' fail silently if invalid indexes are set
        End Try

        Dim c As Color

        ' The frame follows the live mouse state even in design mode, not ACTIVESTATE.
        If _MouseButtonState = MouseButtonStates.Up Then
            c = Color.DarkGray
        Else
            c = Color.Blue
        End If

        ' A two-pixel frame marks focus only while the button is idle; hover and down use one
        ' pixel.
        If _HasFocus And _MouseButtonState = MouseButtonStates.Up Then
            w = 2
        Else
            w = 1
        End If
        framePen = New Pen(c, w)

        ' Offsetting by w-1 and shrinking by w keeps the stroke inside the client area: w=1 gives
        ' (0,0,W-1,H-1), w=2 gives (1,1,W-2,H-2).
        r = New Rectangle(w - 1, w - 1, Size.Width - w, Size.Height - w)
        g.DrawRectangle(framePen, r)

        framePen.Dispose()

    End Sub

    ''' <summary>
    ''' Text is shadowed as a read-only empty string and hidden from the property grid.
    ''' </summary>
    <BrowsableAttribute(False)> _
    Public Shadows ReadOnly Property Text() As String
        Get
            Return String.Empty
        End Get
    End Property

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        ' UpdateDisplay runs before the base handler, so any attempted resize is replaced by the
        ' image-derived size.
        UpdateDisplay()
        MyBase.OnSizeChanged(e)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        _HasFocus = True
        Invalidate()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        _HasFocus = False
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub

    ' The imageList that controls should reference.
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ImageList = Value
            UpdateDisplay()
        End Set
    End Property

    ' The size of the Image Button.
    <DesignerSerializationVisibilityAttribute( _
     System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Size() As System.Drawing.Size
        Get
            ' The size comes only from UpdateDisplay; this read-only shadow is hidden from
            ' designer serialization, so the size is not written into form code.
            Return MyBase.Size
        End Get
    End Property

End Class
