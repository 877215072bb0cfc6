Partial Public Class [Global]
    Inherits System.Web.HttpApplication

#Region " Component Designer generated code "

    'This call is required by the Component Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Nothing is set up here; each page sets ProductID and XMLPath on its controls itself, on
    ''' every request.
    ''' </summary>
    Public Sub Application_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fires when the application is started
    End Sub

    Public Sub Session_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fires when the session is started
    End Sub

    Public Sub Application_BeginRequest(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fires at the beginning of each request
    End Sub

    Public Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fires upon attempting to authenticate the use
    End Sub

    ''' <summary>
    ''' Left empty, so errors such as a failed review insert fall through to ASP.NET's default error
    ''' handling.
    ''' </summary>
    Public Sub Application_Error(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fires when an error occurs
    End Sub

    Public Sub Session_End(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fires when the session ends
    End Sub

    Public Sub Application_End(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fires when the application ends
    End Sub

End Class
