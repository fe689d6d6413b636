''' <summary>
''' Login box that checks a name and password through brinolin.data.logon1 and keeps the result in
''' session state.
''' </summary>
Public Class logon
    Inherits System.Web.UI.UserControl

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents UserNameBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents PasswordBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents LoginButton As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
    End Sub
    ''' <summary>
    ''' Checks the name first and then the password. An empty field gets a prompt written into that
    ''' same text box rather than into a label.
    ''' </summary>
    Public Sub logon_click(ByVal sender As Object, ByVal e As EventArgs)
        Dim name1 As String
        Dim pwd As String
        name1 = UserNameBox.Text
        pwd = PasswordBox.Text

        If name1 = "" Then
            UserNameBox.Text = "请输入用户名"

        Else
            If pwd = "" Then
                PasswordBox.Text = "请输入密码"
            Else
                Dim l As New brinolin.data.logon1
                Dim n As String
                ' logon1.logon returns the name to keep in session. An empty string means the name
                ' and password were rejected.
                n = l.logon(name1, pwd)
                If n <> "" Then
                    ' This session value is what addarticle1 passes to check.isload before it lets
                    ' the user in.
                    Session("name") = n
                    UserNameBox.Text = "登录成功"
                    ' Response.Redirect ends the current response, so the "登录成功" text set just
                    ' above never reaches the browser.
                    Response.Redirect("default.aspx")
                Else
                    UserNameBox.Text = "登录错误"
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sends the visitor to the registration page without reading either box.
    ''' </summary>
    Public Sub reg_click(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("reg.aspx")
    End Sub
End Class
