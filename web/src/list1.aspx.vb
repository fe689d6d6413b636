''' <summary>
''' Lists the articles of one category in a paged DataGrid. On first load, the sort value picks the
''' heading, and any unknown code falls back to a generic results title. getArticle then fills the
''' grid from sp_getarticle using that same code. Grid_Change stores the new page index and calls
''' getArticle again, which requeries, rebinds and refreshes the page labels, since the DataSet is
''' not kept between requests.
''' </summary>
Public Class list1
    Inherits System.Web.UI.Page
    Protected WithEvents MyDataGrid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LinkButton4 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lb_title1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblcurrentindex As System.Web.UI.WebControls.Label      '导航,用于显示当前页
    Protected WithEvents lblpagecount As System.Web.UI.WebControls.Label         '用于显示总页数
    Public Sub page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sort As String = Request("sort")
        If Not IsPostBack Then
            Dim mytitle As String
            If sort = "n" Then
                mytitle = "新闻中心"
            ElseIf sort = "a" Then
                mytitle = "ASP技术"
            ElseIf sort = "h" Then
                mytitle = "HTML技术"
            ElseIf sort = "t" Then
                mytitle = "ASP.NET技术"
            ElseIf sort = "x" Then
                mytitle = "笑话"
            ElseIf sort = "g" Then
                mytitle = "感人故事"
            Else
                mytitle = "您的查询结果"
            End If


            '输出头条
            Me.lb_title1.Text = mytitle

            '输出文章列表

            getArticle()

        End If
    End Sub


    Function getArticle()


        Dim ds As New DataSet
        Dim dc As New brinolin.data.dataconnection
        dc.datac()


        Dim myadp As New SqlClient.SqlDataAdapter

        myadp.SelectCommand = New SqlClient.SqlCommand("sp_getarticle", dc.conn)
        myadp.SelectCommand.CommandType = CommandType.StoredProcedure
        Dim paraclass As SqlClient.SqlParameter = myadp.SelectCommand.Parameters.Add("@nameclass", SqlDbType.Char, 8)
        ' The sort code is read from the request on every call, including paging postbacks, rather
        ' than from a stored value.
        paraclass.Value = Request("sort")
        myadp.Fill(ds, "article")
        '绑定文章列表


        Me.MyDataGrid.DataSource = ds
        ' The grid is bound to the whole DataSet, so it shows that set's first table, the
        ' "article" table filled above.
        MyDataGrid.DataBind()

        Dim current As Integer    '当前页
        Dim totalpage As Integer  '总页数


        ' CurrentPageIndex counts from zero, so page index 0 is shown as 第1页. PageCount is read
        ' after DataBind: with a page size of 10, for example, 25 rows give 3.
        current = MyDataGrid.CurrentPageIndex + 1
        totalpage = MyDataGrid.PageCount
        Me.lblcurrentindex.Text = "第" & CStr(current) & "页"
        Me.lblpagecount.Text = "/共" & CStr(totalpage) & "页"
        dc.conn.Close()
    End Function
    ''' <summary>
    ''' The index must be set before getArticle, because DataBind renders whichever page is current
    ''' at that moment.
    ''' </summary>
    Sub Grid_Change(ByVal Source As Object, ByVal E As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        MyDataGrid.CurrentPageIndex = E.NewPageIndex
        getArticle()
    End Sub
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

#End Region

End Class
