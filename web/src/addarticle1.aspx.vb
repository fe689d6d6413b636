''' <summary>
''' Blocks the page unless check.isload accepts the session's "name" value, which logon stores. A
''' rejected visitor is redirected to default.aspx with check=1.
''' </summary>
Public Class addarticle1
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim ch As New brinolin.checkout.check
        Dim nam As String
        nam = CStr(Session("name"))
        Dim i As Boolean = ch.isload(nam)
        If i = False Then
            Response.Redirect("default.aspx?check=1")
        End If
    End Sub

#Region " Web 窗体设计器生成的代码 "

    Private Sub InitializeComponent()

    End Sub

#End Region

End Class
