' Builds the home page. It greets a logged-in visitor from the session and changes the add-article
' button's text when the query string carries check=1. It then fills six category lists and a
' hot-articles list. getlist and gethot follow the same path: open a connection through
' dataconnection.datac, fill a DataSet from a stored procedure, close the connection, and hand
' back the table's DefaultView. Both functions pass their result through dlasp1.DataSource, so
' each call leaves dlasp1 pointing at the newest result.
Option Explicit On

Imports System.Data.SqlClient
Imports brinolin.data
Public Class default1
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

#End Region
    Protected WithEvents JokePanel As System.Web.UI.WebControls.DataList
    Protected WithEvents dlnet1 As System.Web.UI.WebControls.DataList
    Protected WithEvents dlhot1 As System.Web.UI.WebControls.DataList
    Protected WithEvents JokeList As System.Web.UI.WebControls.DataList
    Protected WithEvents HtmlList As System.Web.UI.WebControls.DataList
    Protected WithEvents HtmlPanel As System.Web.UI.WebControls.DataList
    Protected WithEvents dl_news As System.Web.UI.WebControls.DataList
    Protected WithEvents dl_net As System.Web.UI.WebControls.DataList
    Protected WithEvents dl_hot As System.Web.UI.WebControls.DataList
    Protected WithEvents StoryList As System.Web.UI.WebControls.DataList
    Protected WithEvents StoryPanel As System.Web.UI.WebControls.DataList
    Protected WithEvents dlasp1 As System.Web.UI.WebControls.DataList
    Protected WithEvents NewsList As System.Web.UI.WebControls.DataList
    Protected WithEvents LogoImage As System.Web.UI.WebControls.Image
    Protected WithEvents AddArticleButton As System.Web.UI.WebControls.Button
    Protected WithEvents lb_welcome As System.Web.UI.WebControls.Label
    Sub adda_click(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("addarticle.aspx")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing session value compares equal to an empty string in VB, so anonymous visitors
        ' get no greeting.
        If Session("name") <> "" Then
            ' The name is typed by the user at registration, so it is HTML-encoded before being
            ' shown.
            Me.lb_welcome.Text = Server.HtmlEncode(CStr(Session("name"))) & ",您好!"
        End If
        ' Only the button text changes here; its click still goes through adda_click.
        If Request("check") = "1" Then
            Me.AddArticleButton.Text = "请先登录"
        End If

        '从数据库中取出文章列表按照分类
        Const aspSort As Char = "a"
        ' Each list gets a one-character category code that getlist passes to the stored
        ' procedure; the other codes below are h, n, t, x and g.
        dlasp1.DataSource = getlist(aspSort)
        dlasp1.DataBind()

        Const htmlSort As Char = "h"
        HtmlList.DataSource = getlist(htmlSort)
        HtmlList.DataBind()


        Const newsSort As Char = "n"
        NewsList.DataSource = getlist(newsSort)
        NewsList.DataBind()


        Const netSort As Char = "t"
        dlnet1.DataSource = getlist(netSort)
        dlnet1.DataBind()

        Const jokeSort As Char = "x"
        JokeList.DataSource = getlist(jokeSort)
        JokeList.DataBind()


        Const storySort As Char = "g"
        StoryList.DataSource = getlist(storySort)
        StoryList.DataBind()
        '热门文章
        dlhot1.DataSource = gethot()
        dlhot1.DataBind()


    End Sub

    Function getlist(ByVal aclass As Char) As Object
        Dim ds As New DataSet
        Dim dc As New dataconnection
        dc.datac()


        Dim myadp As New SqlDataAdapter

        myadp.SelectCommand = New SqlCommand("sp_getnewarticle", dc.conn)
        myadp.SelectCommand.CommandType = CommandType.StoredProcedure
        Dim paraclass As SqlParameter = myadp.SelectCommand.Parameters.Add("@nameclass", SqlDbType.Char, 8)
        paraclass.Value = aclass
        myadp.Fill(ds, "article")
        dc.conn.Close()


        ' dlasp1 was already bound from the first call, so later reassignments here do not rebind
        ' it on this request.
        dlasp1.DataSource = ds.Tables.Item("article").DefaultView
        Return dlasp1.DataSource
    End Function
    ''' <summary>
    ''' Same pattern as getlist, but the procedure takes no parameter.
    ''' </summary>
    Function gethot() As Object
        Dim ds As New DataSet
        Dim dc As New dataconnection
        dc.datac()


        Dim myadp As New SqlDataAdapter

        myadp.SelectCommand = New SqlCommand("sp_gethotarticle", dc.conn)
        myadp.SelectCommand.CommandType = CommandType.StoredProcedure

        myadp.Fill(ds, "article")
        dc.conn.Close()


        dlasp1.DataSource = ds.Tables.Item("article").DefaultView
        Return dlasp1.DataSource
    End Function
    ''' <summary>
    ''' No Handles clause and no wiring shown here, so this handler does nothing as it stands.
    ''' </summary>
    Private Sub dlasp1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
