' Builds and previews two one-page printed forms for one record of the 签证申报 table: an application
' form and an approval form. The PrintSet property must be assigned first, because it creates the
' PrintDocument and picks the paper, copies and orientation. Each public print method then stores
' the record id and computes the page size and the four content margins into shared fields. It
' attaches its own PrintPage handler, shows the MyPrinter preview modally, and detaches the
' handler when the preview closes. Each handler reads the record and its related project,
' contractor and contract rows from the database. It draws the form top to bottom with a running
' vertical cursor, and any error is reported in a message box.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports YGPrintSettings
Imports YGAppSettingClass
Imports YGCoUserClass
Imports YGData
Namespace YGPrint
''' <summary>
''' One instance keeps one PrintDocument plus the page geometry that the entry methods write and the
''' PrintPage handlers read. Calling order matters: PrintSet, then PrintQianzhengShenqing or
''' PrintQianzhengDan, which fill the geometry before the preview renders.
''' </summary>
Public Class YGPrintQianzhengdan
    ''' <summary>
    ''' Pleft, Ptop, Pright and Pbottom are distances in from the page edges, in the same units as
    ''' Pwidth and Pheigh. Each is the larger of the configured margin and the printer's
    ''' printable-area offset plus the 10-unit document margin.
    ''' </summary>
    Private Pleft As Integer
    Private Ptop As Integer
    Private Pright As Integer
    Private Pbottom As Integer
    ''' <summary>
    ''' Pwidth and Pheigh are the page size already swapped for landscape, so the drawing code can
    ''' always treat Pwidth as horizontal. Pheigh is the page height.
    ''' </summary>
    Private Pwidth As Integer
    Private Pheigh As Integer
    ''' <summary>
    ''' Record id for the handler; every time a handler runs it queries the 签证申报 row with this id
    ''' again.
    ''' </summary>
    Private _qzid As Integer
    ''' <summary>
    ''' Replaced each time PrintSet is assigned; handlers are attached per print call rather than
    ''' once here.
    ''' </summary>
    Private PrintDoc As Printing.PrintDocument
    Private _PrintSet As PrintSettings
    ''' <summary>
    ''' Passed to every MyData instance and to 读取审批人; gUser also supplies the heading text GCoText.
    ''' </summary>
    Private gApp As YGAppSetting
    Private gUser As YGCoUser

    Public Sub New(ByVal _gApp As YGAppSetting, ByVal _gUser As YGCoUser)
        gApp = _gApp
        gUser = _gUser
        Geshihua = YGCoUser.GeShiHua
    End Sub

    ''' <summary>
    ''' Assigning this builds a fresh PrintDocument from the settings object; reading it just
    ''' returns the stored object. Both print methods dereference PrintDoc and _PrintSet, so this
    ''' must be set before either is called.
    ''' </summary>
    Public Property PrintSet() As PrintSettings
        Get
            Return _PrintSet
        End Get
        Set(ByVal value As PrintSettings)
            _PrintSet = value
            ' A new document each time means any handler attached to a previous document no longer
            ' fires for prints started after this assignment.
            PrintDoc = New Printing.PrintDocument()
            PrintDoc.DocumentName = "工程款审批表"
            PrintDoc.OriginAtMargins = False
            ' The printer is chosen by name, and pgset starts from that printer's defaults, so the
            ' PrintableArea used later comes from this printer.
            Dim pts As New Printing.PrinterSettings()
            pts.PrinterName = _PrintSet.PrintName
            Dim pgset As PageSettings = pts.DefaultPageSettings
            Dim dy As Boolean = False
            Dim iX As Integer = 0
            Dim pz1 As PaperSize
            ' Copying the collection into an array keeps the loop index aligned with
            ' PaperSizes.Item(iX) used after the loop.
            Dim PZArr(pts.PaperSizes.Count - 1) As PaperSize
            pts.PaperSizes.CopyTo(PZArr, 0)
            With pts
                ' Exact string comparison against the configured paper name; the first match wins
                ' and iX stays at its index.
                For iX = 0 To PZArr.Count - 1
                    pz1 = PZArr(iX)
                    If pz1.PaperName = _PrintSet.PName Then
                        dy = True
                        Exit For
                    End If
                Next
                ' Example: if the printer lists a paper whose PaperName equals PName at index 3,
                ' that entry is used. Otherwise a custom size is built, and iX, now past the end,
                ' is never read.
                If dy Then
                    pgset.PaperSize = pts.PaperSizes.Item(iX)
                Else
                    ' Custom paper built from the configured name and dimensions. PaperSize is
                    ' measured in hundredths of an inch, so CInch(…, False) is passed in that
                    ' unit. Width and height are given unrotated; orientation comes from Landscape
                    ' below.
                    pgset.PaperSize = New Printing.PaperSize(_PrintSet.PName, CInch(_PrintSet.PWidth, False), CInch(_PrintSet.PHeight, False))
                End If
                ''打印份数
                .Copies = _PrintSet.Copys
            End With
            ' Diagnostic output only, compared with the width printed after the settings are
            ' assigned to the document.
            Debug.Print("指定纸型后纸张宽度" & CStr(pgset.PaperSize.Width))
            With pgset
                ' Margins of 10 hundredths of an inch on each side; the print methods add these to
                ' the printable-area offsets when deriving the content margins.
                .Margins = New Margins(10, 10, 10, 10)
                ' PXY drives both the landscape flag here and the width/height swap in the print
                ' methods, so the two stay consistent.
                .Landscape = _PrintSet.PXY
            End With
            ' The document receives both the printer settings and the adjusted page settings that
            ' the print methods read back through DefaultPageSettings.
            PrintDoc.PrinterSettings = pts
            PrintDoc.DefaultPageSettings = pgset
            Debug.Print("赋值给文档后纸张宽度" & CStr(PrintDoc.DefaultPageSettings.PaperSize.Width))
        End Set
    End Property
    ''' <summary>
    ''' Shows a preview of the application form for record qzid. The handler is attached, page
    ''' geometry is computed, the modal preview is shown, and the handler is detached after the
    ''' dialog closes.
    ''' </summary>
    Public Sub PrintQianzhengShenqing(ByVal qzid As Integer)
        Try
            ' The id must be stored before the preview renders, because the handler reads it from
            ' this field.
            _qzid = qzid
            ' Detached again after ShowDialog. Without that, a second call would add a second
            ' handler and the page would be drawn twice on top of itself.
            AddHandler PrintDoc.PrintPage, AddressOf PrintQianzhengShenqing_PrintPage
            ' Reads the page settings prepared by the PrintSet setter. If PrintSet was never
            ' assigned, PrintDoc is Nothing, and the exception is reported by the Catch below.
            Dim pgset As PageSettings = PrintDoc.DefaultPageSettings
            Dim pView As MyPrinter
            ''页面宽度，长度
            If _PrintSet.PXY = True Then
                Pwidth = CInch(_PrintSet.PHeight, False)
                Pheigh = CInch(_PrintSet.PWidth, False)
            Else
                Pwidth = CInch(_PrintSet.PWidth, False)
                Pheigh = CInch(_PrintSet.PHeight, False)
            End If

            ''左、上、右、下
            ''printable area
            If _PrintSet.PIsCut Then
                ' Example: configured left converts to 30, PrintableArea.Left is 12, plus margin
                ' 10 gives 22, so Pleft is 30. If the configured value were 15, Pleft would be 22.
                Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), pgset.PrintableArea.Left + pgset.Margins.Left)
                Ptop = Math.Max(CInch(_PrintSet.PTop, False), pgset.PrintableArea.Top + pgset.Margins.Top)
                ' The right-hand limit is the distance from the printable area's right edge to the
                ' page edge, plus the margin. For example, Pwidth 827, PrintableArea.Right 811 and
                ' margin 10 give 26; a configured value that converts to 20 therefore yields
                ' Pright 26.
                Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - pgset.PrintableArea.Right + pgset.Margins.Right)
                ' Same rule vertically: the bottom margin is at least the gap below the printable
                ' area plus the 10-unit margin.
                Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - pgset.PrintableArea.Bottom + pgset.Margins.Bottom)
            Else
                Pleft = Math.Max(CInch(_PrintSet.PLeft, False), pgset.PrintableArea.Left + pgset.Margins.Left)
                Ptop = Math.Max(CInch(_PrintSet.PTop, False), pgset.PrintableArea.Top + pgset.Margins.Top)
                Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - pgset.PrintableArea.Right + pgset.Margins.Right)
                Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - pgset.PrintableArea.Bottom + pgset.Margins.Bottom)
            End If

            ' Only the local reference is cleared; the document keeps its own page settings.
            pgset = Nothing
            ' The preview form receives the settings object so it can use the same paper
            ' configuration.
            pView = New MyPrinter
            With pView
                .AutoSizeMode = AutoSizeMode.GrowOnly
                .WindowState = FormWindowState.Maximized
                .ptSet = _PrintSet
            End With
            ' The handler attached above must already be in place here, since the document handed
            ' to the preview draws through it.
            pView.LoadDoc(PrintDoc)
            ' The page box starts at StartPage + 1, so the first page is shown as 1.
            pView.Tsb3.Text = CStr(pView.PrintPreviewControl1.StartPage + 1)
            ' Only page 1 is listed, because the handler draws a single page and never sets
            ' HasMorePages.
            For fn As Integer = 1 To 1 '预览文档总页数
                pView.Tsb3.Items.Add(fn)
            Next
            ' ShowDialog blocks until the preview is closed, so the handler stays attached for
            ' anything printed from inside the preview.
            pView.ShowDialog()
            pView.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintQianzhengShenqing_PrintPage
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub
    ''' <summary>
    ''' Draws the application form from the top margin down. Every row is a 100-wide label cell plus
    ''' a value cell spanning the rest of the content width. The running cursor h advances by each
    ''' row's height. All database reads happen here, each time the page is rendered.
    ''' </summary>
    Private Sub PrintQianzhengShenqing_PrintPage(ByVal sender As Object, ByVal ev As Printing.PrintPageEventArgs)
        Try
            ' Row increments in this handler total 978, so the note row starts at Ptop + 978 and
            ' ends at Ptop + 1001. Taller rows must fit within Pheigh - Pbottom, where the footer
            ' sits.
            Dim h As Integer = Ptop
            Dim sF As New Drawing.StringFormat()
            '垂直方向是靠中（=居中对齐）
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' LineLimit lays out only whole lines that fit inside the rectangle, so text that
            ' overflows a cell is cut at a line boundary.
            sF.FormatFlags = Drawing.StringFormatFlags.LineLimit
            Dim rec As New Rectangle
            ' The thin pen draws the grid; the thicker pen marks only the approved-amount row.
            Dim myPen As Pen = New Pen(Brushes.Black, 1.0F)
            Dim myPen1 As Pen = New Pen(Brushes.Black, 1.7F)
            ' The id is an Integer concatenated into the SQL. Of the selected columns, the handler
            ' reads id, htid, pjid, yfID, crdate, name, jine, 原因, 依据 and jine2. If no row matches,
            ' Rows(0) throws and the Catch ends the page.
            Dim sql = "select id, htid, wkID, pjid, coID, yfID, userid, crdate, name, jine, 原因, 依据, 备注, jine2, 签证日期 from 签证申报 where id = " & _qzid
            Dim MyTable As DataTable = New MyData(gApp).GetSqlDataByQuick(sql)
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' Full content width. For example, Pwidth 827 with Pleft and Pright of 50 gives 727;
            ' the same expression sizes every full-width row.
            rec.Width = Pwidth - Pleft - Pright
            rec.Height = 30
            rec.X = Pleft
            ' The heading box starts 25 below Ptop and is 30 high; the later h + 55 skips past
            ' both.
            rec.Y = h + 25

            ev.Graphics.DrawString(gUser.GCoText, _
                                   New Font("黑体", 16, FontStyle.Bold), _
                                   Brushes.Black, _
                                    rec, _
                                   sF)

            h = h + 55
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Width = Pwidth - Pleft - Pright
            rec.Height = 45
            rec.X = Pleft
            rec.Y = h
            ' Form title in a 45-high centred box directly below the heading.
            ev.Graphics.DrawString("工程签证申请单", _
                                   New Font("黑体", 28, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)

            h = h + 45
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' The number takes a fixed 380-wide left part. The date, right-aligned, takes the
            ' rest: 727 - 380 = 347 in the example width.
            rec.Width = 380
            rec.Height = 23
            rec.X = Pleft
            rec.Y = h
            ' The id text is passed to MyStringLen with 10 and the character '0' before being
            ' printed after the number label.
            ev.Graphics.DrawString("签证编号:" & MyStringLen(CStr(MyTable.Rows(0)("id")), 10, "0"c), _
                                       New Font("宋体", 10, FontStyle.Regular), _
                                       Brushes.Black, _
                                       rec, _
                                       sF)

            sF.Alignment = Drawing.StringAlignment.Far
            rec.Width = -380 + Pwidth - Pleft - Pright
            rec.X = Pleft + 380
            rec.Y = h
            ' The creation date is printed as a short date in the current culture's format.
            ev.Graphics.DrawString("申请日期:" & CDate(MyTable.Rows(0)("crdate")).ToShortDateString, _
                                   New Font("宋体", 10, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)

            h = h + 23
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' Label-cell pattern repeated for each row: reset alignment, set height, place at
            ' Pleft with width 100, draw the label, then draw its border.
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("所属项目:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' The value cell starts 100 to the right and takes the remaining width, so label and
            ' value together span exactly the content width.
            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h

            ' The project name is the first column of the first row returned for pjid; a missing
            ' project row throws and ends the page through the Catch.
            ev.Graphics.DrawString( _
            CStr(New MyData(gApp).GetSqlDataByQuick("select name from project where id = " & MyTable.Rows(0)("pjid")).Rows(0)(0)), _
            New Font("宋体", 12, FontStyle.Regular), _
            Brushes.Black, _
            rec, _
            sF)

            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("签证名称:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawString(CStr(MyTable.Rows(0)("name")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("承包单位:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ' One contractor lookup by yfID supplies both this row's name and the contact row's
            ' text and tel.
            Dim MyTable_Daweiku As DataTable = New MyData(gApp).GetSqlDataByQuick("select name, text, tel from danweiku where id = " & MyTable.Rows(0)("yfID"))
            ev.Graphics.DrawString(CStr(MyTable_Daweiku.Rows(0)("name")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("联 系 人:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ' Contact text and phone are joined with two spaces in a single value cell.
            ev.Graphics.DrawString(CStr(MyTable_Daweiku.Rows(0)("text") & "  " & MyTable_Daweiku.Rows(0)("tel")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("所属合同:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ' A positive htid selects the contract lookup, joined as code and name with three
            ' spaces in SQL. Zero or negative prints the fixed independent-settlement notice
            ' instead.
            If MyTable.Rows(0)("htid") > 0 Then
                Dim htCode = CStr(New MyData(gApp).GetSqlDataByQuick("select code + '   ' + name from Contract where id = " & MyTable.Rows(0)("htid")).Rows(0)(0))
                ev.Graphics.DrawString(htCode, _
                            New Font("宋体", 12, FontStyle.Regular), _
                            Brushes.Black, _
                            rec, _
                            sF)
            Else
                ev.Graphics.DrawString("（无所属合同，为独立结算的签证单）", _
                           New Font("宋体", 12, FontStyle.Regular), _
                           Brushes.Black, _
                           rec, _
                           sF)
            End If
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("申报金额:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' The amount row has three cells: label 100, figure 150, and the remainder for the
            ' written form. The remainder is 727 - 250 = 477 in the example width.
            rec.Width = 150
            rec.X = Pleft + 100
            rec.Y = h
            ' The declared amount goes through MyFormat with 2 and False, wrapped in the ￥ prefix
            ' and 元 suffix.
            ev.Graphics.DrawString("￥" & MyFormat(CDbl(MyTable.Rows(0)("jine")), 2, False) & "元", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 - 150 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + 150
            rec.Y = h
            ' DxNumber's result for the same amount follows the 大写 label in the wide cell.
            ev.Graphics.DrawString("大写:" & DxNumber(CDbl(MyTable.Rows(0)("jine"))), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' The reason row is 160 high; its label stays vertically centred while the value text
            ' is top-aligned below.
            rec.Height = 160
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("签证原因:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' The value text is inset 8 from the left and top and narrowed by 8, so its right edge
            ' still lines up. The rectangle keeps height 160, so its layout area reaches 8 below
            ' the cell.
            sF.LineAlignment = Drawing.StringAlignment.Near
            rec.Width = -100 + Pwidth - Pleft - Pright - 8
            rec.X = Pleft + 100 + 8
            rec.Y = h + 8
            ev.Graphics.DrawString(CStr(MyTable.Rows(0)("原因")), _
                        New Font("宋体", 12, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)

            ' The border is drawn with the un-inset rectangle, so the box lines up with the label
            ' cell while the text keeps its padding.
            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 160
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' The basis row uses the same inset-text pattern with a 70-high cell.
            rec.Height = 70
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("签证依据:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            sF.LineAlignment = Drawing.StringAlignment.Near
            rec.Width = -100 + Pwidth - Pleft - Pright - 8
            rec.X = Pleft + 100 + 8
            rec.Y = h + 8
            ev.Graphics.DrawString(CStr(MyTable.Rows(0)("依据")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            '签证金额
            h = h + 70
            ' The approved-amount row is 35 high and uses a bold font and the thicker pen to stand
            ' out from the declared amount above.
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 35
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("审核金额:", _
                                   New Font("微软雅黑", 12, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen1, rec)

            ' jine2 holds the approved amount; it drives both the figure and the written-form
            ' cells below.
            Dim jines1 As Double = CDbl(MyTable.Rows(0)("jine2"))
            rec.Width = 150
            rec.X = Pleft + 100
            rec.Y = h
            ' Amounts with absolute value up to 0.009 are treated as not yet approved. For
            ' example, 0.005 prints only ￥ with no figure, while 12.5 prints the formatted value
            ' and 元. IIf evaluates both branches, so MyFormat is called even when the cell ends up
            ' blank.
            ev.Graphics.DrawString("￥" & IIf(Math.Abs(jines1) > 0.009, MyFormat(jines1, 2, False) & "元", ""), _
                                   New Font("微软雅黑", 12, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen1, rec)

            rec.Width = -100 - 150 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + 150
            rec.Y = h
            ' Same threshold for the written form; DxNumber also runs for blank cases because IIf
            ' evaluates both arguments.
            ev.Graphics.DrawString("大写:" & IIf(Math.Abs(jines1) > 0.009, DxNumber(jines1), ""), _
                                   New Font("微软雅黑", 12, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen1, rec)

            h = h + 35
            ' The code reads entries 0 through 7 of the result. Each non-empty entry becomes a
            ' label of the name, a line break and 审核意见; an empty entry leaves the label cell
            ' blank.
            Dim psn = 读取审批人(6, 8, gApp, gUser)
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' The approver rows on this form are 80, 60, 60, 70, 70 and 70 high. The wide value
            ' cells stay empty for handwritten opinions.
            rec.Height = 80
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString(IIf(Len(psn(0)) > 0, psn(0) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' An empty bordered cell beside the first approver, left for a written opinion.
            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 80
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 60
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h

            ev.Graphics.DrawString(IIf(Len(psn(1)) > 0, psn(1) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawString("", _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 60
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 60
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString(IIf(Len(psn(2)) > 0, psn(2) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' rec.Y is still h from the label cell above, so only X and Width change for this
            ' border.
            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            Dim wwf As Double

            h = h + 60
            ' Splits what remains after two 100-wide label cells into two equal opinion cells.
            ' Example: (727 - 200) / 2 = 263.5.
            wwf = (Pwidth - Pleft - Pright - 200) / 2
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 70
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString(IIf(Len(psn(3)) > 0, psn(3) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' rec.Width is an Integer, so the Double is rounded on assignment. 263.5 becomes 264
            ' under banker's rounding, the same value CInt gives for the X offsets below, so the
            ' cells meet without gaps.
            rec.Width = wwf
            rec.X = Pleft + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = 100
            ' The second label cell starts right after the first opinion cell: Pleft + 100 + 264
            ' in the example.
            rec.X = Pleft + 100 + CInt(wwf)
            ev.Graphics.DrawString(IIf(Len(psn(4)) > 0, psn(4) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' The last cell takes whatever is left so the row ends exactly at the right margin:
            ' -200 - 264 + 727 = 263 in the example.
            rec.Width = -200 - CInt(wwf) + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + CInt(wwf) + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 70
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 70
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ' Second paired row, laid out with the same four-cell split as the row above.
            ev.Graphics.DrawString(IIf(Len(psn(5)) > 0, psn(5) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = wwf
            rec.X = Pleft + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = 100
            rec.X = Pleft + 100 + CInt(wwf)
            ev.Graphics.DrawString(IIf(Len(psn(6)) > 0, psn(6) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -200 - CInt(wwf) + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + CInt(wwf) + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 70
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 70
            rec.Width = 100
            rec.X = Pleft
            ' This label's text is drawn 8 lower than its cell; rec.Y is set back to h before the
            ' border so the box itself stays aligned.
            rec.Y = h + 8
            ev.Graphics.DrawString(IIf(Len(psn(7)) > 0, psn(7) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            ' The last approver's opinion cell spans the full remaining width instead of the
            ' paired split.
            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h + 8
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            '注释
            h = h + 70
            ' The note is bottom-aligned in a 23-high strip directly under the grid, left to right
            ' across the content width.
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Far
            rec.Height = 23
            rec.Width = Pwidth - Pleft - Pright
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("注：独立结算的签证需要验收签名，并入合同结算的签证，可不单独验收可以和主合同的工程一同验收签名", _
                       New Font("宋体", 9, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            h = h + 23
            sF.Alignment = Drawing.StringAlignment.Far
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = Pwidth - Pleft - Pright
            rec.X = Pleft
            ' The footer ignores h and is anchored at Pheigh - Pbottom, so its 30-high box lies
            ' inside the bottom margin. For example, Pheigh 1169 and Pbottom 40 give a box from
            ' 1129 to 1159, right-aligned.
            rec.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:support@mail.example;QQ:12345678", _
                       New Font("宋体", 8, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Shows a preview of the approval form for record qzid. Setup, geometry and handler lifetime
    ''' match the application form. Changes to the margin rules must be made in both methods to keep
    ''' the two forms consistent.
    ''' </summary>
    Public Sub PrintQianzhengDan(ByVal qzid As Integer)
        Try
            _qzid = qzid
            ' A separate handler from the application form. Both share PrintDoc, so only one is
            ' attached at a time as long as each call returns normally.
            AddHandler PrintDoc.PrintPage, AddressOf PrintQianzhengDan_PrintPage
            Dim pgset As PageSettings = PrintDoc.DefaultPageSettings
            Dim pView As MyPrinter
            ''页面宽度，长度
            If _PrintSet.PXY = True Then
                Pwidth = CInch(_PrintSet.PHeight, False)
                Pheigh = CInch(_PrintSet.PWidth, False)
            Else
                Pwidth = CInch(_PrintSet.PWidth, False)
                Pheigh = CInch(_PrintSet.PHeight, False)
            End If
            ''左、上、右、下
            ''printable area
            If _PrintSet.PIsCut Then
                Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), pgset.PrintableArea.Left + pgset.Margins.Left)
                Ptop = Math.Max(CInch(_PrintSet.PTop, False), pgset.PrintableArea.Top + pgset.Margins.Top)
                Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - pgset.PrintableArea.Right + pgset.Margins.Right)
                Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - pgset.PrintableArea.Bottom + pgset.Margins.Bottom)
            Else
                Pleft = Math.Max(CInch(_PrintSet.PLeft, False), pgset.PrintableArea.Left + pgset.Margins.Left)
                Ptop = Math.Max(CInch(_PrintSet.PTop, False), pgset.PrintableArea.Top + pgset.Margins.Top)
                Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - pgset.PrintableArea.Right + pgset.Margins.Right)
                Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - pgset.PrintableArea.Bottom + pgset.Margins.Bottom)
            End If

            pgset = Nothing
            pView = New MyPrinter
            With pView
                .AutoSizeMode = AutoSizeMode.GrowOnly
                .WindowState = FormWindowState.Maximized
                .ptSet = _PrintSet
            End With
            pView.LoadDoc(PrintDoc)
            pView.Tsb3.Text = CStr(pView.PrintPreviewControl1.StartPage + 1)
            ' One page is listed, since this handler also draws a single page.
            For fn As Integer = 1 To 1 '预览文档总页数
                pView.Tsb3.Items.Add(fn)
            Next
            pView.ShowDialog()
            pView.Dispose()
            ' Detached only after the preview closes, so printing from the preview still draws
            ' this form.
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintQianzhengDan_PrintPage
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub


    ''' <summary>
    ''' Draws the approval form. Its top half matches the application form; it differs in the title,
    ''' the date source, the approver row heights, and two extra rows for contractor consent and
    ''' completion acceptance.
    ''' </summary>
    Private Sub PrintQianzhengDan_PrintPage(ByVal sender As Object, ByVal ev As Printing.PrintPageEventArgs)
        Try
            ' Row increments here total 998, so the note row starts at Ptop + 998 and ends at Ptop
            ' + 1021.
            Dim h As Integer = Ptop
            Dim sF As New Drawing.StringFormat()
            '垂直方向是靠中（=居中对齐）
            sF.LineAlignment = Drawing.StringAlignment.Center
            sF.FormatFlags = Drawing.StringFormatFlags.LineLimit
            Dim rec As New Rectangle
            Dim myPen As Pen = New Pen(Brushes.Black, 1.0F)
            Dim myPen1 As Pen = New Pen(Brushes.Black, 1.7F)
            Dim sql = "select id, htid, wkID, pjid, coID, yfID, userid, crdate, name, jine, 原因, 依据, 备注, jine2, 签证日期 from 签证申报 where id = " & _qzid
            Dim MyTable As DataTable = New MyData(gApp).GetSqlDataByQuick(sql)
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Width = Pwidth - Pleft - Pright
            rec.Height = 30
            rec.X = Pleft
            rec.Y = h + 25

            ev.Graphics.DrawString(gUser.GCoText, _
                                   New Font("黑体", 16, FontStyle.Bold), _
                                   Brushes.Black, _
                                    rec, _
                                   sF)

            h = h + 55
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Width = Pwidth - Pleft - Pright
            rec.Height = 45
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("工程签证审批单", _
                                   New Font("黑体", 28, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)

            h = h + 45
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Width = 380
            rec.Height = 23
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("签证编号:" & MyStringLen(CStr(MyTable.Rows(0)("id")), 10, "0"c), _
                                       New Font("宋体", 10, FontStyle.Regular), _
                                       Brushes.Black, _
                                       rec, _
                                       sF)

            sF.Alignment = Drawing.StringAlignment.Far
            rec.Width = -380 + Pwidth - Pleft - Pright
            rec.X = Pleft + 380
            rec.Y = h
            ' This form prints the 签证日期 column instead of the creation date used on the
            ' application form.
            ev.Graphics.DrawString("日期:" & CDate(MyTable.Rows(0)("签证日期")).ToShortDateString, _
                                   New Font("宋体", 10, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)

            h = h + 23
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("所属项目:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)
            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h

            ev.Graphics.DrawString( _
            CStr(New MyData(gApp).GetSqlDataByQuick("select name from project where id = " & MyTable.Rows(0)("pjid")).Rows(0)(0)), _
        New Font("宋体", 12, FontStyle.Regular), _
            Brushes.Black, _
            rec, _
            sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("签证名称:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawString(CStr(MyTable.Rows(0)("name")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("承包单位:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            Dim MyTable_Daweiku As DataTable = New MyData(gApp).GetSqlDataByQuick("select name, text, tel from danweiku where id = " & MyTable.Rows(0)("yfID"))
            ev.Graphics.DrawString(CStr(MyTable_Daweiku.Rows(0)("name")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("联 系 人:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawString(CStr(MyTable_Daweiku.Rows(0)("text") & "  " & MyTable_Daweiku.Rows(0)("tel")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)


            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("所属合同:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ' The same contract choice as the application form: a positive htid prints code and
            ' name, otherwise the independent-settlement notice.
            If MyTable.Rows(0)("htid") > 0 Then
                Dim htCode = CStr(New MyData(gApp).GetSqlDataByQuick("select code + '   ' + name from Contract where id = " & MyTable.Rows(0)("htid")).Rows(0)(0))
                ev.Graphics.DrawString(htCode, _
                            New Font("宋体", 12, FontStyle.Regular), _
                            Brushes.Black, _
                            rec, _
                            sF)
            Else
                ev.Graphics.DrawString("（无所属合同，为独立结算的签证单）", _
                           New Font("宋体", 12, FontStyle.Regular), _
                           Brushes.Black, _
                           rec, _
                           sF)
            End If
            ev.Graphics.DrawRectangle(myPen, rec)


            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("申报金额:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = 150
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawString("￥" & MyFormat(CDbl(MyTable.Rows(0)("jine")), 2, False) & "元", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 - 150 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + 150
            rec.Y = h
            ev.Graphics.DrawString("大写:" & DxNumber(CDbl(MyTable.Rows(0)("jine"))), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 30
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 160
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("签证原因:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            sF.LineAlignment = Drawing.StringAlignment.Near
            rec.Width = -100 + Pwidth - Pleft - Pright - 8
            rec.X = Pleft + 100 + 8
            rec.Y = h + 8
            ev.Graphics.DrawString(CStr(MyTable.Rows(0)("原因")), _
                        New Font("宋体", 12, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 160
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 70
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("签证依据:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            sF.LineAlignment = Drawing.StringAlignment.Near
            rec.Width = -100 + Pwidth - Pleft - Pright - 8
            rec.X = Pleft + 100 + 8
            rec.Y = h + 8
            ev.Graphics.DrawString(CStr(MyTable.Rows(0)("依据")), _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            '签证金额
            h = h + 70
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 35
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("审核金额:", _
                                   New Font("微软雅黑", 12, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen1, rec)

            Dim jines1 As Double = CDbl(MyTable.Rows(0)("jine2"))
            rec.Width = 150
            rec.X = Pleft + 100
            rec.Y = h
            ' The same 0.009 threshold as the application form decides whether the approved amount
            ' is printed or left blank.
            ev.Graphics.DrawString("￥" & IIf(Math.Abs(jines1) > 0.009, MyFormat(jines1, 2, False) & "元", ""), _
                                   New Font("微软雅黑", 12, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen1, rec)

            rec.Width = -100 - 150 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + 150
            rec.Y = h
            ev.Graphics.DrawString("大写:" & IIf(Math.Abs(jines1) > 0.009, DxNumber(jines1), ""), _
                                   New Font("微软雅黑", 12, FontStyle.Bold), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen1, rec)

            h = h + 35
            ' The approver entries are read the same way as on the application form; indices 0
            ' through 7 fill the rows below.
            Dim psn = 读取审批人(6, 8, gApp, gUser)
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            ' The approver rows on this form are 60, 60, 60, 50, 50 and 50 high, shorter than the
            ' application form's, which leaves room for the two extra rows.
            rec.Height = 60
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString(IIf(Len(psn(0)) > 0, psn(0) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 60
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 60
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h

            ev.Graphics.DrawString(IIf(Len(psn(1)) > 0, psn(1) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawString("", _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 60
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 60
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString(IIf(Len(psn(2)) > 0, psn(2) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            Dim wwf As Double
            h = h + 60
            ' The same two-column split as the application form; example width 727 gives 263.5,
            ' rounded to 264 for both the width and the X offsets.
            wwf = (Pwidth - Pleft - Pright - 200) / 2
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 50
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString(IIf(Len(psn(3)) > 0, psn(3) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = wwf
            rec.X = Pleft + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = 100
            rec.X = Pleft + 100 + CInt(wwf)
            ev.Graphics.DrawString(IIf(Len(psn(4)) > 0, psn(4) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            ' The remainder cell closes the row at the right margin, the same arithmetic as the
            ' application form.
            rec.Width = -200 - CInt(wwf) + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + CInt(wwf) + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 50
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 50
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString(IIf(Len(psn(5)) > 0, psn(5) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = wwf
            rec.X = Pleft + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = 100
            rec.X = Pleft + 100 + CInt(wwf)
            ev.Graphics.DrawString(IIf(Len(psn(6)) > 0, psn(6) & vbCrLf & "审核意见:", ""), _
                        New Font("宋体", 11, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -200 - CInt(wwf) + Pwidth - Pleft - Pright
            rec.X = Pleft + 100 + CInt(wwf) + 100
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 50
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 50
            rec.Width = 100
            rec.X = Pleft
            ' The last approver's label is shifted down 8 while its border stays at h.
            rec.Y = h + 8
            ev.Graphics.DrawString(IIf(Len(psn(7)) > 0, psn(7) & vbCrLf & "审核意见:", ""), _
                       New Font("宋体", 11, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h + 8
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 50
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 50
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ' The contractor row has a two-line centred label; its value cell is left-aligned and
            ' carries a fixed consent sentence.
            ev.Graphics.DrawString("承 包 商" & vbCrLf & "意 见:", _
                                   New Font("宋体", 12, FontStyle.Regular), _
                                   Brushes.Black, _
                                   rec, _
                                   sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h

            ' The consent sentence ends with a signature prompt, and the rest of the cell is left
            ' for the handwritten signature.
            ev.Graphics.DrawString("我方同意按开发商审核后的金额为本次的签证金额。签名：", _
                        New Font("宋体", 12, FontStyle.Regular), _
                        Brushes.Black, _
                        rec, _
                        sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            h = h + 50
            sF.Alignment = Drawing.StringAlignment.Center
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 50
            rec.Width = 100
            rec.X = Pleft
            rec.Y = h
            ' The completion-acceptance row has only a label; the wide cell stays empty for
            ' signatures.
            ev.Graphics.DrawString("签证完工" & vbCrLf & "验收签名:", _
                                  New Font("宋体", 12, FontStyle.Regular), _
                                 Brushes.Black, _
                                 rec, _
                                 sF)
            ev.Graphics.DrawRectangle(myPen, rec)

            rec.Width = -100 + Pwidth - Pleft - Pright
            rec.X = Pleft + 100
            rec.Y = h
            ev.Graphics.DrawRectangle(myPen, rec)

            '注释
            h = h + 50
            ' The same bottom-aligned note as the application form, placed just below the
            ' acceptance row.
            sF.Alignment = Drawing.StringAlignment.Near
            sF.LineAlignment = Drawing.StringAlignment.Far
            rec.Height = 23
            rec.Width = Pwidth - Pleft - Pright
            rec.X = Pleft
            rec.Y = h
            ev.Graphics.DrawString("注：独立结算的签证需要验收签名，并入合同结算的签证，可不单独验收可以和主合同的工程一同验收签名", _
                       New Font("宋体", 9, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)
            h = h + 23
            sF.Alignment = Drawing.StringAlignment.Far
            sF.LineAlignment = Drawing.StringAlignment.Center
            rec.Height = 30
            rec.Width = Pwidth - Pleft - Pright
            rec.X = Pleft
            ' Anchored at Pheigh - Pbottom like the other form, independent of how far the grid
            ' reached.
            rec.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:support@mail.example;QQ:12345678", _
                       New Font("宋体", 8, FontStyle.Regular), _
                       Brushes.Black, _
                       rec, _
                       sF)

        Catch ex As Exception
            ' Errors are reported the same way as the application form, leaving a partially drawn
            ' page.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

End Class
End Namespace
