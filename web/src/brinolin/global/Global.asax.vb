Imports web
Imports System.Web
Imports System.Web.SessionState

Namespace Global.brinolin.global
Public Class [Global]
    Inherits System.Web.HttpApplication

#Region " Component Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container

    End Sub

#End Region

    ''' <summary>
    ''' The counter restarts at 0 whenever the application starts. Sessions begun before a restart
    ''' are not counted.
    ''' </summary>
    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' 在应用程序启动时引发
        Application.Item("user_sessions") = 0
    End Sub


    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' 在会话启动时引发
        Application.Lock()
        ' Lock and UnLock keep concurrent session starts from losing an increment in this read and
        ' write.
        Application.Item("user_sessions") = Int(Application.Item("user_sessions")) + 1
        Application.UnLock()
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' 在每个请求开始时引发
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' 在尝试使用安全性时引发
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' 在产生错误时引发
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' 在会话结束时引发
        Application.Lock()
        ' Session_End only fires for in-process session state, when a session times out or is
        ' abandoned. Otherwise the count never decreases.
        Application.Item("user_sessions") = Int(Application.Item("user_sessions")) - 1
        Application.UnLock()
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' 在应用程序结束时引发
    End Sub

End Class
End Namespace
