' A printer-setup dialog that lists the installed printers and rebuilds the paper-size list
' whenever a printer is chosen. Picking a paper fills the width and height boxes from that paper's
' size. OK and Save both check that every field is filled or numeric. OK then closes the dialog
' with an OK result, while Save builds a PrintSettings object and hands it to SetPrinter.SavaPtset
' along with the form's Tag.
Imports YGPrintSettings
Imports System.Drawing.Printing
Public Class pSetDialog

    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Dim printer As String
        ' Each installed printer name becomes a choice, and selecting one triggers the paper-list
        ' rebuild in PPrinters_SelectedIndexChanged.
        For Each printer In PrinterSettings.InstalledPrinters
            pPrinters.Items.Add(printer)
        Next


    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        ' Checks run in order and stop at the first failure, so only one message appears and the
        ' dialog stays open; DialogResult is set only once every check passes.
        If pPrinters.Text = "" Then
            MsgBox("打印机不能为空", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf pName.Text = "" Then
            MsgBox("纸张类型不能为空", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pWidth.Text) Then
            MsgBox("纸张宽必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pHeight.Text) Then
            MsgBox("纸张高必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pLeft.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pTop.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pRight.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pBottom.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")

        ElseIf Not IsNumeric(pCut.Text) Then
            MsgBox("切边宽度必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        Else
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PCut_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles pCut.SelectedIndexChanged

    End Sub

    Private Sub PX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles pX.CheckedChanged

    End Sub

    Private Sub PName_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles pName.SelectedIndexChanged
        Try

            ' The paper list's DataSource is cleared while the printer handler rebuilds it, so
            ' this guard skips selection events raised during that rebuild.
            If Not pName.DataSource Is Nothing Then

                Debug.Print(pName.SelectedValue.ToString)
                If pName.SelectedValue.ToString <> "" Then
                    ' The value has the form "width height", built in the printer handler from
                    ' PaperSize values in hundredths of an inch. Split() with no arguments splits
                    ' on whitespace, and dividing by 100 turns 827 into 8.27 before it goes to
                    ' CInch. Any parse or conversion error is swallowed by the Catch, which leaves
                    ' the width and height boxes unchanged.
                    Dim ps As String() = pName.SelectedValue.ToString.Split()
                    Dim p As New SetPrinter

                    Me.pWidth.Text = CInt(p.CInch(ps(0) / 100, True) / 10)
                    Me.pHeight.Text = CInt(p.CInch(ps(1) / 100, True) / 10)
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub PSetDialog_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub Bnt_save_Click(sender As System.Object, e As System.EventArgs) Handles bnt_save.Click
        If pPrinters.Text = "" Then
            MsgBox("打印机不能为空", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf pName.Text = "" Then
            MsgBox("纸张类型不能为空", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pWidth.Text) Then
            MsgBox("纸张宽必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pHeight.Text) Then
            MsgBox("纸张高必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pLeft.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pTop.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pRight.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        ElseIf Not IsNumeric(pBottom.Text) Then
            MsgBox("页边距必须为数值", MsgBoxStyle.OkOnly, "温馨提示")

        ElseIf Not IsNumeric(pCut.Text) Then
            MsgBox("切边宽度必须为数值", MsgBoxStyle.OkOnly, "温馨提示")
        Else
            Dim ptset As New YGPrintSettings.PrintSettings
            ptset.PrintName = pPrinters.Text
            ptset.PName = pName.Text
 
            ' IsNumeric accepts decimals, but CInt rounds them to whole numbers, so "12.6" is
            ' stored as 13.
            ptset.PWidth = CInt(pWidth.Text)
            ptset.PHeight = CInt(pHeight.Text)
            ptset.PTop = CInt(pTop.Text)
            ptset.PBottom = CInt(pBottom.Text)
            ptset.PLeft = CInt(pLeft.Text)
            ptset.PRight = CInt(pRight.Text)
            ptset.PIsCut = chbCut.Checked
            ptset.PLeftRight = CInt(pCut.Text)

            ptset.PXY = pX.Checked
            ptset.Copys = CShort(pCopys.Value)

            Dim p As New SetPrinter
            ' The form's Tag is passed with the settings, so the caller must set Tag before Save
            ' is used.
            p.SavaPtset(Tag, ptset)

        End If
    End Sub

    Private Sub PPrinters_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles pPrinters.SelectedIndexChanged
        ' The current paper text is kept so that after the rebuild, a paper of the same name on
        ' the new printer is selected again.
        Dim ss As String = pName.Text
        pName.DataSource = Nothing

        Dim printer As New PrinterSettings
        printer.PrinterName = pPrinters.Text

        ' The upper bound is Count - 1, so a printer with no paper sizes gives an empty array and
        ' an empty list.
        Dim pkSize(printer.PaperSizes.Count - 1) As PaperSize
        printer.PaperSizes.CopyTo(pkSize, 0)

        Dim dt As New DataTable
        dt.Columns.Add("id")
        dt.Columns.Add("value")
        Dim dr As DataRow
        For ii As Integer = 0 To pkSize.Count - 1
            dr = dt.Rows.Add
            dr(0) = pkSize(ii).PaperName
            ' Width and height are joined with a single space so PName_SelectedIndexChanged can
            ' split them back apart.
            dr(1) = pkSize(ii).Width & " " & pkSize(ii).Height
            Debug.Print(dr(1))
        Next
        pName.DataSource = dt
        pName.DisplayMember = "id"
        pName.ValueMember = "value"

        pName.Text = ss
    End Sub

End Class
