' Handles registration. sbt_click checks the fields in order and stops at the first failure. It
' then asks check.checkuser whether the name is taken, saves the user through
' ArticleStore.adduser, puts the name in Session("name") for the home page greeting, and redirects
' there. Messages for empty or mismatched fields go into the text boxes themselves, while a taken
' name is reported in MessageLabel. cc_click empties every input box.
Imports brinolin.checkout
Public Class reg
    Inherits System.Web.UI.Page

    Protected WithEvents SubmitButton As System.Web.UI.WebControls.Button

    Protected WithEvents usern As System.Web.UI.WebControls.TextBox

    Protected WithEvents PasswordBox As System.Web.UI.WebControls.TextBox

    Protected WithEvents ConfirmPasswordBox As System.Web.UI.WebControls.TextBox

    Protected WithEvents QqBox As System.Web.UI.WebControls.TextBox

    Protected WithEvents WebsiteBox As System.Web.UI.WebControls.TextBox

    Protected WithEvents MailBox As System.Web.UI.WebControls.TextBox

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    Protected WithEvents MessageLabel As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
    End Sub
    Sub sbt_click(ByVal sender As Object, ByVal e As EventArgs)
        Dim mycheck As brinolin.checkout.check = New brinolin.checkout.check
        Dim myadduser As ArticleStore = New ArticleStore
        ' The message replaces the box's content, so it must be cleared before a real name is
        ' entered.
        If usern.Text = "" Then
            usern.Text = "请输入用户名"
            Exit Sub
        End If
        If PasswordBox.Text = "" Then
            PasswordBox.Text = "输入密码"
            Exit Sub
        End If
        ' For example, "abc" and "abd" stop here, and the mismatch message overwrites the password
        ' box.
        If PasswordBox.Text <> ConfirmPasswordBox.Text Then
            PasswordBox.Text = "两次密码不同"
            Exit Sub
        End If
        ' Reached only once all three field checks pass; True means the name already exists, so
        ' nothing is saved.
        If mycheck.checkuser(usern.Text) = True Then
            MessageLabel.Text = "用户名已被注册!"
            Exit Sub
        End If

        myadduser.adduser(usern.Text, PasswordBox.Text, QqBox.Text, Me.WebsiteBox.Text, MailBox.Text)


        ' Set only after adduser returns, which logs the new user in without a separate login
        ' step.
        Session("name") = usern.Text
        Response.Redirect("default.aspx")

    End Sub
    Sub cc_click(ByVal sender As Object, ByVal e As EventArgs)
        usern.Text = ""
        PasswordBox.Text = ""
        ConfirmPasswordBox.Text = ""
        QqBox.Text = ""
        Me.WebsiteBox.Text = ""
        MailBox.Text = ""
    End Sub


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Without a Handles clause or wiring shown here, this handler is never reached.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
