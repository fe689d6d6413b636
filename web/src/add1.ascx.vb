''' <summary>
''' Takes an article submission from the form and saves it through ArticleStore. When sbt1_click is
''' handled, it reads the title and content, rejects the form if either is empty, and escapes angle
''' brackets in the content. It then turns the selected category item into a one-letter code and
''' passes title, code and content to addarticle. A positive return counts as success and clears
''' both boxes. cc_click only clears the two boxes.
''' </summary>
Public Class ArticleFormControl
    Inherits System.Web.UI.UserControl

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents title As System.Web.UI.WebControls.TextBox
    Protected WithEvents content As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents dsort As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SubmitButton As System.Web.UI.WebControls.Button
    Protected WithEvents Requiredfieldvalidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents MessageLabel As System.Web.UI.WebControls.Label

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
    ''' MessageLabel reports the outcome. On failure the typed title and content stay in their boxes
    ''' so they can be sent again.
    ''' </summary>
    Sub sbt1_click(ByVal sender As Object, ByVal e As EventArgs)
        Dim store As New ArticleStore
        Dim t As String = title.Text
        Dim con As String = content.Text
        Dim sb As New System.Text.StringBuilder(con)


        ' The test is an exact match with the empty string, so a title made only of spaces passes.
        ' Or evaluates both comparisons.
        If t = "" Or con = "" Then
            MessageLabel.Text = "必须填写标题和内容！"
        Else
            ' Escaping runs only after validation succeeds, so content "a<b>" is stored as
            ' "a&ltb&gt".
            sb.Replace("<", "&lt")
            sb.Replace(">", "&gt")
            con = sb.ToString
            Dim issort As Char

            ' The first selected item among indexes 0 to 5 decides the code. If none of them is
            ' selected, issort keeps the default Char value.
            If dsort.Items(0).Selected Then
                issort = "a"
            ElseIf dsort.Items(1).Selected Then
                issort = "h"
            ElseIf dsort.Items(2).Selected Then
                issort = "t"
            ElseIf dsort.Items(3).Selected Then
                issort = "n"
            ElseIf dsort.Items(4).Selected Then
                issort = "x"
            ElseIf dsort.Items(5).Selected Then
                issort = "g"
            End If
            Dim isl As Int16

            ' The result is narrowed to Int16, and any value above zero is treated as a successful
            ' insert.
            isl = store.addarticle(t, issort, con)

            If isl > 0 Then
                MessageLabel.Text = "添加成功,谢谢支持!"
                title.Text = ""
                content.Text = ""
            Else
                MessageLabel.Text = "添加错误!"
            End If
        End If
    End Sub

    Sub cc_click(ByVal sender As Object, ByVal e As EventArgs)
        title.Text = ""
        content.Text = ""
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

    End Sub
End Class
