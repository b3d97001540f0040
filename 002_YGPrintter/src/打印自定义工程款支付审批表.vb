''' <summary>
''' Collects the fields of a custom project payment approval sheet, checks that the amount and
''' number fields are numeric, and hands them to YGPrintJindu.PrintZidingyiShenpibiao for printing.
''' The constructor stores the print settings, user and app settings. Load uses the user and app
''' settings to fill the party-A list. The button uses the print settings.
''' </summary>
Public Class 打印自定义工程款支付审批表
    Private _p241sx As YGPrintSettings.PrintSettings

    Private _gUser As YGCoUserClass.YGCoUser
    Private _gApp As YGAppSettingClass.YGAppSetting

    Public Sub New(p241sx As YGPrintSettings.PrintSettings, gUser As YGCoUserClass.YGCoUser, gApp As YGAppSettingClass.YGAppSetting)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me._p241sx = p241sx
        Me._gUser = gUser
        Me._gApp = gApp
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        ' Checks run in order and stop at the first failure, so the user sees one message at a
        ' time; empty text fails IsNumeric.
        If Not IsNumeric(tbxHTJine.Text) Then
            MsgBox("合同总额必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End If

        ' The settlement amount is checked only when the settled option is chosen; otherwise 0 is
        ' sent in its place.
        If rbtIsJiesuan.Checked Then
            If Not IsNumeric(tbxJieSuanJine.Text) Then
                MsgBox("结算金额必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
                Exit Sub
            End If
        End If

        If Not IsNumeric(tbxBenCiPikuan.Text) Then
            MsgBox("本次批款金额必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End If

        If Not IsNumeric(tbxWanGongChanzhi.Text) Then
            MsgBox("完工产值必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End If

        If Not IsNumeric(tbxLeijiYingfuKuan.Text) Then
            MsgBox("累计应付款必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End If

        If Not IsNumeric(tbxLeijiYifukuan.Text) Then
            MsgBox("累计已付款必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End If

        If Not IsNumeric(tbxPikuanCode.Text) Then
            MsgBox("批款单号必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End If

        If Not IsNumeric(tbxshenpidanCode.Text) Then
            MsgBox("审核单号必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End If

        ' The printer gets the same settings object twice, once in its constructor and once
        ' through PrintSet.
        Dim pr As New YGPrintter.YGPrint.YGPrintJindu(Nothing, Nothing, _p241sx)
        pr.PrintSet = _p241sx
        ' Form numbers pass through CLng, so leading zeros drop and decimals round to even: "007"
        ' prints as "7", "12.5" as "12". Amounts go as typed.
        pr.PrintZidingyiShenpibiao(tbxjiafang.Text, tbxyifang.Text, tbxPJID.Text, tbxWKID.Text, tbxHTcode.Text, tbxLianxiren.Text, CStr(CLng(tbxshenpidanCode.Text)), CStr(CLng(tbxPikuanCode.Text)), tbxType.Text, tbxDate.Value.ToShortDateString, tbxHTJine.Text, rbtIsJiesuan.Checked, CType(IIf(rbtIsJiesuan.Checked, tbxJieSuanJine.Text, 0), String), tbxWanGongChanzhi.Text, tbxLeijiYingfuKuan.Text, tbxLeijiYifukuan.Text, tbxBenCiPikuan.Text, tbxTag.Text, tbxdijicifukuang.Text, CheckBox1.Checked)

    End Sub

    Private Sub 打印自定义工程款支付审批表_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any failure in the query or the filling is swallowed without a message, leaving the list
        ' as far as it got.
        Try
            Dim md As New YGData.MyData(_gApp)
            ' Lists the type-2 units of the current user's company, sorted by name.
            Dim sql As String = "select name from danweiku where type = 2 and coID = " & _gUser.GCoID & " order by name"
            Dim dt As DataTable = md.GetSqlDataByQuick(sql)
            With tbxjiafang
                ' With no rows, the list and its text stay unchanged.
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        .Items.Add(dt.Rows(i).Item(0))
                    Next
                    ' Preselects the first name in sort order.
                    .Text = CStr(dt.Rows(0).Item(0))
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
End Class
