''' <summary>
''' One test a job, through the running site (nginx, fastcgi-mono-server4, web.dll, the SQL Server
''' stand-in and PostgreSQL). Each test makes its own users and articles.
''' </summary>
Public Class SiteTests
    ''' <summary>
    ''' The one password every signed-up user gets; LogonPromptsRefusesAndSignsIn signs in with it
    ''' after SignUp, so both must read this same constant.
    ''' </summary>
    Private Const Password As String = "密码1"

    ''' <summary>
    ''' Eight hex characters of a fresh GUID, such as "3f2a9c01", so names and titles from separate
    ''' runs or tests don't match rows already in the database.
    ''' </summary>
    Private Shared Function Unique() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' Open must come before Post, because Post copies the hidden fields from the page last opened.
    ''' The registration leaves the session cookie in b, so later steps in that browser act as the
    ''' new user.
    ''' </summary>
    Private Shared Function SignUp(b As Browser) As String
        Dim name = "用户" & Unique()
        b.Open("reg.aspx")
        b.Post("usern", name, "PasswordBox", Password, "ConfirmPasswordBox", Password, "SubmitButton", "注册")
        Return name
    End Function

    ''' <summary>
    ''' Posts as whoever b is signed in as. AddArticleNeedsSignInAndBothFields shows that an
    ''' unsigned browser gets redirected here, so call SignUp first.
    ''' </summary>
    Private Shared Sub AddArticle(b As Browser, sort As String, title As String, content As String)
        b.Open("addarticle.aspx")
        b.Post("add1$title", title, "add1$dsort", sort, "add1$content", content, "add1$SubmitButton", "提交")
    End Sub

    ''' <summary>
    ''' Uses a new browser with no session. Returns the digits of the first classname link whose
    ''' text, before any "&lt;", contains key. If nothing matches it returns "", which lets a test
    ''' show that an article is missing from a category.
    ''' </summary>
    Private Shared Function ArticleId(sort As String, key As String) As String
        Dim html = New Browser().Open("list1.aspx?sort=" & sort)
        Return Regex.Match(html, "classname=(\d+)"">[^<]*" & Regex.Escape(key)).Groups(1).Value
    End Function

    ''' <summary>
    ''' Takes the step three times and checks that the site then holds no more connections to the
    ''' database (the port that web.config's dsn names) than before: each one went back to the pool.
    ''' </summary>
    Private Shared Sub ReleasesConnections(steps As Action)
        ' Re-counts on each call, so held and the later count come from the two moments. Only
        ' established connections to that port count.
        Dim open = Function() NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpConnections().
            Count(Function(c) c.RemoteEndPoint.Port = 14330 AndAlso c.State = NetworkInformation.TcpState.Established)
        Dim held = open()
        For i = 1 To 3
            steps()
        Next
        ' Passes when the count did not grow. For example, held 2 and 2 afterwards passes, but 3
        ' afterwards fails.
        Assert.InRange(open(), 0, held)
    End Sub

    ''' <summary>
    ''' Singleline lets .*? cross line breaks, and the lazy match stops at the first &lt;/table&gt;.
    ''' With no table of that id it returns "", so Contains fails and DoesNotContain passes.
    ''' </summary>
    Private Shared Function Section(html As String, id As String) As String
        Return Regex.Match(html, "<table id=""" & id & """.*?</table>", RegexOptions.Singleline).Value
    End Function

    <Fact>
    Public Sub HomePageListsArticlesByCategoryAndHits()
        Dim b As New Browser
        Dim name = SignUp(b)
        Dim t = "home" & Unique()
        AddArticle(b, "新闻中心", t, "c")
        Dim id = ArticleId("n", t)
        ' Three views raise the article's hits so that it shows in the dlhot1 table, while it
        ' stays out of dlasp1.
        For i = 1 To 3
            b.Open("show1.aspx?classname=" & id)
        Next
        b.Open("default.aspx")
        Assert.Contains(t, Section(b.Html, "NewsList"))
        Assert.DoesNotContain(t, Section(b.Html, "dlasp1"))
        Assert.Contains(t, Section(b.Html, "dlhot1"))
        Assert.Equal(name & ",您好!", b.Text("lb_welcome"))
        Dim visitor As New Browser
        visitor.Open("default.aspx")
        Assert.Equal("", visitor.Text("lb_welcome"))
        ' This is the address an unsigned visitor is sent to from addarticle.aspx, and there the
        ' button's value carries the prompt.
        visitor.Open("default.aspx?check=1")
        Assert.Equal("请先登录", visitor.Field("AddArticleButton"))
        ReleasesConnections(Sub() visitor.Open("default.aspx"))
    End Sub

    ''' <summary>
    ''' Each Post takes its hidden fields from the reply to the one before, so the refusals chain on
    ''' the same page. Refusal messages come back as the inputs' values.
    ''' </summary>
    <Fact>
    Public Sub RegisterRefusesBadFormsAndSignsInNewUsers()
        Dim b As New Browser
        Dim name = "用户" & Unique()
        b.Open("reg.aspx")
        b.Post("usern", "", "PasswordBox", "p", "ConfirmPasswordBox", "p", "SubmitButton", "注册")
        Assert.Equal("请输入用户名", b.Field("usern"))
        b.Post("usern", name, "PasswordBox", "", "ConfirmPasswordBox", "", "SubmitButton", "注册")
        Assert.Equal("输入密码", b.Field("PasswordBox"))
        ' The passwords differ only in case, and the site must treat them as different.
        b.Post("usern", name, "PasswordBox", "p1", "ConfirmPasswordBox", "P1", "SubmitButton", "注册")
        Assert.Equal("两次密码不同", b.Field("PasswordBox"))
        b.Post("usern", name, "PasswordBox", "p1", "ConfirmPasswordBox", "p1", "SubmitButton", "注册")
        Assert.Equal("/default.aspx", b.Url.AbsolutePath)
        Assert.Equal(name & ",您好!", b.Text("lb_welcome"))

        ' A second browser with no session tries the name that was just taken.
        Dim other As New Browser
        other.Open("reg.aspx")
        other.Post("usern", name, "PasswordBox", "p2", "ConfirmPasswordBox", "p2", "SubmitButton", "注册")
        Assert.Equal("用户名已被注册!", other.Text("MessageLabel"))
        ReleasesConnections(Sub() other.Post("usern", name, "PasswordBox", "p2", "ConfirmPasswordBox", "p2", "SubmitButton", "注册"))
    End Sub

    <Fact>
    Public Sub LogonPromptsRefusesAndSignsIn()
        Dim name = SignUp(New Browser)
        Dim b As New Browser
        b.Open("default.aspx")
        b.Post("logon1$UserNameBox", "", "logon1$PasswordBox", Password, "logon1$LoginButton", "登录")
        Assert.Equal("请输入用户名", b.Field("logon1$UserNameBox"))
        b.Post("logon1$UserNameBox", name, "logon1$PasswordBox", "", "logon1$LoginButton", "登录")
        Assert.Equal("请输入密码", b.Field("logon1$PasswordBox"))
        ' A wrong password keeps the user signed out, and the message shows in the name box.
        b.Post("logon1$UserNameBox", name, "logon1$PasswordBox", "x", "logon1$LoginButton", "登录")
        Assert.Equal("登录错误", b.Field("logon1$UserNameBox"))
        Assert.Equal("", b.Text("lb_welcome"))
        ' After the first pass redirects, the other two posts use the hidden fields of the default
        ' page and post to it.
        ReleasesConnections(Sub() b.Post("logon1$UserNameBox", name, "logon1$PasswordBox", Password, "logon1$LoginButton", "登录"))
        Assert.Equal("/default.aspx", b.Url.AbsolutePath)
        Assert.Equal(name & ",您好!", b.Text("lb_welcome"))
    End Sub

    <Fact>
    Public Sub AddArticleNeedsSignInAndBothFields()
        Dim b As New Browser
        b.Open("addarticle.aspx")
        ' HttpClient follows the redirect, so Url holds the final address and its query.
        Assert.Equal("/default.aspx?check=1", b.Url.PathAndQuery)
        SignUp(b)
        b.Open("addarticle.aspx")
        b.Post("add1$title", "", "add1$dsort", "笑话", "add1$content", "c", "add1$SubmitButton", "提交")
        Assert.Equal("必须填写标题和内容！", b.Text("add1_MessageLabel"))
        Dim t = "add" & Unique()
        b.Post("add1$title", t, "add1$dsort", "笑话", "add1$content", "", "add1$SubmitButton", "提交")
        Assert.Equal("必须填写标题和内容！", b.Text("add1_MessageLabel"))
        ' The title and content are both filled now, and the content carries < and > to test
        ' escaping on the show page.
        b.Post("add1$title", t, "add1$dsort", "笑话", "add1$content", "1<2>3", "add1$SubmitButton", "提交")
        Assert.Equal("添加成功,谢谢支持!", b.Text("add1_MessageLabel"))
        Assert.Equal("", b.Field("add1$title"))
        Assert.Equal("", b.Text("add1_content"))
        Dim id = ArticleId("x", t)
        ' An empty result under "g" shows the article is listed only under the category it was
        ' posted to.
        Assert.Equal("", ArticleId("g", t))
        Assert.Contains("<div>1&amp;lt2&amp;gt3</div>", b.Open("show1.aspx?classname=" & id))
    End Sub

    <Fact>
    Public Sub CategoryListsHaveTitlesAndPages()
        Dim b As New Browser
        ' Sort code and expected heading alternate, so the loop steps by 2.
        Dim titles = {"n", "新闻中心", "a", "ASP技术", "h", "HTML技术", "t", "ASP.NET技术", "x", "笑话", "g", "感人故事"}
        For i = 0 To titles.Length - 1 Step 2
            b.Open("list1.aspx?sort=" & titles(i))
            Assert.Equal(titles(i + 1), b.Text("lb_title1"))
        Next
        SignUp(b)
        Dim t = "page" & Unique() & "-"
        ' Eleven titles end in -1 through -11. The "<" in the checks keeps "-1" from matching
        ' inside "-10" or "-11": page one must hold -11 but not -1, and page two the reverse.
        For i = 1 To 11
            AddArticle(b, "感人故事", t & i, "c")
        Next
        b.Open("list1.aspx?sort=g")
        Assert.Contains(t & "11<", b.Html)
        Assert.DoesNotContain(t & "1<", b.Html)
        ' Fires the grid's first __doPostBack target, taken from the encoded &#39; quotes. The
        ' hidden fields carry the rest of the page state.
        b.Post("__EVENTTARGET", Regex.Match(b.Html, "__doPostBack\(&#39;(MyDataGrid[^&]*)&#39;").Groups(1).Value)
        Assert.Equal("第2页", b.Text("lblcurrentindex"))
        Assert.Equal("感人故事", b.Text("lb_title1"))
        Assert.Contains(t & "1<", b.Html)
        Assert.DoesNotContain(t & "11<", b.Html)
    End Sub

    <Fact>
    Public Sub ArticlePageShowsTextAndCountsViews()
        Dim b As New Browser
        SignUp(b)
        ' The "&" must reach the heading as &amp;.
        Dim t = "show&" & Unique()
        AddArticle(b, "ASP技术", t, "a  b" & vbCrLf & "c&d")
        Dim id = ArticleId("a", t)
        b.Open("show1.aspx?classname=" & id)
        Assert.Contains("<h2>" & t.Replace("&", "&amp;") & "</h2>", b.Html)
        ' Two spaces become two &nbsp;, CRLF becomes <Br>, and & becomes &amp;.
        Assert.Contains("<div>a&nbsp;&nbsp;b<Br>c&amp;d</div>", b.Html)
        Dim first = CInt(Regex.Match(b.Html, "点击: (\d+)").Groups(1).Value)
        b.Open("show1.aspx?classname=" & id)
        Assert.Equal(first + 1, CInt(Regex.Match(b.Html, "点击: (\d+)").Groups(1).Value))
        ' A cookieless client asks for a non-numeric id. Wait ignores the status, so an error page
        ' still counts as a step.
        Dim plain As New HttpClient With {.BaseAddress = Browser.Site}
        ReleasesConnections(Sub() plain.GetAsync("show1.aspx?classname=x").Wait())
    End Sub

    <Fact>
    Public Sub VoteRaisesOnlyTheCheckedOption()
        Dim b As New Browser
        b.Open("default.aspx")
        ' Reads the seven vote labels. CLng throws if any label is empty.
        Dim counts = Function() Enumerable.Range(1, 7).Select(Function(i) CLng(b.Text("ballot1_VoteLabel" & i))).ToArray()
        Dim before = counts()
        ' Option3 is index 2 in the arrays, so only that count may rise by one.
        b.Post("ballot1$vote", "Option3", "ballot1$VoteButton", "投票")
        Dim after = counts()
        For i = 0 To 6
            Assert.Equal(before(i) + If(i = 2, 1, 0), after(i))
        Next
        b.Open("default.aspx")
        ' Posting with no option chosen must leave every count unchanged. Assert.Equal compares
        ' the arrays element by element.
        b.Post("ballot1$VoteButton", "投票")
        Assert.Equal(after, counts())
    End Sub

    <Fact>
    Public Sub SearchListsOnlyTitlesHoldingTheKeyword()
        Dim b As New Browser
        SignUp(b)
        Dim key = Unique()
        AddArticle(b, "笑话", "找" & key & "到", "c")
        AddArticle(b, "笑话", "other" & Unique(), "c")
        b.Open("default.aspx")
        b.Post("search1$KeywordBox", key, "search1$search1", "搜索")
        Assert.Equal("您的查询结果", b.Text("lb_title1"))
        Assert.Contains(">找" & key & "到<", b.Html)
        ' Exactly one classname link means the second article, which lacks the key, was not
        ' listed.
        Assert.Single(Regex.Matches(b.Html, "classname="))
    End Sub

    <Fact>
    Public Sub ServiceAnswersWithItsDescription()
        ' Fetched without a session, and only the service name and namespace in the WSDL are
        ' checked.
        Dim wsdl = New Browser().Open("service1.asmx?WSDL")
        Assert.Contains("<wsdl:service name=""Service1""", wsdl)
        Assert.Contains("targetNamespace=""http://tempuri.org/web/Service1""", wsdl)
    End Sub
End Class
