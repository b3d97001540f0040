Imports System.Drawing.Printing
Imports System.Text
Imports FenbeVex
Imports MeldelixAddProject

''' <summary>
''' Tests that printing, preview, Excel export and text export reproduce the grid's rows and chosen
''' columns.
''' </summary>
Public Class PrintExportTests

    Private Shared Function SheetWithRows(f As ygslgjMain, count As Integer) As DataGridView
        f.Show()
        ' Rows are appended after any already there; adding them raises CellValueChanged, so 数量 is
        ' filled from 公式, with 2*1 giving 2.
        For i = 1 To count
            f.DataGridView1.Rows.Add("甲" & i, "", "一层", "柱", "Z" & i, "混凝土", "C30", "m3", "2*" & i)
        Next
        Return f.DataGridView1
    End Function

    Private Shared Function PageCount(doc As PrintDocument) As Integer
        ' PreviewPrintController renders pages to images without a printer, so the number of
        ' images is the page count.
        Dim preview As New PreviewPrintController
        doc.PrintController = preview
        doc.Print()
        Return preview.GetPreviewPageInfo().Length
    End Function

    ''' <summary>表头行上缘下方所穿过的竖线数</summary>
    Private Shared Function CellBorders(page As PreviewPageInfo) As Integer
        Dim img = DirectCast(page.Image, Bitmap)
        ' This samples a pixel row 3 units below the top margin, inside the header row, converted
        ' from page units to image pixels by the ratio of image height to page height.
        Dim y = CInt((PrintModule.CInch(PrintModule.ptSets.PTop, False) + 3) * img.Height / page.PhysicalSize.Height)
        Dim dark = Enumerable.Range(0, img.Width).Select(Function(x) img.GetPixel(x, y).GetBrightness() < 0.5).ToList()
        ' Counts light-to-dark transitions along that row; n columns give n + 1 vertical borders.
        Return Enumerable.Range(1, img.Width - 1).Count(Function(x) dark(x) AndAlso Not dark(x - 1))
    End Function

    <Test>
    Public Sub PrintButtonShowsCheckedColumnsInPreview()
        Using f As New ygslgjMain
            SheetWithRows(f, 2)
            Dim texts = Answering(Sub() f.tsbPrint.PerformClick(),
                Sub(d)
                    Dim dlg = DirectCast(d, Dialog1)
                    For i = 0 To 12
                        ' Items 4 and 10 become columns 5 and 11, which are 编号 and 数量.
                        dlg.CheckedListBox2.SetItemChecked(i, i = 4 OrElse i = 10)
                    Next
                    dlg.TextBox1.Text = "高"
                    ' A non-numeric row height is refused with a message, and the dialog stays
                    ' open.
                    Assert.That(Answering(Sub() dlg.OK_Button.PerformClick()), [Is].EqualTo({"请输入数值"}))
                    dlg.TextBox1.Text = "8"
                    dlg.OK_Button.PerformClick()
                End Sub)
            Dim mp = Application.OpenForms.OfType(Of MyPrinter).Single()
            Dim doc = mp.PrintPreviewControl1.Document
            Assert.That(doc.DefaultPageSettings.Landscape, [Is].EqualTo(PrintModule.ptSets.PXY))
            Dim preview As New PreviewPrintController
            doc.PrintController = preview
            doc.Print()
            Assert.That(preview.GetPreviewPageInfo().Length, [Is].EqualTo(1))
            Dim page = preview.GetPreviewPageInfo()(0)
            Assert.That(page.PhysicalSize.Width, [Is].GreaterThan(page.PhysicalSize.Height), "the landscape default")
            ' Three borders mean that exactly the two checked columns were drawn.
            Assert.That(CellBorders(page), [Is].EqualTo(3), "two columns")
            ' There is one page, so the page list holds only 1 and shows it.
            Assert.That(mp.Tsb3.Items.Cast(Of Object), [Is].EqualTo({1}))
            Assert.That(mp.Tsb3.Text, [Is].EqualTo("1"))
            mp.Close()
        End Using
    End Sub

    <Test>
    Public Sub RowsPastOnePageGoOnASecondPage()
        Using f As New ygslgjMain
            SheetWithRows(f, 2)
            Assert.That(PageCount(f.SheetDocument({5, 11}.ToList(), 8)), [Is].EqualTo(1))
            SheetWithRows(f, 28)
            Dim doc = f.SheetDocument({5, 11}.ToList(), 8)
            ' With 2 + 28 = 30 rows of 8 mm, the rows overflow onto a second page.
            Assert.That(PageCount(doc), [Is].EqualTo(2))
            Assert.That(PageCount(doc), [Is].EqualTo(2), "a second render starts again from the first row")
        End Using
    End Sub

    <Test>
    Public Sub PreviewPrintsToThePrinter()
        Using f As New ygslgjMain
            SheetWithRows(f, 2)
            Dim mp As New MyPrinter With {.ptSet = PrintModule.ptSets}
            Dim doc = f.SheetDocument({1, 2}.ToList(), 8)
            Dim previews As New List(Of Boolean)
            ' Records, for each drawn page, whether it was drawn for preview.
            AddHandler doc.PrintPage, Sub() previews.Add(doc.PrintController.IsPreview)
            mp.LoadDoc(doc)
            mp.Show()
            mp.PrintPreviewControl1.Refresh()
            Assert.That(previews, [Is].EqualTo({True}), "the preview is drawn")
            ' ToolStripButton2 prints without any message box, adding one non-preview page after
            ' the preview's one.
            Assert.That(Answering(Sub() mp.ToolStripButton2.PerformClick()), [Is].Empty)
            Assert.That(previews, [Is].EqualTo({True, False}), "开始打印 prints, not previews again")
            mp.PrintPreviewControl1.Refresh()
            mp.Close()
        End Using
    End Sub

    <Test>
    Public Sub ExcelExportReachesTheSpreadsheet()
        File.Delete(ExcelStandIn.Application.TextFile)
        Using f As New ygslgjMain
            SheetWithRows(f, 2)
            ' The export is written into the text file of ExcelStandIn.Application; the header row
            ' is element 3 of the lines read and the first data row is element 4.
            f.tsbExcel.PerformClick()
            Dim lines = File.ReadAllLines(ExcelStandIn.Application.TextFile)
            Assert.That(lines(3).Split(vbTab)(0), [Is].EqualTo("文字1"))
            ' Element 9, 系数, is empty, and element 10, 数量, holds the computed 2.
            Assert.That(lines(4).Split(vbTab).Take(11), [Is].EqualTo({"甲1", "", "一层", "柱", "Z1", "混凝土", "C30", "m3", "2*1", "", "2"}))
            Assert.That(lines(5).Split(vbTab)(4), [Is].EqualTo("Z2"))
        End Using
        Dim xl As New ExcelStandIn.Application
        Using f As New ygslgjMain
            Dim g = SheetWithRows(f, 2)
            g.Columns(1).Visible = False
            g.Rows(0).Visible = False
            Call New PrintToSheet().DouChuByGrid(g, xl, "工程量", 左下标题1:="制表", Align:="0,2")
        End Using
        Dim sheet = xl.Workbooks(0).Worksheets(0)
        ' The title is in row 1, the headers in row 3, the one visible grid row in row 4 and the
        ' footer in row 6; hiding 文字2 shifts 楼层 into column 2.
        Assert.That(sheet.Cells(1, 1).Value, [Is].EqualTo("工程量"))
        Assert.That(sheet.Cells(6, 1).Value, [Is].EqualTo("制表"), "the footer under the rows written")
        Assert.That(sheet.Cells(3, 2).Value, [Is].EqualTo("楼层"), "hidden column left out")
        Assert.That(sheet.Cells(4, 2).Value, [Is].EqualTo("一层"))
        Assert.That(sheet.Columns(2).HorizontalAlignment, [Is].EqualTo(-4152))
        Assert.That(sheet.PageSetup.Orientation, [Is].EqualTo(2))
        ' Twelve of the 13 columns are visible, so the print area and the merged title end at
        ' column L, and the print area ends at row 7.
        Assert.That(sheet.PageSetup.PrintArea, [Is].EqualTo("$A$1:$L$7"))
        Assert.That(sheet.Merged, Does.Contain("$A$1:$L$1"))
    End Sub

    <Test>
    Public Sub TextExportMatchesTheSheet()
        Dim file = Path.GetTempFileName()
        Using f As New ygslgjMain
            Dim g = SheetWithRows(f, 2)
            ' A tab inside a cell must not split the field; the export writes it as a space.
            g.Rows(0).Cells(1).Value = "a" & vbTab & "b"
            Assert.That(New PrintToSheet().GridToExcelNoFormat(g, file), [Is].True)
        End Using
        ' The export is read back as UTF-16 (Encoding.Unicode).
        Dim lines = IO.File.ReadAllLines(file, Encoding.Unicode)
        Assert.That(lines(0), Does.StartWith("文字1" & vbTab & "文字2" & vbTab & "楼层"))
        ' The empty 系数 cell is written as a single space.
        Assert.That(lines(1).Split(vbTab).Take(11), [Is].EqualTo({"甲1", "a b", "一层", "柱", "Z1", "混凝土", "C30", "m3", "2*1", " ", "2"}))
        Assert.That(lines(2).Split(vbTab)(0), [Is].EqualTo("甲2"))
    End Sub

    <Test>
    Public Sub DraggingThePreviewScrollsIt()
        Using f As New ygslgjMain
            SheetWithRows(f, 2)
            Dim mp As New MyPrinter With {.ptSet = PrintModule.ptSets}
            mp.LoadDoc(f.SheetDocument({1, 2}.ToList(), 8))
            mp.Show()
            Dim preview = mp.PrintPreviewControl1
            ' Zoom 4 makes the page larger than the control, so both scroll bars are active.
            preview.Zoom = 4
            Application.DoEvents()
            ' hbar and vbar are private fields of PrintPreviewControl, so they are read by
            ' reflection.
            Dim bar = Function(name As String) DirectCast(GetType(PrintPreviewControl).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(preview), ScrollBar)
            bar("hbar").Value = 100
            bar("vbar").Value = 50
            ' Calls the protected mouse handlers directly, the way a real drag would.
            Dim mouse = Sub(name As String, x As Integer, y As Integer) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(preview, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
            mouse("OnMouseDown", 300, 200)
            mouse("OnMouseMove", 260, 170)
            mouse("OnMouseUp", 260, 170)
            ' The drag moved the mouse by (-40, -30); the view follows the hand, so the bars move
            ' by +40 and +30: from 100 to 140 and from 50 to 80.
            Assert.That(bar("hbar").Value, [Is].EqualTo(140))
            Assert.That(bar("vbar").Value, [Is].EqualTo(80))
            mp.Close()
        End Using
    End Sub
End Class
