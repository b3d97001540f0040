Imports System.Drawing.Printing
Imports FenbeVex
Imports YGAppSettingClass
Imports YGCoUserClass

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

    Private Sub YgslgjMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gApp = AppSetting()
        gUser = SignInUser(gApp, CInt(ConfigurationManager.AppSettings("UserID")))
        ' 表格的列即打印对话框所列的列
        Using dlg As New Dialog1(New List(Of Integer))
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
        ptSets = pA4hx
    End Sub

    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If e.RowIndex < 0 OrElse DataGridView1.Columns(e.ColumnIndex).Name <> "公式" Then Return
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
        For Each line In ReadFile(fileName).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            DataGridView1.Rows.Add(line.Split(vbTab))
        Next
    End Sub

    Private Sub TsbPageSet_Click(sender As Object, e As EventArgs) Handles tsbPageSet.Click
        SetPtSettings(ptSets, "pA4hx")
    End Sub

    Private Sub TsbPrint_Click(sender As Object, e As EventArgs) Handles tsbPrint.Click
        Using dlg As New Dialog1(printColumns)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            printColumns = dlg.CheckedListBox2.CheckedIndices.Cast(Of Integer).Select(Function(i) i + 1).ToList()
            Dim mp As New MyPrinter With {.ptSet = ptSets}
            mp.LoadDoc(SheetDocument(printColumns, CDbl(dlg.TextBox1.Text)))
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
            .PaperSize = New PaperSize(ptSets.PName, CInt(CInch(ptSets.PWidth, False)), CInt(CInch(ptSets.PHeight, False)))
            .Margins = New Margins(0, 0, 0, 0)
            .Landscape = ptSets.PXY
        End With
        Dim rows = DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
        Dim cols = columns.Select(Function(c) DataGridView1.Columns(c - 1)).ToList()
        Dim nextRow As Integer
        AddHandler doc.BeginPrint, Sub() nextRow = 0
        AddHandler doc.PrintPage,
            Sub(s, e)
                Dim h = CSng(CInch(rowHeight, False))
                Dim left = CSng(CInch(ptSets.PLeft, False))
                Dim y = CSng(CInch(ptSets.PTop, False))
                Dim bottom = e.MarginBounds.Height - CSng(CInch(ptSets.PBottom, False))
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
                drawRow(cols.Select(Function(c) c.HeaderText))
                Do While nextRow < rows.Count AndAlso y + h <= bottom
                    drawRow(cols.Select(Function(c) CStr(rows(nextRow).Cells(c.Index).FormattedValue)))
                    nextRow += 1
                Loop
                e.HasMorePages = nextRow < rows.Count
            End Sub
        Return doc
    End Function

    Private Sub TsbExcel_Click(sender As Object, e As EventArgs) Handles tsbExcel.Click
        Dim sheet As New PrintToSheet
        sheet.DouChuByGrid(DataGridView1, sheet.GetExcelApp(True), Text)
    End Sub

    Private Sub TsbText_Click(sender As Object, e As EventArgs) Handles tsbText.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then Call New PrintToSheet().GridToExcelNoFormat(DataGridView1, SaveFileDialog1.FileName)
    End Sub
End Class
