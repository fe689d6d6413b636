' Shows one article. Page_Load reads the article id from the classname request value and adds a
' hit through ArticleStore.addHints before the article is read. getArticle then fetches the row
' via sp_getArticleById into the public fields title, content, hints and date1, which the page can
' render.
Imports brinolin.data
Imports System.Data.SqlClient

Imports brinolin.checkout

Public Class show1
    Inherits System.Web.UI.Page


    Public title, content, hints As String
    Public date1 As DateTime

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim articleid As String = Request("classname")
        Dim add As ArticleStore = New ArticleStore
        add.addHints(articleid)
        getArticle(articleid)
    End Sub

    Function getArticle(ByVal id As String) As Object

        Dim dc As New dataconnection
        dc.datac()

        Dim mycmd As New SqlCommand("sp_getArticleById", dc.conn)

        mycmd.CommandType = CommandType.StoredProcedure

        Dim paramaterid As SqlParameter = mycmd.Parameters.Add("@articleid", SqlDbType.BigInt)
        ' The id string is converted to BigInt for the parameter, so a non-numeric value fails
        ' when the command executes.
        paramaterid.Value = id

        Try
            Dim reader As SqlDataReader = mycmd.ExecuteReader()

            If (reader.Read()) Then

                title = Server.HtmlEncode(reader.GetString(1))

                ' Encoding happens before the CRLF replacement, so the only tags in content are
                ' the inserted breaks. For example, "a<b" + CRLF + "c" becomes "a&lt;b<Br>c".
                ' Spaces are replaced afterwards, and <Br> contains none, so the tag survives.
                content = Replace(Server.HtmlEncode(reader.GetString(2)), Chr(13) & Chr(10), "<Br>")
                'replace 正常的空格，否则会被自动过到一行中
                content = Replace(content, " ", "&nbsp;")

                ' Columns are read by position (1 title, 2 content, 3 date, 7 hints), so the
                ' procedure's column order must stay fixed.
                hints = CStr(reader.GetInt32(7))

                date1 = reader.GetDateTime(3)
                reader.Close()
            End If
        Finally
            ' The Finally block closes the connection even when the read throws; if no row is
            ' found, all the fields stay empty.
            dc.conn.Close()
        End Try
    End Function
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

#End Region

End Class
