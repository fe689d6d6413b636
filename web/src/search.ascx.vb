''' <summary>
''' Search box that sends the typed keyword to list1.aspx as its sort value.
''' </summary>
Public Class search
    Inherits System.Web.UI.UserControl

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents SortList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Dropdownlis2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents KeywordBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents search1 As System.Web.UI.WebControls.Button
    Protected WithEvents HitCheckBox As System.Web.UI.WebControls.CheckBox
    Protected WithEvents title As System.Web.UI.WebControls.TextBox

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
    Sub s_click(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("list1.aspx?sort=" & Server.UrlEncode(KeywordBox.Text))
    End Sub
End Class
