Imports System.Drawing.Printing
Imports FenbeVex
Imports YGAppSettingClass
Imports YGCoUserClass
Imports YGData
Imports YGPrintter
Imports YGPrintter.YGPrint
Imports YGSubs

''' <summary>
''' Main form: a grid of quantity rows, filled by typing or from tab-separated text, whose 数量 column
''' follows its 公式 column; the rows can be printed in chosen columns, exported, or used beside the
''' record forms of the tsbForms menu.
''' </summary>
Public Class ygslgjMain
    ''' <summary>要打印的列(从1起)</summary>
    Private printColumns As List(Of Integer) = Enumerable.Range(1, 13).ToList()
    ''' <summary>程序的设置与登录的用户,启动时建立一次</summary>
    Friend gApp As YGAppSetting
    Friend gUser As YGCoUser

    ''' <summary>由 app.config 建立程序的设置</summary>
    Friend Shared Function AppSetting() As YGAppSetting
        Dim con = ConfigurationManager.ConnectionStrings("YG")
        Return New YGAppSetting With {.GCon = con.ConnectionString, .GProvider = con.ProviderName, .AppPath = GetAppPath(True),
            .GFileStore = IO.Path.Combine(GetAppPath(True), ConfigurationManager.AppSettings("FileStore"))}
    End Function

    ''' <summary>
    ''' Order matters here: the settings must exist before SignInUser can query, and LoadPaper must
    ''' fill pA4hx before ptSets is taken from it.
    ''' </summary>
    Private Sub YgslgjMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MonoPrinting.Patches.Apply()
        gApp = AppSetting()
        gUser = SignInUser(gApp, CInt(ConfigurationManager.AppSettings("UserID")))
        ' 表格的列即打印对话框所列的列
        Using dlg As New Dialog1(New List(Of Integer))
            ' Dialog1 is built only to read its item list, so grid column k-1 is the dialog's item
            ' k-1, which SheetDocument relies on when it maps 1-based column numbers back to the
            ' grid.
            For Each item As String In dlg.CheckedListBox2.Items
                DataGridView1.Columns.Add(item, item)
            Next
        End Using
        ' 页面设置库不存在时先建立,保存为默认才有处可写
        If Not IO.File.Exists(GetAppPath(True) & "bin\PrintSet.xml") Then
            IO.Directory.CreateDirectory(GetAppPath(True) & "bin")
            NewPtset()
        End If
        LoadPaper()
        ' ptSets is taken again at each Load from what LoadPaper read, so a default saved by an
        ' earlier form comes back in a new one.
        ptSets = pA4hx
        AddPrintForms()
    End Sub

    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        ' Writing 数量 below raises this event again, but for a column not named 公式, so the handler
        ' returns here instead of recursing.
        If e.RowIndex < 0 OrElse DataGridView1.Columns(e.ColumnIndex).Name <> "公式" Then Return
        ' For 2*3[长], DeleteBeiZhu leaves 2*3 and GsZhi gives 6; the unbalanced 2*(3 gives (公式错误).
        Dim row = DataGridView1.Rows(e.RowIndex)
        ' 正在编辑的新行其值尚未写入Value,故取编辑后的文字
        row.Cells("数量").Value = GsZhi(DeleteBeiZhu(row.Cells("公式").EditedFormattedValue))
    End Sub

    Private Sub TsbOpen_Click(sender As Object, e As EventArgs) Handles tsbOpen.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then OpenTextFile(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' 一行一条记录,各字段以Tab分隔,按表格的列序
    ''' </summary>
    Friend Sub OpenTextFile(fileName As String)
        ' Lines split on both CRLF and LF, and empty entries are dropped, so blank lines add no
        ' rows; new rows go after those already in the grid, with fields filling columns from the
        ' left.
        For Each line In ReadFile(fileName).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            DataGridView1.Rows.Add(line.Split(vbTab))
        Next
    End Sub

    Private Sub TsbPageSet_Click(sender As Object, e As EventArgs) Handles tsbPageSet.Click
        ' Opens the page setup for ptSets under the name pA4hx, the same entry Load takes ptSets
        ' from.
        SetPtSettings(ptSets, "pA4hx")
    End Sub

    Private Sub TsbPrint_Click(sender As Object, e As EventArgs) Handles tsbPrint.Click
        Using dlg As New Dialog1(printColumns)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' CheckedIndices are 0-based; adding 1 gives the column numbers SheetDocument takes,
            ' so checking items 4 and 10 gives {5, 11}.
            printColumns = dlg.CheckedListBox2.CheckedIndices.Cast(Of Integer).Select(Function(i) i + 1).ToList()
            Dim mp As New MyPrinter With {.ptSet = ptSets}
            ' The dialog refuses a non-numeric height before it closes with OK, so CDbl receives a
            ' number here.
            mp.LoadDoc(SheetDocument(printColumns, CDbl(dlg.TextBox1.Text)))
            mp.Tsb3.Text = mp.PrintPreviewControl1.StartPage + 1
            ' mp is shown modeless and owned by the form; Using disposes only the dialog, and mp
            ' stays open.
            mp.Show(Me)
        End Using
    End Sub

    ''' <summary>
    ''' 按页面设置ptSets打印表格中所选的列,行高单位为mm
    ''' </summary>
    Friend Function SheetDocument(columns As List(Of Integer), rowHeight As Double) As PrintDocument
        Dim doc As New PrintDocument
        doc.PrinterSettings.PrinterName = ptSets.PrintName
        doc.PrinterSettings.Copies = ptSets.Copys
        With doc.DefaultPageSettings
            ' PaperSize measures in hundredths of an inch, so each mm value goes through CInch(…,
            ' False) first, as do all the distances drawn below.
            .PaperSize = New PaperSize(ptSets.PName, CInt(CInch(ptSets.PWidth, False)), CInt(CInch(ptSets.PHeight, False)))
            ' The margins are zero here; the ptSets margins are applied while drawing instead,
            ' through left, y, bottom and the width scale.
            .Margins = New Margins(0, 0, 0, 0)
            .Landscape = ptSets.PXY
        End With
        ' The row list is a snapshot taken now, without the placeholder new row; rows added later
        ' are not printed by this document.
        Dim rows = DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
        Dim cols = columns.Select(Function(c) DataGridView1.Columns(c - 1)).ToList()
        Dim nextRow As Integer
        ' nextRow is shared by the PrintPage calls of one print run and is reset at each start, so
        ' printing the same document again begins at the first row.
        AddHandler doc.BeginPrint, Sub() nextRow = 0
        AddHandler doc.PrintPage,
            Sub(s, e)
                Dim h = CSng(CInch(rowHeight, False))
                Dim left = CSng(CInch(ptSets.PLeft, False))
                Dim y = CSng(CInch(ptSets.PTop, False))
                Dim bottom = e.MarginBounds.Height - CSng(CInch(ptSets.PBottom, False))
                ' Column widths are stretched to fill the space between the side margins: with
                ' 1000 units free and two 100-pixel columns, the factor is 5 and each cell is 500
                ' wide.
                Dim scale = (e.MarginBounds.Width - left - CSng(CInch(ptSets.PRight, False))) / cols.Sum(Function(c) c.Width)
                Dim fmt As New StringFormat With {.Alignment = StringAlignment.Center}
                Dim textTop = (h - DataGridView1.Font.GetHeight(e.Graphics)) / 2
                Dim drawRow =
                    Sub(texts As IEnumerable(Of String))
                        Dim x = left
                        For Each c In cols.Zip(texts, Function(col, text) New With {.w = col.Width * scale, text})
                            e.Graphics.DrawRectangle(Pens.Black, x, y, c.w, h)
                            e.Graphics.DrawString(c.text, DataGridView1.Font, Brushes.Black, x + c.w / 2, y + textTop, fmt)
                            x += c.w
                        Next
                        y += h
                    End Sub
                ' The header row is drawn at the top of every page.
                drawRow(cols.Select(Function(c) c.HeaderText))
                ' A row is drawn only if its whole height fits above bottom: with y at 50, h at 30
                ' and bottom at 800, rows start at 50, 80 and so on, and the last one fits at 770.
                Do While nextRow < rows.Count AndAlso y + h <= bottom
                    drawRow(cols.Select(Function(c) CStr(rows(nextRow).Cells(c.Index).FormattedValue)))
                    nextRow += 1
                Loop
                ' Another page is requested while rows remain; the next call continues from
                ' nextRow.
                e.HasMorePages = nextRow < rows.Count
            End Sub
        Return doc
    End Function

    Private Sub TsbExcel_Click(sender As Object, e As EventArgs) Handles tsbExcel.Click
        Dim sheet As New PrintToSheet
        ' The form's caption is passed as the sheet title.
        sheet.DouChuByGrid(DataGridView1, sheet.GetExcelApp(True), Text)
    End Sub

    Private Sub TsbText_Click(sender As Object, e As EventArgs) Handles tsbText.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then Call New PrintToSheet().GridToExcelNoFormat(DataGridView1, SaveFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' 打印表单菜单,一项一种表单:问记录的id,以程序的 gApp、gUser 建立其打印类,设好它所用的页面后画出并预览
    ''' </summary>
    Private Sub AddPrintForms()
        ' 表单都按A4竖向的页面设置画出
        Dim byId As New List(Of (Text As String, Print As Action(Of Integer))) From {
            ("立项申请", Sub(id) Call New YGPrintLixiangClass(gApp, gUser) With {.PrintSet = pA4sx}.PrintLixiiangShenqing(id)),
            ("保修合格证明", Sub(id) Call New YGPrintBaoxiuqi(gApp, gUser) With {.PrintSet = pA4sx}.PrintBaoxiuHegeshu(id)),
            ("保修管理报告", Sub(id) Call New YGPrintBaoxiuqi(gApp, gUser) With {.PrintSet = pA4sx}.PrintBaoxiuGuanliBaogao(id)),
            ("竣工质量验收", Sub(id) Call New YGPrintBaoxiuqi(gApp, gUser) With {.PrintSet = pA4sx}.PrintZhiliangHegeZhengming(id)),
            ("质量验收", Sub(id) Call New YGPrintBaoxiuqi(gApp, gUser) With {.PrintSet = pA4sx}.PrintZhiliangYanshou(id)),
            ("结算审批表", Sub(id) Call New YGPrintJiesuan(gApp, gUser) With {.PrintSet = pA4sx}.PrintJiesuanShenpibiao(id, 0)),
            ("结算审批表(内容)", Sub(id) Call New YGPrintJiesuan(gApp, gUser) With {.PrintSet = pA4sx}.PrintJiesuanShenpibiao(id, 1)),
            ("结算审批表(简表)", Sub(id) Call New YGPrintJiesuan(gApp, gUser) With {.PrintSet = pA4sx}.PrintJiesuanShenpibiao(id, 2)),
            ("结算书", Sub(id) Call New YGPrintJiesuan(gApp, gUser) With {.PrintSet = pA4sx}.PrintJiesuanXieyi(id)),
            ("进度款申请表", Sub(id) Call New YGPrintJindu(gApp, gUser, pA4hx) With {.PrintSet = pA4sx}.PrintShenqingbiao(id)),
            ("工程款支付审批表", Sub(id) Call New YGPrintJindu(gApp, gUser, pA4hx) With {.PrintSet = pA4sx}.PrintShenpibiao(id)),
            ("资金计划", Sub(id) Call New YGPrintJindu(gApp, gUser, pA4hx).PrintZijinjihua(WorkChart(id))),
            ("扣款通知单", Sub(id) Call New YGPrintKoukuan(gApp, gUser) With {.PrintSet = pA4sx}.PrintKoukuandan(id)),
            ("签证申请单", Sub(id) Call New YGPrintQianzhengdan(gApp, gUser) With {.PrintSet = pA4sx}.PrintQianzhengShenqing(id)),
            ("签证审批单", Sub(id) Call New YGPrintQianzhengdan(gApp, gUser) With {.PrintSet = pA4sx}.PrintQianzhengDan(id)),
            ("流程审批单", Sub(id) Call New YGPrintShenpiliucheng(gApp, gUser, Now) With {.PrintSet = pA4sx}.PrintShenpiBaogao(id)),
            ("维修申请表", Sub(id) Call New YGPrintWeixiu(gApp, gUser) With {.PrintSet = pA4sx}.PrintWeixiuShenqingbiao(id)),
            ("维修支付申请表", Sub(id) Call New YGPrintWeixiu(gApp, gUser) With {.PrintSet = pA4sx}.PrintWeixiuZhifuShenqingbiao(id)),
            ("保修申请表", Sub(id) Call New YGPrintWeixiu(gApp, gUser) With {.PrintSet = pA4sx}.PrintToushuDan(id)),
            ("投诉处置表", Sub(id) Call New YGPrintWeixiu(gApp, gUser) With {.PrintSet = pA4sx}.PrintToushuChuzhiDan(id)),
            ("预算书封面", Sub(id) Call New YGPrintYusuan(gApp, gUser) With {.PrintSet = pA4sx}.PrintYusuanFengmian(id, True)),
            ("报价书封面", Sub(id) Call New YGPrintYusuan(gApp, gUser) With {.PrintSet = pA4sx}.PrintYusuanFengmian(id, False))}
        ' Each item reads gApp, gUser and the page settings only when it is clicked, and each
        ' click builds a new print object.
        For Each form In byId
            tsbForms.DropDownItems.Add(form.Text, Nothing,
                Sub()
                    Dim id = New YGSub(gApp, gUser).InputText("", form.Text & ":记录的id")
                    ' Cancelled or non-numeric input prints nothing; CInt rounds a decimal id, so
                    ' 12 prints record 12 and 1.5 prints record 2.
                    If IsNumeric(id) Then form.Print(CInt(id))
                End Sub)
        Next
        tsbForms.DropDownItems.Add("开工令", Nothing,
            Sub()
                Dim ask = New YGSub(gApp, gUser)
                ' Arguments are evaluated left to right, so the four prompts appear in the order
                ' 乙方, 开工令内容, 编号, 甲方.
                Call New YGPrintBaoxiuqi(gApp, gUser) With {.PrintSet = pA4sx}.PrintPrintKaiGongLing(ask.InputText("", "乙方"), ask.InputText("", "开工令内容"), ask.InputText("", "编号"), ask.InputText("", "甲方"))
            End Sub)
        ' This item uses p241sx and passes Nothing rather than a record id.
        tsbForms.DropDownItems.Add("自定义工程款支付审批表", Nothing, Sub() Call New YGzidingyishenpikuang(p241sx, gUser, gApp).DayinZidingyiShenpikuan(Nothing))
    End Sub

    ''' <summary>工程 wkid 各项金额的柱状图</summary>
    Friend Function WorkChart(wkid As Integer) As DataVisualization.Charting.Chart
        Dim chart As New DataVisualization.Charting.Chart With {.Size = New Size(800, 480)}
        chart.ChartAreas.Add(New DataVisualization.Charting.ChartArea)
        Dim series = chart.Series.Add("金额")
        Dim dt = New MyData(gApp).GetSqlDataByQuick("select 合同总额, 完工产值, 应付进度款, 批款金额, 付款总额 from work where id = @p0", wkid)
        ' The chart gets one bar per selected column, in query order and named by the column; a
        ' failed query or an unknown wkid returns the chart with no points.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each col As DataColumn In dt.Columns
                series.Points.AddXY(col.ColumnName, dt.Rows(0)(col))
            Next
        End If
        Return chart
    End Function
End Class
