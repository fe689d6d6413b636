''' <summary>
''' Runs a seven-option poll through databallot. Every load fills seven labels with counts read by
''' getps. A vote click turns the checked radio button into a number from 1 to 7, records it with
''' ballot, and then reads the counts again. Page_Load runs before the click handler, so on a voting
''' postback bt_show runs twice: once with the old counts and once after the vote is recorded.
''' </summary>
Public Class ballot
    Inherits System.Web.UI.UserControl

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents VoteLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents VoteLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents VoteLabel4 As System.Web.UI.WebControls.Label
    Protected WithEvents VoteButton As System.Web.UI.WebControls.Button
    Protected WithEvents VoteLabel3 As System.Web.UI.WebControls.Label
    Protected WithEvents Option1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Option2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Option3 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Option4 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Option5 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Option7 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents VoteLabel5 As System.Web.UI.WebControls.Label
    Protected WithEvents VoteLabel6 As System.Web.UI.WebControls.Label
    Protected WithEvents VoteLabel7 As System.Web.UI.WebControls.Label
    Protected WithEvents Option6 As System.Web.UI.WebControls.RadioButton

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, so the labels show counts even when nobody has
    ''' voted.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Call bt_show()
    End Sub
    ''' <summary>
    ''' The first checked option, tested in order from 1 to 7, decides i. If none is checked, i
    ''' keeps its default 0 and that 0 is still passed to ballot.
    ''' </summary>
    Public Sub bt_click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Long
        Dim ba As brinolin.data.databallot
        If Option1.Checked = True Then
            i = 1
        ElseIf Option2.Checked = True Then
            i = 2
        ElseIf Option3.Checked = True Then
            i = 3
        ElseIf Option4.Checked = True Then
            i = 4
        ElseIf Option5.Checked = True Then
            i = 5
        ElseIf Option6.Checked = True Then
            i = 6
        ElseIf Option7.Checked = True Then
            i = 7
        End If
        ba = New brinolin.data.databallot
        ba.ballot(i)
        Call bt_show()
    End Sub
    ''' <summary>
    ''' p has eight slots (0 to 7), but only slots 0 to 6 are filled. The labels take the counts in
    ''' reverse, so getps(6) goes to VoteLabel1 and getps(0) to VoteLabel7. With no declared return
    ''' type and no assignment to the result, the function returns Nothing.
    ''' </summary>
    Public Function bt_show()
        Dim p(7) As Long
        Dim ba As New brinolin.data.databallot
        Dim i As Integer = 0

        For i = 0 To 6
            p(i) = ba.getps(i)
        Next
        ' Each Long count becomes label text through implicit conversion; for example, a count of
        ' 12 shows as "12".
        VoteLabel1.Text = p(6)
        VoteLabel2.Text = p(5)
        VoteLabel3.Text = p(4)
        VoteLabel4.Text = p(3)
        VoteLabel5.Text = p(2)
        VoteLabel6.Text = p(1)
        VoteLabel7.Text = p(0)

    End Function

End Class
