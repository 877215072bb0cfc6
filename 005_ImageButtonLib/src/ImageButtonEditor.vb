Option Explicit On 

Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel

''' <summary>
''' Drop-down editor for the three image index properties. The edited instance must be an
''' ImageButton, or the cast in EditValue throws.
''' </summary>
Public Class ImageButtonEditor
    Inherits System.Drawing.Design.UITypeEditor
    Implements IDisposable

    Private _EdService As IWindowsFormsEditorService
    Private _ImageBar As ImageBar

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        ' Without a context instance or a provider there is no button or editor service to work
        ' with.
        If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
            Return Nothing
        Else
            _EdService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If _EdService Is Nothing Then
                Return Nothing
            End If

            ' Code to create the drop down list portion of 
            ' the editor
            ' The last edit's drop-down is unhooked and released first.
            If Not IsNothing(_ImageBar) Then
                RemoveHandler _ImageBar.IndexChanged, AddressOf ValueChanged
                _ImageBar.Dispose()
            End If
            _ImageBar = New ImageBar

            AddHandler _ImageBar.IndexChanged, AddressOf ValueChanged

            Dim button As ImageButton
            button = CType(context.Instance, ImageButton)
            _ImageBar.ImageList = button.ImageList

            Select Case context.PropertyDescriptor.Name
                Case "HoverImageIndex"
                    _ImageBar.ImageIndex = button.HoverImageIndex
                Case "DownImageIndex"
                    _ImageBar.ImageIndex = button.DownImageIndex
                Case "UpImageIndex"
                    _ImageBar.ImageIndex = button.UpImageIndex
            End Select

            ' The initial selection comes from the value passed in, which replaces any index set
            ' by the Select above.
            _ImageBar.ImageIndex = CInt(value)
            ' Display the ImageBar object
            _EdService.DropDownControl(_ImageBar)

            ' Return the new index value
            Return _ImageBar.ImageIndex
        End If
    End Function

    Public Overloads Overrides Function GetEditStyle( _
           ByVal context As ITypeDescriptorContext) As _
           UITypeEditorEditStyle
        ' Specifies a drop down control
        If IsNothing(context) OrElse IsNothing(context.Instance) Then
            Return MyBase.GetEditStyle(context)
        Else
            Return UITypeEditorEditStyle.DropDown
        End If

    End Function

    Private Sub ValueChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs)
        ' Close the editor when a value has been selected.
        If IsNothing(_EdService) Then Return
        ' Closing the drop-down lets EditValue continue and return the chosen index.
        _EdService.CloseDropDown()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' _ImageBar is Nothing if EditValue never ran, and RemoveHandler would then throw.
        Try
            RemoveHandler _ImageBar.IndexChanged, AddressOf ValueChanged
        Catch
            ' Do nothing, as we can't remove handler for event that we can't see
        End Try
    End Sub
End Class
