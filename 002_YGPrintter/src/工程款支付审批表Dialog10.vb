''' <summary>
''' Dialog that collects the eight money amounts for a project payment approval form and only lets
''' the user confirm once every amount is numeric. The OK handler checks the fields in a fixed
''' order, and the first failure shows a message, moves focus to that box and leaves the dialog
''' open. Cancel closes it without checking anything.
''' </summary>
Friend Class 工程款支付审批表Dialog10

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' IsNumeric returns False for blank text, so any empty amount box also blocks OK.
        If Not IsNumeric(tbxHeTongZongE.Text) Then
            MsgBox("合同金额必须为数值")
            tbxHeTongZongE.Focus()
            Exit Sub
        End If
        If Not IsNumeric(tbxJieSuanJine.Text) Then
            MsgBox("结算金额必须为数值")
            tbxJieSuanJine.Focus()
            Exit Sub
        End If
        If Not IsNumeric(tbxZhibaojin.Text) Then
            MsgBox("质保金额必须为数值")
            tbxZhibaojin.Focus()
            Exit Sub
        End If
        If Not IsNumeric(tbxWanGongChanzhi.Text) Then
            MsgBox("完工产值金额必须为数值")
            tbxWanGongChanzhi.Focus()
            Exit Sub
        End If
        If Not IsNumeric(tbxLeijiYingfuKuan.Text) Then
            MsgBox("累计应付款金额必须为数值")
            tbxLeijiYingfuKuan.Focus()
            Exit Sub
        End If
        If Not IsNumeric(tbxLeijiYifukuan.Text) Then
            MsgBox("已付款金额必须为数值")
            tbxLeijiYifukuan.Focus()
            Exit Sub
        End If
        If Not IsNumeric(tbxLeijiPiKuan.Text) Then
            MsgBox("已付工程款金额必须为数值")
            tbxLeijiPiKuan.Focus()
            Exit Sub
        End If
        If Not IsNumeric(tbxBenCiPikuan.Text) Then
            MsgBox("本次金额必须为数值")
            tbxBenCiPikuan.Focus()
            Exit Sub
        End If
        ' This line is reached only after all eight checks pass, so a caller that sees OK from
        ' ShowDialog can convert every field to a number.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel skips validation, so the fields may still hold non-numeric text.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub


    Private Sub 工程款支付审批表Dialog10_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
