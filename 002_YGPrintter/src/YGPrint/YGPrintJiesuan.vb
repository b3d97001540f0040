' Builds and previews three settlement documents from database records: a single-page approval
' form, a contract list, and a settlement agreement with list pages after it. All of them go
' through one PrintDocument in a modal preview form. PrintSet must be assigned first, because its
' setter creates that document and sets its printer, paper size and orientation. A public print
' method then stores the settlement ID, resets pageNum, works out the page size and the P*
' margins, attaches one PrintPage handler and opens the preview. It detaches the handler when the
' dialog closes. Each handler queries the database again for every page it draws and moves a
' running Y offset down the page. pageNum together with HasMorePages spreads the contract rows
' over list pages, and pageNum returns to 1 after the last page.
Imports System.Drawing.Printing

Namespace YGPrint
''' <summary>
''' The class keeps no connection of its own: every query builds a new YGData.MyData from gApp. The
''' margin fields, intJiesuanid, pageNum and dtHetong are state that the public print methods write
''' and the PrintPage handlers read. For that reason one instance drives one preview at a time.
''' </summary>
Public Class YGPrintJiesuan
    Implements IDisposable

    ''' <summary>
    ''' Drawing coordinates used by every handler. Pwidth and Pheigh are already swapped for
    ''' landscape. Each margin is the larger of the configured value, converted by CInch, and the
    ''' printer's unprintable edge plus the 10-unit document margin. PrintableArea, which these are
    ''' compared with, is in hundredths of an inch. All six are recomputed each time a public print
    ''' method runs.
    ''' </summary>
    Private Pleft, Ptop, Pright, Pbottom, Pwidth, Pheigh As Integer    '定义纸张的左上右下
    ''' <summary>
    ''' Set by the public print methods before the preview opens. Every handler builds its SQL from
    ''' it, so each page reads the record again rather than caching it between pages.
    ''' </summary>
    Private intJiesuanid As Integer   '打印工程的id
    ''' <summary>
    ''' Created only in the PrintSet setter and replaced on every assignment. Until PrintSet has
    ''' been set this is Nothing, so AddHandler in a print method throws and its Catch shows the
    ''' message.
    ''' </summary>
    Private PrintDoc As PrintDocument
    ''' <summary>
    ''' Read again by each print method for paper width and height, the PXY orientation flag, the
    ''' margins and the PIsCut flag. Changing PrintSet between previews therefore changes both the
    ''' document and the computed layout.
    ''' </summary>
    Private _PrintSet As YGPrintSettings.PrintSettings
    ''' <summary>
    ''' gApp goes to every YGData.MyData query and to the approver lookup. gUser is passed only to
    ''' that lookup, 读取审批人.
    ''' </summary>
    Private gApp As YGAppSettingClass.YGAppSetting
    Private gUser As YGCoUserClass.YGCoUser
    ''' <summary>
    ''' Set only by the type 0 path of PrintJiesuanShenpibiao, through GetWorkInf. The type 0
    ''' handler takes every amount on the form from this object's text boxes, not from the database,
    ''' so it must be set before the preview renders.
    ''' </summary>
    Private dlgwk As 工程款支付审批表Dialog10
    ''' <summary>
    ''' The 1-based number of the page the next PrintPage call will draw. The print methods reset it
    ''' to 1. The multi-page handlers raise it when another page follows and set it back to 1 after
    ''' the last page, so a second rendering of the same document starts again from the first page.
    ''' </summary>
    Private pageNum As Integer      '定义从第几页开北打印，主要用于最后都有结算协议时的特殊情况的=2
    ''' <summary>
    ''' 结算内容框一页列出的合同行数:按宋体12号,这些行连同首尾两行放得进列表页的框
    ''' </summary>
    Private Const ListRows As Integer = 30
    ''' <summary>
    ''' Only PrintJiesuanXieyi_PrintPage reads this field. The other handlers declare a local dtHetong
    ''' that hides it. It keeps the rows of the last agreement page drawn until the next one
    ''' replaces them.
    ''' </summary>
    Private dtHetong As DataTable   '放置从属关系合同集合
    ''' <summary>
    ''' Guards Dispose(Boolean) so that its body runs only on the first call.
    ''' </summary>
    Private disposedValue As Boolean


    '装入YGApp
    Sub New(_gApp As YGAppSettingClass.YGAppSetting, _gUser As YGCoUserClass.YGCoUser)
        ' Keeps the application and user settings that all later queries and the approver lookup
        ' receive. Nothing is read from the database here.
        Me.gApp = _gApp
        Me.gUser = _gUser
        ' Copies the value through the type names rather than through gApp or gUser.
        ' SMprint.Geshihua is therefore set for all users of SMprint, not only for this instance.
        SMprint.Geshihua = YGCoUserClass.YGCoUser.GeShiHua
    End Sub

    ''' <summary>
    ''' 打印设置参数属性
    ''' </summary>
    Public Property PrintSet() As YGPrintSettings.PrintSettings
        Set(value As YGPrintSettings.PrintSettings)
            ' Stored before anything else, because the rest of the setter and the later print
            ' methods read _PrintSet rather than the argument.
            _PrintSet = value
            ' Every assignment builds a new PrintDocument, which drops any PrintPage handlers
            ' added to the previous one. The print methods add their handler and remove it once
            ' the preview is closed.
            Me.PrintDoc = New PrintDocument()
            Me.PrintDoc.DocumentName = "工程款审批表"
            ' With OriginAtMargins off, the Margins below do not shift the graphics origin. Each
            ' handler places every item itself from Pleft and Ptop.
            Me.PrintDoc.OriginAtMargins = False


            '' 设置打印机和页面大小
            '' 设置打印机
            Dim pst As PrinterSettings = New PrinterSettings()
            ' The printer is chosen by name before anything else, because PaperSizes and
            ' DefaultPageSettings below are taken from that printer.
            pst.PrinterName = _PrintSet.PrintName
            ' ps starts as the chosen printer's own default page settings. It is edited below and
            ' then becomes the document's DefaultPageSettings.
            Dim ps As PageSettings = pst.DefaultPageSettings
            Dim psExist As Boolean = False
            Dim psIndex As Integer = 0
            Dim pz As PaperSize
            '' 设置纸张
            Dim pps(pst.PaperSizes.Count - 1) As PaperSize
            pst.PaperSizes.CopyTo(pps, 0)
            With pst
                For i As Integer = 0 To pps.Count - 1
                    pz = pps(i)
                    ' Exact name comparison. The first matching entry wins, so of two sizes with
                    ' the same name only the earlier one is ever picked.
                    If pz.PaperName = _PrintSet.PName Then
                        psIndex = i
                        psExist = True
                        Exit For
                    End If
                Next
                If Not psExist Then
                    ' No installed paper carries that name, so a custom PaperSize is built from
                    ' the configured width and height through CInch. The size is always given in
                    ' portrait order, and orientation comes from Landscape below.
                    ps.PaperSize = New Drawing.Printing.PaperSize( _
                            _PrintSet.PName, _
                            CInch(_PrintSet.PWidth, False), _
                            CInch(_PrintSet.PHeight, False))
                Else
                    ' The index found in the copied array is used on the live collection. Both
                    ' have the same order because pps was copied from it.
                    ps.PaperSize = pst.PaperSizes(psIndex)
                End If
                ' The copy count comes from the settings and is kept by the PrinterSettings given
                ' to the document below.
                .Copies = _PrintSet.Copys
            End With
            ' Debug.Print is compiled only into debug builds, so these traces have no effect on a
            ' release build.
            Debug.Print("指定纸型后纸张宽度" & ps.PaperSize.Width)
            '' 设置页边距
            With ps
                ' A fixed 10 on every side, whatever the settings say. The print methods add these
                ' margins to the printable area, so they act as the smallest margin any handler
                ' uses.
                .Margins = New Drawing.Printing.Margins(10, 10, 10, 10)
                ' The print methods swap Pwidth and Pheigh on this same PXY flag, so the page
                ' orientation and the handlers' coordinate sizes change together.
                .Landscape = _PrintSet.PXY
            End With


            ' The printer settings are attached before the page settings that were taken from
            ' them. The document then renders with the chosen printer, paper and copy count.
            PrintDoc.PrinterSettings = pst
            PrintDoc.DefaultPageSettings = ps
            Debug.Print("赋值给文档后纸张宽度" & PrintDoc.DefaultPageSettings.PaperSize.Width)

        End Set
        Get
            ' Returns the stored settings. The getter does not rebuild or re-read the
            ' PrintDocument.
            Return _PrintSet
        End Get
    End Property

    ' 0:新的合同结算审批表样式
    ' 1:结算内容
    ' 其它:新的合同结算审批表样式2
    Public Sub PrintJiesuanShenpibiao(_Jiesuanid As Integer, Optional type As Int16 = 0)
        Try
            ' Stored before the handler is attached. Rendering starts only inside ShowDialog
            ' below, and every handler reads this field at that point.
            Me.intJiesuanid = _Jiesuanid
            ' Any earlier preview may have left pageNum above 1. Resetting it makes the first
            ' PrintPage call draw page 1.
            pageNum = 1
            Dim sql As String
            ' Only wkid is needed here. It checks that the settlement exists and gives the work ID
            ' that GetWorkInf uses for type 0.
            sql = "select wkid from jiesuanlist where ID = " & intJiesuanid
            Dim dt As DataTable
            Dim dr As DataRow
            dt = (New YGData.MyData(gApp)).GetSqlDataByQuick(sql)
            ' A missing result or an unknown ID returns silently. No handler has been attached
            ' yet, so there is nothing to undo.
            If dt Is Nothing Then Exit Sub
            If dt.Rows.Count <= 0 Then Exit Sub
            If type = 0 Then
                ' GetWorkInf builds the dialog whose text boxes hold the contract total,
                ' settlement, paid and retention amounts that the type 0 form prints. If it
                ' returns Nothing, the method exits before any handler is attached.
                dlgwk = GetWorkInf(dt.Rows(0)(0), 0, 0, gApp, True)
                If dlgwk Is Nothing Then Exit Sub
                AddHandler PrintDoc.PrintPage, AddressOf PrintJiesuanShenpibiao_PrintPage
            ElseIf type = 1 Then
                ' Type 1 attaches the list handler. That handler pages through the contracts in
                ' blocks of ListRows.
                AddHandler PrintDoc.PrintPage, AddressOf PrintJiesuanNeirong_PrintPage
            Else
                ' Any other type value attaches the second form layout. That layout takes its
                ' amount from jiesuanlist and adds list pages when more than six contracts exist.
                AddHandler PrintDoc.PrintPage, AddressOf PrintJiesuanShenpibiao_PrintPage2
            End If


            '设定纸张高宽
            With Me.PrintDoc.DefaultPageSettings
                ' In landscape the configured height becomes the drawing width. For example, a
                ' portrait setting of width W and height H gives Pwidth = CInch(H) and Pheigh =
                ' CInch(W).
                If _PrintSet.PXY Then
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If
                '设定页边距
                If _PrintSet.PIsCut Then
                    ' With PIsCut, the PLeftRight allowance is added to both left and right
                    ' margins. Each margin is then raised to at least the printer's hard edge plus
                    ' 10. For example, if PrintableArea.Left is 16 and the configured value
                    ' converts to 5, Pleft becomes 26. If it converts to 40, Pleft stays 40.
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), .PrintableArea.Left + .Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top)
                    ' The right margin's floor is the gap between the printable area's right edge
                    ' and the paper edge, plus 10. For example, Pwidth 827 and PrintableArea.Right
                    ' 811 give 827 - 811 + 10 = 26.
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - .PrintableArea.Right + .Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom)
                Else
                    ' This is the same calculation without the cut allowance. Every handler then
                    ' treats Pwidth - Pleft - Pright as the usable width.
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), .PrintableArea.Left + .Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - .PrintableArea.Right + .Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom)
                End If
            End With

            ' MyPrinter is the preview form. It receives the settings and the document, so it
            ' renders the document with the handler attached above.
            Dim ptForm As MyPrinter = New MyPrinter()
            ptForm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
            ptForm.WindowState = FormWindowState.Maximized
            ptForm.ptSet = _PrintSet
            ptForm.LoadDoc(PrintDoc)
            ' The page box starts at the preview's first page. StartPage is 0-based, so the box
            ' shows 1.
            ptForm.Tsb3.Text = CStr(ptForm.PrintPreviewControl1.StartPage + 1)
            ' The loop runs exactly once, so the page picker offers only the entry 1, whatever
            ' number of pages the handler produces.
            For PG As Integer = 1 To 1
                ptForm.Tsb3.Items.Add(PG)
            Next
            ' ShowDialog blocks until the form is closed. Every PrintPage call for this preview
            ' happens before it returns, while the handler is still attached.
            ptForm.ShowDialog()
            ptForm.Dispose()
            ' All three handlers are removed because the method does not record which one it
            ' attached. Removing a handler that is not attached leaves the event unchanged.
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintJiesuanShenpibiao_PrintPage
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintJiesuanNeirong_PrintPage
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintJiesuanShenpibiao_PrintPage2


        Catch exp As Exception
            ' Errors anywhere in the method, including database errors, are shown as full
            ' exception text and are not rethrown. The caller receives no failure signal.
            MsgBox(exp.ToString, MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Draws the type 0 approval form on one page. The header comes from jiesuanlist, project,
    ''' danweiku and work, the amounts come from dlgwk, and the approvers fill a grid at the bottom.
    ''' HasMorePages is never set, so the document always ends after this page.
    ''' </summary>
    Private Sub PrintJiesuanShenpibiao_PrintPage(sender As Object, ev As Drawing.Printing.PrintPageEventArgs)
        Try
            ' Y is the top of the next row. Each block draws at Y and then moves it down by that
            ' block's height, so changing one height moves everything below it.
            Dim Y As Integer = Ptop
            Dim sf As StringFormat = New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            ' LineLimit lays out only whole lines inside each rectangle. Text that does not fit is
            ' cut at a line boundary rather than shown half-clipped.
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim rectt As Rectangle = New Rectangle()
            Dim pn As Pen = New Pen(Brushes.Black, 1.0F) '画笔，定义线条粗细与颜色
            ' The 1.5 pen frames the settlement amount row. Every other cell uses the 1.0 pen.
            Dim papn As Pen = New Pen(Brushes.Black, 1.5F) '画笔，定义线条粗细与颜色
            Dim strHead, strSQL, strLine, strText As String

            Dim workid As Integer
            Dim pjid As Integer


            ' This is the full settlement record. Only wkid, pjid, crdate and tag are used on this
            ' form.
            strSQL = "select jiesuanlist.id,jiesuanlist.text,jiesuanlist.jine,jiesuanlist.Accuracy,jiesuanlist.tag,jiesuanlist.crdate,convert(nvarchar(13),Userx.id) + '-' + Userx.text," &
                    " jiesuanlist.isapply,jiesuanlist.ok,jiesuanlist.备注,jiesuanlist.wkid,jiesuanlist.pjid" & _
                    " from jiesuanlist left join Userx on jiesuanlist.userid=Userx.id where jiesuanlist.ID = " & Me.intJiesuanid
            Dim dtjiesuan, dt, dtfjf As DataTable
            Dim dr As DataRow
            dtjiesuan = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSQL)
            workid = dtjiesuan.Rows(0).Item("wkid")
            pjid = dtjiesuan.Rows(0).Item("pjid")
            dt = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name,甲方ID from project where id = " & pjid)
            ' A placeholder row with an empty name and 甲方ID 0 keeps Rows(0) valid. The danweiku
            ' lookup below still runs, using id 0.
            If dt.Rows.Count <= 0 Then
                dr = dt.Rows.Add
                dr(0) = ""
                dr(1) = 0
            End If
            dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dt.Rows(0).Item("甲方ID"))
            ' With no matching unit, an empty heading is drawn instead of reading a missing row.
            If dtfjf.Rows.Count <= 0 Then
                dr = dtfjf.Rows.Add
                dr(0) = ""
            End If

            sf.Alignment = StringAlignment.Center
            rectt.Width = Me.Pwidth - pleft - pright
            ' The heading band spans the full usable width. It is drawn 25 below the top margin,
            ' and Y then moves 55 past it.
            rectt.Height = 30
            rectt.X = Pleft
            rectt.Y = Y + 25
            ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("黑体", 16, FontStyle.Bold), Brushes.Black, rectt, sf)
            Y += 55

            sf.Alignment = StringAlignment.Center
            rectt.Width = Me.Pwidth - pleft - pright
            rectt.Height = 60
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("工程结算审核结果审批表", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, rectt, sf)
            Y = Y + 60

            sf.Alignment = StringAlignment.Near
            rectt.Width = 380
            rectt.Height = 30
            rectt.X = Pleft
            rectt.Y = Y
            ' dt is re-queried for the project name alone, replacing the project row read above.
            ' The 所属项目 cell later reads this table.
            dt = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from project where id = " & pjid)
            If dt.Rows.Count <= 0 Then
                dr = dt.Rows.Add
                dr(0) = ""
            End If
            ' MyStringLen is given 8 here, while the list pages give it 10. The two forms may
            ' therefore print the settlement number differently.
            ev.Graphics.DrawString("结算编号:" & MyStringLen(intJiesuanid, 8, "0"c) & "   工程编号:" & workid, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

            sf.Alignment = StringAlignment.Far
            ' The date cell takes the rest of the width after the 380-wide number cell and is
            ' right-aligned against the right margin.
            rectt.Width = -380 + Me.Pwidth - pleft - pright
            rectt.Height = 30
            rectt.X = Pleft + 380
            rectt.Y = Y
            ' ToShortDateString follows the current culture, so the printed date format depends on
            ' the machine's regional settings.
            ev.Graphics.DrawString("日期:" & CDate(dtjiesuan.Rows(0)!crdate).ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)
            Y += 30

            '******************************************************************************************************************************

            sf.Alignment = StringAlignment.Near
            ' From here on, rows are 40 high with a fixed first label column 90 wide. Every row
            ' adds 40 to Y afterwards.
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("合同编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            Dim dtwk As DataTable
            dtwk = (New YGData.MyData(gApp)).GetSqlDataByQuick("select id, code, name, yfid, 预结算额 from work where id = " & workid)
            ' When the work record is missing, a placeholder row keeps Rows(0) readable. Its name
            ' column gets the settlement amount.
            If dtwk.Rows.Count <= 0 Then
                dr = dtwk.Rows.Add
                dr(0) = 0
                dr(1) = ""
                dr(2) = dtjiesuan.Rows(0)!jine
            End If

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ev.Graphics.DrawString(dtwk.Rows(0)(1), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            ' The last cell takes what remains after 90 + 120 + 90. For example, Pwidth 827 with
            ' 40 margins leaves 747, so this cell is 447 wide.
            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ev.Graphics.DrawString(dt.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -90 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90
            rectt.Y = Y
            ev.Graphics.DrawString(dtwk.Rows(0)(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("承 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            Dim dtyf As DataTable
            ' The contractor name is looked up through the work record's yfid. An empty result
            ' falls back to an empty name below.
            dtyf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtwk.Rows(0)!yfid)
            If dtyf.Rows.Count <= 0 Then
                dr = dtyf.Rows.Add
                dr(0) = ""
            End If

            rectt.Width = -90 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90
            rectt.Y = Y
            ev.Graphics.DrawString(dtyf.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("合同总额:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' Commas are removed before CDbl, so a text box showing thousands separators still
            ' converts.
            ev.Graphics.DrawString(MyFormat(CDbl(dlgwk.tbxHeTongZongE.Text.Replace(",", "")), 2, False), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ' The capitalised-amount cell receives the MyFormat string converted back to a number.
            ' It is built from the same two-decimal value that the left cell prints.
            ev.Graphics.DrawString(SMprint.DxNumber(CDbl(MyFormat(CDbl(dlgwk.tbxHeTongZongE.Text.Replace(",", "")), 2, False))), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("结算金额:", New Font("宋体", 12, FontStyle.Bold), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' The settlement amount is bold and framed with the heavier pen, setting this row
            ' apart from the others.
            ev.Graphics.DrawString(MyFormat(CDbl(dlgwk.tbxJieSuanJine.Text), 2, False), New Font("宋体", 12, FontStyle.Bold), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(papn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(papn, rectt)

            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ' The same text box value feeds both the figure and the 大写金额 cell, so the two always
            ' match.
            ev.Graphics.DrawString(SMprint.DxNumber(CDbl(dlgwk.tbxJieSuanJine.Text)), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(papn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("已付金额:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' The paid amount is cleaned of commas the same way as the contract total.
            ev.Graphics.DrawString(MyFormat(CDbl(dlgwk.tbxLeijiYifukuan.Text.Replace(",", "")), 2, False), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ev.Graphics.DrawString(SMprint.DxNumber(CDbl(dlgwk.tbxLeijiYifukuan.Text.Replace(",", ""))), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ' The vbCrLf splits the label over two lines. The row is 40 high, so both lines must
            ' fit inside it.
            ev.Graphics.DrawString("未付金额:" & vbCrLf & "含质保金", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' Unpaid = settlement - paid. For example, 100000 settled and 60000 paid prints
            ' 40000.00.
            ev.Graphics.DrawString(MyFormat(CDbl(dlgwk.tbxJieSuanJine.Text) - CDbl(dlgwk.tbxLeijiYifukuan.Text), 2, False), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ev.Graphics.DrawString(SMprint.DxNumber(CDbl(dlgwk.tbxJieSuanJine.Text) - CDbl(dlgwk.tbxLeijiYifukuan.Text)), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("质保金额:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' The retention amount is read from its own text box and printed as entered, formatted
            ' to two decimals.
            ev.Graphics.DrawString(MyFormat(CDbl(dlgwk.tbxZhibaojin.Text), 2, False), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ev.Graphics.DrawString(SMprint.DxNumber(CDbl(dlgwk.tbxZhibaojin.Text)), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("扣质保金" & vbCrLf & "后余额：", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' Balance = settlement - paid - retention. With 100000, 60000 and 5000, this prints
            ' 35000.00.
            ev.Graphics.DrawString(MyFormat(CDbl(dlgwk.tbxJieSuanJine.Text) - CDbl(dlgwk.tbxLeijiYifukuan.Text) - CDbl(dlgwk.tbxZhibaojin.Text), 2, False), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ev.Graphics.DrawString(SMprint.DxNumber(CDbl(dlgwk.tbxJieSuanJine.Text) - CDbl(dlgwk.tbxLeijiYifukuan.Text) - CDbl(dlgwk.tbxZhibaojin.Text)), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            ' The explanation box is 255 high. Its label is centred vertically, and the text box
            ' to the right is drawn separately with the top-aligned format.
            rectt.Height = 255
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("结算说明", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -90 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            rectt.Height = 268
            rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
            rectt.X = Pleft + 90 + 7
            rectt.Y = Y + 7
            ' The free-text explanation comes from jiesuanlist.tag. It is top-aligned and inset 7
            ' from the box corner.
            ev.Graphics.DrawString(dtjiesuan.Rows(0).Item("tag"), New Font("微软雅黑", 12, FontStyle.Regular), Brushes.Black, rectt, sf)

            '******************************************************************************************************************************
            Y += 255
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            rectt.Height = 70
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("财务确认" & vbCrLf & "付款情况:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -90 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' The runs of spaces leave blank space after each label for handwriting. Width, not
            ' content, sets where the next label falls.
            ev.Graphics.DrawString("工程已付款:" & Space(24) & "未付款:" & Space(13) & vbCrLf & vbCrLf & _
                                   "扣质保金应付:" & Space(22) & "签名: ", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Dim strShengbi() As String
            Dim cwdylie As Integer   '定义单元格的宽
            ' The approver grid starts directly under the finance row. It has two rows of 90, the
            ' first with four cells and the second with three.
            Y += 70

            '读取审批人
            strShengbi = SMprint.读取审批人(1, 7, gApp, gUser)


            ' Assigning the division to an Integer rounds it. For example, 747 / 4 = 186.75 gives
            ' 187 per cell.
            cwdylie = (Pwidth - Pleft - Pright) / 4 ' 算出单元格宽度
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            rectt.Height = 90
            rectt.Width = cwdylie
            rectt.X = Pleft
            rectt.Y = Y + 8
            ' An empty approver name leaves the cell blank. Otherwise three line breaks separate
            ' the name from 日期, leaving space to sign.
            ev.Graphics.DrawString(IIf(Len(strShengbi(0)) > 0, strShengbi(0) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            ' The text is drawn 8 below the cell top. Y is then put back so that the border starts
            ' at the cell's real top.
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)
            '*************************
            rectt.Width = cwdylie
            rectt.X = Pleft + cwdylie
            rectt.Y = Y + 8
            ev.Graphics.DrawString(IIf(Len(strShengbi(1)) > 0, strShengbi(1) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)
            '*************************
            rectt.Width = cwdylie
            rectt.X = Pleft + cwdylie + cwdylie
            rectt.Y = Y + 8
            ev.Graphics.DrawString(IIf(Len(strShengbi(2)) > 0, strShengbi(2) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)

            ' The fourth cell takes whatever the first three leave, absorbing rounding. With 747
            ' and 187 per cell, it is 747 - 561 = 186 wide.
            rectt.Width = Pwidth - Pleft - Pright - cwdylie * 3
            rectt.X = Pleft + cwdylie * 3
            rectt.Y = Y + 8
            ev.Graphics.DrawString(IIf(Len(strShengbi(3)) > 0, strShengbi(3) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 90
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            rectt.Height = 90
            rectt.Width = cwdylie ' 算出一个单元格的宽度
            rectt.X = Pleft
            rectt.Y = Y + 8
            ev.Graphics.DrawString(IIf(Len(strShengbi(4)) > 0, strShengbi(4) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)
            '*************************
            rectt.Width = cwdylie
            rectt.X = Pleft + cwdylie
            rectt.Y = Y + 8
            ev.Graphics.DrawString(IIf(Len(strShengbi(5)) > 0, strShengbi(5) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)
            '*************************
            rectt.Width = Pwidth - Pleft - Pright - cwdylie * 2
            rectt.X = Pleft + cwdylie * 2
            rectt.Y = Y + 8
            ev.Graphics.DrawString(IIf(Len(strShengbi(6)) > 0, strShengbi(6) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
            rectt.Y = Y
            ev.Graphics.DrawRectangle(pn, rectt)

            Y += 90
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            rectt.Height = 30
            rectt.Width = Pwidth - Pleft - Pright
            rectt.X = Pleft
            ' The footer sits at Pheigh - Pbottom, inside the bottom margin band rather than above
            ' it.
            rectt.Y = Pheigh - Pbottom
            ' pageNum is never changed by this handler, so this form always prints as page 1.
            ev.Graphics.DrawString("第" & pageNum & "页", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)
            sf.Alignment = StringAlignment.Far
            sf.LineAlignment = StringAlignment.Center
            rectt.Height = 20
            rectt.Width = Pwidth - Pleft - Pright
            rectt.X = Pleft
            rectt.Y = Pheigh - Pbottom
            ' The credit line is right-aligned in a 20-high band while the page number uses 30.
            ' Both are vertically centred, so their text sits at slightly different heights.
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@mail.example;QQ:12345678", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)

        Catch exp As Exception
            MsgBox(exp.ToString, MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws pages listing the contracts, supplements and visas of the settlement (types below
    ''' 3), 30 a page, with the header data above them.
    ''' </summary>
    Private Sub PrintJiesuanNeirong_PrintPage(sender As Object, ev As Drawing.Printing.PrintPageEventArgs)
        ' Every call draws one list page. The header is queried and drawn again, and the contract
        ' block for the current pageNum follows.
        Try
            Dim Y As Integer = Ptop
            Dim sf As StringFormat = New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim rectt As Rectangle = New Rectangle()
            Dim pn As Pen = New Pen(Brushes.Black, 1.0F) '画笔，定义线条粗细与颜色
            Dim papn As Pen = New Pen(Brushes.Black, 1.5F) '画笔，定义线条粗细与颜色
            Dim strHead, strSQL, strLine, strText As String

            Dim workid As Integer
            Dim pjid As Integer

            ' Only the date, work and project IDs are needed for this header.
            strSQL = "select crdate, wkid, pjid from jiesuanlist where ID = " & Me.intJiesuanid

            Dim dt, dtfjf As DataTable
            Dim dr As DataRow
            dt = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSQL)
            workid = dt.Rows(0)("wkid")
            pjid = dt.Rows(0)("pjid")

            sf.Alignment = StringAlignment.Center
            rectt.Width = Me.Pwidth - pleft - pright
            rectt.Height = 30
            rectt.X = Pleft
            ' The heading rectangle is placed 25 below the top, and Y moves ahead before drawing.
            ' The draw call uses the rectangle already set.
            rectt.Y = Y + 25
            Y += 55

            dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name,甲方ID from project where id = " & pjid)
            ' dtfjf is reused: the project row's 甲方ID drives the danweiku lookup, and the name
            ' found there becomes the heading.
            dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtfjf.Rows(0)("甲方ID"))
            ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("黑体", 16, FontStyle.Bold), Brushes.Black, rectt, sf)

            sf.Alignment = StringAlignment.Center
            rectt.Width = Me.Pwidth - pleft - pright
            rectt.Height = 60
            rectt.X = Pleft
            rectt.Y = Y
            Y = Y + 60
            ev.Graphics.DrawString("工程结算内容列表附表", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, rectt, sf)

            sf.Alignment = StringAlignment.Near
            rectt.Width = 380
            rectt.Height = 30
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("结算编号:" & MyStringLen(intJiesuanid, 10, "0"c) & "   工程编号:" & workid, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

            sf.Alignment = StringAlignment.Far
            rectt.Width = -380 + Me.Pwidth - pleft - pright
            rectt.Height = 30
            rectt.X = Pleft + 380
            rectt.Y = Y
            Y = Y + 30
            ev.Graphics.DrawString("日期:" & CDate(dt.Rows(0)!crdate).ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

            '******************************************************************************************************************************

            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("合同编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            Dim dtwk As DataTable
            ' The placeholder row puts 0 in the name column when the work record is missing.
            dtwk = (New YGData.MyData(gApp)).GetSqlDataByQuick("select id, code, name, yfid from work where id = " & workid)
            If dtwk.Rows.Count <= 0 Then
                dr = dtwk.Rows.Add
                dr(0) = 0
                dr(1) = ""
                dr(2) = 0
            End If

            Dim dtpj As DataTable
            dtpj = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from project where id = " & pjid)
            If dtpj.Rows.Count <= 0 Then
                dr = dtpj.Rows.Add
                dr(0) = ""
            End If

            rectt.Width = 120
            rectt.X = Pleft + 90
            rectt.Y = Y
            ev.Graphics.DrawString(dtwk.Rows(0)(1), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = 90
            rectt.X = Pleft + 90 + 120
            rectt.Y = Y
            ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -300 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90 + 120 + 90
            rectt.Y = Y
            ' Y moves to the next row before the project cell is drawn. The drawing uses the
            ' rectangle set just above.
            Y = Y + 40
            ev.Graphics.DrawString(dtpj.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Width = -90 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90
            rectt.Y = Y
            ev.Graphics.DrawString(dtwk.Rows(0)(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Near
            rectt.Height = 40
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("承 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            Dim dtyf As DataTable
            dtyf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtwk.Rows(0)!yfid)
            If dtyf.Rows.Count <= 0 Then
                dr = dtyf.Rows.Add
                dr(0) = ""
            End If

            rectt.Width = -90 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90
            rectt.Y = Y
            ev.Graphics.DrawString(dtyf.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            '******************************************************************************************************************************
            Y += 40
            sf.Alignment = StringAlignment.Center
            ' The content box runs from Y to 22 above the footer line. For example, Pheigh 1169,
            ' Pbottom 40 and Y 340 give 1169 - 40 - 340 - 22 = 767.
            rectt.Height = Pheigh - Pbottom - Y - 15 - 7
            rectt.Width = 90
            rectt.X = Pleft
            rectt.Y = Y
            ev.Graphics.DrawString("结算内容", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
            ev.Graphics.DrawRectangle(pn, rectt)

            Dim sqlHetong, txtHetong As String
            Dim dtHetong As DataTable
            ' The query orders rows by type, then ID, so main contracts come first, then
            ' supplements, then visas. The same order on every page keeps each row on exactly one
            ' page.
            sqlHetong = "select code, name, type from CONTRACT where type < 3 and jsID = " & Me.intJiesuanid & " order by type, ID"
            dtHetong = (New YGData.MyData(gApp)).GetSqlDataByQuick(sqlHetong)
            txtHetong = "本结算包含的合同、补充协议及签证等："


            ' Page N covers rows (N-1)*30 through min(count, N*30)-1. With 45 rows, page 1 shows
            ' rows 0 to 29 and page 2 shows rows 30 to 44.
            For i As Integer = (pageNum - 1) * ListRows To Math.Min(dtHetong.Rows.Count, pageNum * ListRows) - 1
                dr = dtHetong.Rows(i)
                Select Case dr(2)
                    Case 0
                        txtHetong = txtHetong & vbCrLf & "  ●主合同 (" & dr(0) & "): " & dr(1)
                    Case 1
                        txtHetong = txtHetong & vbCrLf & "  ●补充协议(" & dr(0) & "): " & dr(1)
                    Case 2
                        txtHetong = txtHetong & vbCrLf & "  ●其它签证(" & dr(0) & "): " & dr(1)
                    Case 3
                        txtHetong = txtHetong & vbCrLf & "  ●辅助项(" & dr(0) & "): " & dr(1)
                End Select
            Next
            ' Rows past this page's 30 go on the next page.
            If dtHetong.Rows.Count > pageNum * ListRows Then
                txtHetong = txtHetong & vbCrLf & "（未完...续下页）"
            Else
                txtHetong = txtHetong & vbCrLf & "（以下无结算内容）"
            End If

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            rectt.Width = -90 + Me.Pwidth - pleft - pright
            rectt.X = Pleft + 90
            rectt.Y = Y
            ' The right-hand frame reuses the label box's height, so both frames end at the same
            ' line above the footer.
            ev.Graphics.DrawRectangle(pn, rectt)

            rectt.Height = Pheigh - Pbottom - Y - 15 - 7
            rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
            rectt.X = Pleft + 90 + 7
            rectt.Y = Y + 7
            ' The text is inset 7 from the frame's top-left corner. With LineLimit, lines beyond
            ' the box are dropped rather than overlapping the footer.
            ev.Graphics.DrawString(txtHetong, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)


            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            rectt.Height = 30
            rectt.Width = Pwidth - Pleft - Pright
            rectt.X = Pleft
            rectt.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("第" & pageNum & "页", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)
            sf.Alignment = StringAlignment.Far
            sf.LineAlignment = StringAlignment.Center
            rectt.Height = 20
            rectt.Width = Pwidth - Pleft - Pright
            rectt.X = Pleft
            rectt.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@mail.example;QQ:12345678", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)
            ' With 45 rows, page 1 sees 45 > 30, sets pageNum to 2 and asks for another page. Page
            ' 2 sees 45 > 60 fail and puts pageNum back to 1.
            If dtHetong.Rows.Count > pageNum * ListRows Then
                pageNum += 1
                ev.HasMorePages = True
            Else
                pageNum = 1
            End If

        Catch exp As Exception
            ' A failure on any page shows a message and draws nothing further on that page.
            ' HasMorePages stays False, so the document ends there.
            MsgBox(exp.ToString, MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws the approval form with the amount taken from jiesuanlist and up to six contract lines.
    ''' When more than six contracts exist, list pages of 30 follow.
    ''' </summary>
    Private Sub PrintJiesuanShenpibiao_PrintPage2(sender As Object, ev As Drawing.Printing.PrintPageEventArgs)
        Try
            ' Y restarts at the top margin on every page, whichever branch below runs.
            Dim Y As Integer = Ptop
            Dim sf As StringFormat = New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim rectt As Rectangle = New Rectangle()
            Dim pn As Pen = New Pen(Brushes.Black, 1.0F) '画笔，定义线条粗细与颜色
            Dim papn As Pen = New Pen(Brushes.Black, 1.5F) '画笔，定义线条粗细与颜色
            Dim strHead, strSQL, strLine, strText As String

            Dim workid As Integer
            Dim pjid As Integer
            Dim dtjiesuan, dt, dtfjf As DataTable
            Dim dr As DataRow
            ' This local hides the field. Each branch fills it with its own query.
            Dim dtHetong As DataTable = Nothing

            ' The first page is the approval form. Every later page is a list page.
            If pageNum = 1 Then
                strSQL = "select jiesuanlist.id,jiesuanlist.text,jiesuanlist.jine,jiesuanlist.Accuracy,jiesuanlist.tag,jiesuanlist.crdate,convert(nvarchar(13),Userx.id) + '-' + Userx.text," &
                        " jiesuanlist.isapply,jiesuanlist.ok,jiesuanlist.备注,jiesuanlist.wkid,jiesuanlist.pjid" & _
                        " from jiesuanlist left join Userx on jiesuanlist.userid=Userx.id where jiesuanlist.ID = " & Me.intJiesuanid

                dtjiesuan = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSQL)
                workid = dtjiesuan.Rows(0).Item("wkid")
                pjid = dtjiesuan.Rows(0).Item("pjid")
                dt = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name,甲方ID from project where id = " & pjid)
                If dt.Rows.Count <= 0 Then
                    dr = dt.Rows.Add
                    dr(0) = ""
                    dr(1) = 0
                End If
                dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dt.Rows(0).Item("甲方ID"))
                If dtfjf.Rows.Count <= 0 Then
                    dr = dtfjf.Rows.Add
                    dr(0) = ""
                End If

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 30
                rectt.X = Pleft
                rectt.Y = Y + 25
                Y += 55

                ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("黑体", 16, FontStyle.Bold), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 60
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("工程结算审核结果审批表", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, rectt, sf)
                Y = Y + 60

                sf.Alignment = StringAlignment.Near
                rectt.Width = 380
                rectt.Height = 30
                rectt.X = Pleft
                rectt.Y = Y
                dt = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from project where id = " & pjid)
                If dt.Rows.Count <= 0 Then
                    dr = dt.Rows.Add
                    dr(0) = ""
                End If
                ev.Graphics.DrawString("结算编号:" & MyStringLen(intJiesuanid, 8, "0"c) & "   工程编号:" & workid, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Far
                rectt.Width = -380 + Me.Pwidth - pleft - pright
                rectt.Height = 30
                rectt.X = Pleft + 380
                rectt.Y = Y
                ev.Graphics.DrawString("日期:" & CDate(dtjiesuan.Rows(0)!crdate).ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)
                Y += 30

                '******************************************************************************************************************************

                sf.Alignment = StringAlignment.Near
                rectt.Height = 40
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("合同编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim dtwk As DataTable
                dtwk = (New YGData.MyData(gApp)).GetSqlDataByQuick("select id, code, name, yfid, 预结算额 from work where id = " & workid)
                If dtwk.Rows.Count <= 0 Then
                    dr = dtwk.Rows.Add
                    dr(0) = 0
                    dr(1) = ""
                    dr(2) = dtjiesuan.Rows(0)!jine
                End If

                rectt.Width = 120
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtwk.Rows(0)(1), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = 90
                rectt.X = Pleft + 90 + 120
                rectt.Y = Y
                ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -300 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90 + 120 + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dt.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y += 40
                sf.Alignment = StringAlignment.Near
                rectt.Height = 40
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtwk.Rows(0)(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y += 40
                sf.Alignment = StringAlignment.Near
                rectt.Height = 40
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("承 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim dtyf As DataTable
                dtyf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtwk.Rows(0)!yfid)
                If dtyf.Rows.Count <= 0 Then
                    dr = dtyf.Rows.Add
                    dr(0) = ""
                End If

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtyf.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y += 40
                sf.Alignment = StringAlignment.Near
                rectt.Height = 40
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算金额:", New Font("宋体", 12, FontStyle.Bold), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = 120
                rectt.X = Pleft + 90
                rectt.Y = Y
                ' The settlement amount here comes from jiesuanlist.jine, not from dlgwk. This
                ' layout needs no GetWorkInf call beforehand.
                ev.Graphics.DrawString(MyFormat(CDbl(dtjiesuan.Rows(0)!jine), 2, False), New Font("宋体", 12, FontStyle.Bold), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(papn, rectt)

                rectt.Width = 90
                rectt.X = Pleft + 90 + 120
                rectt.Y = Y
                ev.Graphics.DrawString("大写金额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(papn, rectt)

                rectt.Width = -300 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90 + 120 + 90
                rectt.Y = Y
                ev.Graphics.DrawString(SMprint.DxNumber(CDbl(dtjiesuan.Rows(0)!jine)), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(papn, rectt)

                '******************************************************************************************************************************
                Y += 40
                sf.Alignment = StringAlignment.Center
                ' The contents box is 215 high, with the text area inset to 208. At most six
                ' contract lines plus the heading and closing lines are placed here.
                rectt.Height = 215
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算内容", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim sqlHetong, txtHetong As String
                ' The settlement ID comes from the record just read. It is the same value as
                ' intJiesuanid.
                sqlHetong = "select code, name, type from CONTRACT where type < 3 and jsID = " & dtjiesuan.Rows(0)("id") & " order by type, ID"
                dtHetong = (New YGData.MyData(gApp)).GetSqlDataByQuick(sqlHetong)
                txtHetong = "本结算包含的合同、补充协议及签证等："

                ' Min stops early when fewer than six contracts exist, so Rows(i) is never read
                ' past the end.
                For i As Integer = 0 To Math.Min(dtHetong.Rows.Count, 6) - 1
                    dr = dtHetong.Rows(i)
                    Select Case dr(2)
                        Case 0
                            txtHetong = txtHetong & vbCrLf & "  ●主合同 (" & dr(0) & "): " & dr(1)
                        Case 1
                            txtHetong = txtHetong & vbCrLf & "  ●补充协议(" & dr(0) & "): " & dr(1)
                        Case 2
                            txtHetong = txtHetong & vbCrLf & "  ●其它签证(" & dr(0) & "): " & dr(1)
                        Case 3
                            txtHetong = txtHetong & vbCrLf & "  ●辅助项(" & dr(0) & "): " & dr(1)
                    End Select
                Next
                ' With more than the six rows shown here, the list page follows.
                If dtHetong.Rows.Count > 6 Then
                    txtHetong = txtHetong & vbCrLf & "（未完... ，明细详见附表）"
                Else
                    ' Six or fewer contracts end the list with a dash line instead of a pointer to
                    ' the list page.
                    txtHetong = txtHetong & vbCrLf & "   - - -"
                End If

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Height = 208
                rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
                rectt.X = Pleft + 90 + 7
                rectt.Y = Y + 7
                ev.Graphics.DrawString(txtHetong, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)

                Y += 215
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                ' The explanation box matches the first layout's 255 height. Its text area is 248,
                ' inset 7 from the top.
                rectt.Height = 255
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算说明", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                rectt.Height = 248
                rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
                rectt.X = Pleft + 90 + 7
                rectt.Y = Y + 7
                ev.Graphics.DrawString(dtjiesuan.Rows(0).Item("tag"), New Font("微软雅黑", 12, FontStyle.Regular), Brushes.Black, rectt, sf)

                '******************************************************************************************************************************
                Y += 255
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                ' This finance row is 65 high and the approver rows below are 85, shorter than the
                ' first layout. The space goes to the contents box above.
                rectt.Height = 65
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("财务确认" & vbCrLf & "付款情况:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString("工程已付款:" & Space(24) & "未付款:" & Space(13) & vbCrLf & vbCrLf & _
                                       "扣质保金余额:" & Space(22) & "签名: ", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '***************************************************************************************
                Dim strShengbi() As String
                Dim cwdylie As Integer   '定义单元格的宽
                Y += 65

                '读取审批人
                strShengbi = SMprint.读取审批人(1, 7, gApp, gUser)

                ' The same four-column grid as the first layout. For example, 747 wide gives cells
                ' of 187, and the last cell in row one gets 186.
                cwdylie = (Pwidth - Pleft - Pright) / 4 ' 算出单元格宽度
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                rectt.Height = 85
                rectt.Width = cwdylie
                rectt.X = Pleft
                rectt.Y = Y + 8
                ev.Graphics.DrawString(IIf(Len(strShengbi(0)) > 0, strShengbi(0) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)
                '*************************
                rectt.Width = cwdylie
                rectt.X = Pleft + cwdylie
                rectt.Y = Y + 8
                ev.Graphics.DrawString(IIf(Len(strShengbi(1)) > 0, strShengbi(1) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)
                '*************************
                rectt.Width = cwdylie
                rectt.X = Pleft + cwdylie + cwdylie
                rectt.Y = Y + 8
                ev.Graphics.DrawString(IIf(Len(strShengbi(2)) > 0, strShengbi(2) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = Pwidth - Pleft - Pright - cwdylie * 3
                rectt.X = Pleft + cwdylie * 3
                rectt.Y = Y + 8
                ev.Graphics.DrawString(IIf(Len(strShengbi(3)) > 0, strShengbi(3) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                '***************************************************************************************
                Y += 85
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                rectt.Height = 85
                rectt.Width = cwdylie ' 算出一个单元格的宽度
                rectt.X = Pleft
                rectt.Y = Y + 8
                ev.Graphics.DrawString(IIf(Len(strShengbi(4)) > 0, strShengbi(4) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)
                '*************************
                rectt.Width = cwdylie
                rectt.X = Pleft + cwdylie
                rectt.Y = Y + 8
                ev.Graphics.DrawString(IIf(Len(strShengbi(5)) > 0, strShengbi(5) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)
                '*************************
                rectt.Width = Pwidth - Pleft - Pright - cwdylie * 2
                rectt.X = Pleft + cwdylie * 2
                rectt.Y = Y + 8
                ev.Graphics.DrawString(IIf(Len(strShengbi(6)) > 0, strShengbi(6) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, rectt, sf)
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                Y += 85
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 30
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("第" & pageNum & "页", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 20
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@mail.example;QQ:12345678", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)

                ' pageNum is raised before the check. With four contracts it becomes 2 and is then
                ' set back to 1 below, so the next rendering starts with the form again.
                pageNum += 1
                ' The list page follows whenever more than six contracts belong to this
                ' settlement.
                If dtHetong.Rows.Count > 6 Then
                    ev.HasMorePages = True
                Else
                    pageNum = 1
                End If


            Else
                ' This is a list page: the header is repeated, and the contract rows are listed 30
                ' a page in the remaining height of the page.
                strSQL = "select crdate, wkid, pjid from jiesuanlist where ID = " & Me.intJiesuanid

                ' The list page reads only the date, work and project IDs. It does not need the
                ' amounts.
                dt = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSQL)
                workid = dt.Rows(0)("wkid")
                pjid = dt.Rows(0)("pjid")

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 30
                rectt.X = Pleft
                rectt.Y = Y + 25
                Y += 55

                ' As on the other list pages, the project's 甲方ID leads to the heading name.
                ' Neither lookup has a placeholder row.
                dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name,甲方ID from project where id = " & pjid)
                dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtfjf.Rows(0)("甲方ID"))
                ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("黑体", 16, FontStyle.Bold), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 60
                rectt.X = Pleft
                rectt.Y = Y
                Y = Y + 60
                ev.Graphics.DrawString("工程结算内容列表附表", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Near
                rectt.Width = 380
                rectt.Height = 30
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算编号:" & MyStringLen(intJiesuanid, 10, "0"c) & "   工程编号:" & workid, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Far
                rectt.Width = -380 + Me.Pwidth - pleft - pright
                rectt.Height = 30
                rectt.X = Pleft + 380
                rectt.Y = Y
                Y = Y + 30
                ev.Graphics.DrawString("日期:" & CDate(dt.Rows(0)!crdate).ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

                '******************************************************************************************************************************

                sf.Alignment = StringAlignment.Near
                rectt.Height = 40
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("合同编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim dtwk As DataTable
                dtwk = (New YGData.MyData(gApp)).GetSqlDataByQuick("select id, code, name, yfid from work where id = " & workid)
                If dtwk.Rows.Count <= 0 Then
                    dr = dtwk.Rows.Add
                    dr(0) = 0
                    dr(1) = ""
                    dr(2) = 0
                End If

                Dim dtpj As DataTable
                dtpj = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from project where id = " & pjid)
                If dtpj.Rows.Count <= 0 Then
                    dr = dtpj.Rows.Add
                    dr(0) = ""
                End If

                rectt.Width = 120
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtwk.Rows(0)(1), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = 90
                rectt.X = Pleft + 90 + 120
                rectt.Y = Y
                ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -300 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90 + 120 + 90
                rectt.Y = Y
                Y = Y + 40
                ev.Graphics.DrawString(dtpj.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                sf.Alignment = StringAlignment.Near
                rectt.Height = 40
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtwk.Rows(0)(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y += 40
                sf.Alignment = StringAlignment.Near
                rectt.Height = 40
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("承 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim dtyf As DataTable
                dtyf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtwk.Rows(0)!yfid)
                If dtyf.Rows.Count <= 0 Then
                    dr = dtyf.Rows.Add
                    dr(0) = ""
                End If

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtyf.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y += 40
                sf.Alignment = StringAlignment.Center
                ' The contents box fills the page down to 22 above the footer, the same as the
                ' standalone list pages.
                rectt.Height = Pheigh - Pbottom - Y - 15 - 7
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算内容", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim sqlHetong, txtHetong As String
                sqlHetong = "select code, name, type from CONTRACT where type < 3 and jsID = " & Me.intJiesuanid & " order by type, ID"
                ' The contracts are queried again on every list page, so each page sees the
                ' current rows of CONTRACT.
                dtHetong = (New YGData.MyData(gApp)).GetSqlDataByQuick(sqlHetong)
                txtHetong = "本结算包含的合同、补充协议及签证等："


                ' Page N lists rows (N-2)*30 through min(count, (N-1)*30)-1. With 40 rows, page 2
                ' shows rows 0 to 29 and page 3 shows rows 30 to 39, so the first six appear again
                ' on page 2.
                For i As Integer = (pageNum - 2) * ListRows To Math.Min(dtHetong.Rows.Count, (pageNum - 1) * ListRows) - 1
                    dr = dtHetong.Rows(i)
                    Select Case dr(2)
                        Case 0
                            txtHetong = txtHetong & vbCrLf & "  ●主合同 (" & dr(0) & "): " & dr(1)
                        Case 1
                            txtHetong = txtHetong & vbCrLf & "  ●补充协议(" & dr(0) & "): " & dr(1)
                        Case 2
                            txtHetong = txtHetong & vbCrLf & "  ●其它签证(" & dr(0) & "): " & dr(1)
                        Case 3
                            txtHetong = txtHetong & vbCrLf & "  ●辅助项(" & dr(0) & "): " & dr(1)
                    End Select
                Next
                ' This uses the same test as the page-advance check below, so the "continued" line
                ' appears exactly when another page follows.
                If dtHetong.Rows.Count > (pageNum - 1) * ListRows Then
                    txtHetong = txtHetong & vbCrLf & "（未完...续下页）"
                Else
                    txtHetong = txtHetong & vbCrLf & "（以下无结算内容）"
                End If

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                ' The text area starts 7 below the frame top and has the same height as the frame.
                ' It reaches 7 lower than the frame, into the 15-unit gap above the footer.
                rectt.Height = Pheigh - Pbottom - Y - 15 - 7
                rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
                rectt.X = Pleft + 90 + 7
                rectt.Y = Y + 7
                ev.Graphics.DrawString(txtHetong, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)


                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 30
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("第" & pageNum & "页", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 20
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@mail.example;QQ:12345678", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)

                ' After the last list page, resetting to 1 lets a later rendering of the same
                ' document, such as printing after the preview, start again with the approval form.
                If dtHetong.Rows.Count > (pageNum - 1) * ListRows Then
                    pageNum += 1
                    ev.HasMorePages = True
                Else
                    pageNum = 1
                End If
            End If
        Catch exp As Exception
            MsgBox(exp.ToString, MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens a preview of the settlement agreement. The first page holds amounts, agreement text
    ''' and signature boxes. List pages of 30 contracts each follow when more than six exist.
    ''' </summary>
    Public Sub PrintJiesuanXieyi(_Jiesuanid As Integer)
        ' The same preview flow as PrintJiesuanShenpibiao, with a single fixed handler and no
        ' settlement-existence check before opening the preview.
        Try
            ' The reset comes first so that the first PrintPage call draws the agreement page,
            ' even if an earlier preview stopped partway through.
            pageNum = 1
            Me.intJiesuanid = _Jiesuanid
            ' As in the other print method, the handler is removed once the preview is closed.
            AddHandler PrintDoc.PrintPage, AddressOf PrintJiesuanXieyi_PrintPage

            '设定纸张高宽
            With Me.PrintDoc.DefaultPageSettings
                ' The page size and margins are computed the same way as in
                ' PrintJiesuanShenpibiao. Any change to one copy must be made to the other.
                If _PrintSet.PXY Then
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If
                '设定页边距
                If _PrintSet.PIsCut Then
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), .PrintableArea.Left + .Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - .PrintableArea.Right + .Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom)
                Else
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), .PrintableArea.Left + .Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - .PrintableArea.Right + .Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom)
                End If
            End With

            ' The preview form receives the document and the settings, then renders through
            ' PrintJiesuanXieyi_PrintPage while the dialog is open.
            Dim ptForm As MyPrinter = New MyPrinter()
            ptForm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
            ptForm.WindowState = FormWindowState.Maximized
            ptForm.ptSet = _PrintSet
            ptForm.LoadDoc(PrintDoc)
            ' The page picker starts at 1 and receives only the entry 1, as in the other print
            ' method.
            ptForm.Tsb3.Text = CStr(ptForm.PrintPreviewControl1.StartPage + 1)
            For PG As Integer = 1 To 1
                ptForm.Tsb3.Items.Add(PG)
            Next
            ' Blocks until the preview closes. Every page of this document is rendered during this
            ' call.
            ptForm.ShowDialog()
            ptForm.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintJiesuanXieyi_PrintPage


        Catch exp As Exception
            ' Errors are shown and swallowed, so the caller cannot tell whether the preview ran.
            MsgBox(exp.ToString, MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws the settlement agreement. Page 1 holds the header, up to six contract lines, the
    ''' amount, the agreement text from tag2 and two signature boxes. Later pages list the contracts
    ''' 30 at a time, using the rows that page 1 stored in the dtHetong field.
    ''' </summary>
    Private Sub PrintJiesuanXieyi_PrintPage(sender As Object, ev As Drawing.Printing.PrintPageEventArgs)
        Try
            Dim Y As Integer = Ptop
            Dim sf As StringFormat = New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim rectt As Rectangle = New Rectangle()
            Dim pn As Pen = New Pen(Brushes.Black, 1.0F)
            Dim strHead, strSQL, strLine, strText As String

            Dim workid As Integer
            Dim pjid As Integer

            ' The first page is the agreement. Every later page is a list page, which relies on
            ' the rows page 1 loaded in the same rendering.
            If pageNum = 1 Then
                strSQL = "select jiesuanlist.id,jiesuanlist.text,jiesuanlist.jine,jiesuanlist.Accuracy,jiesuanlist.tag,jiesuanlist.crdate,convert(nvarchar(13),Userx.id) + '-' + Userx.text," & _
                         " jiesuanlist.isapply,jiesuanlist.ok,jiesuanlist.备注,jiesuanlist.wkid,jiesuanlist.pjid" & _
                         " from jiesuanlist left join Userx on jiesuanlist.userid=Userx.id where jiesuanlist.ID=" & Me.intJiesuanid

                ' These locals are declared inside the branch, so the list branch declares its own
                ' and shares nothing with this one except the dtHetong field.
                Dim dtjiesuan, dt, dtfjf As DataTable
                Dim dr As DataRow
                dtjiesuan = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSQL)
                workid = dtjiesuan.Rows(0)("wkid")
                pjid = dtjiesuan.Rows(0)("pjid")
                dt = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name,甲方ID from project where id = " & pjid)
                If dt.Rows.Count <= 0 Then
                    dr = dt.Rows.Add
                    dr(0) = ""
                    dr(1) = 0
                End If
                dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dt.Rows(0).Item("甲方ID"))
                If dtfjf.Rows.Count <= 0 Then
                    dr = dtfjf.Rows.Add
                    dr(0) = ""
                End If

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 30
                rectt.X = Pleft
                ' This heading is smaller than on the other forms and is drawn 5 above the top
                ' margin. Y then moves 30 past it.
                rectt.Y = Y - 5
                Y = Y + 30
                ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("黑体", 14, FontStyle.Bold), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 55
                rectt.X = Pleft
                rectt.Y = Y
                Y = Y + 55
                ev.Graphics.DrawString("建 设 工 程 结 算 书", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, rectt, sf)


                sf.Alignment = StringAlignment.Near
                rectt.Width = 380
                rectt.Height = 35
                rectt.X = Pleft
                rectt.Y = Y
                ' The raw ID is printed without MyStringLen, unlike the approval forms.
                ev.Graphics.DrawString("结算编号:" & dtjiesuan.Rows(0)("id") & "   工程编号:" & workid, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Far
                rectt.Width = -380 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 380
                rectt.Y = Y
                Y = Y + 35
                ' crdate is concatenated as is, so CStr's Date formatting applies. This can
                ' include a time, unlike the ToShortDateString used on the other forms.
                ev.Graphics.DrawString("编制日期:" & dtjiesuan.Rows(0)("crdate"), New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

                '******************************************************************************************************************************

                sf.Alignment = StringAlignment.Center
                ' Agreement rows are 42 high with centred labels. The value column is 180 wide,
                ' and the project cell takes the rest after 360.
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("合同编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim dtwk As DataTable
                dtwk = (New YGData.MyData(gApp)).GetSqlDataByQuick("select id, code, name, yfid from work where id = " & workid)
                If dtwk.Rows.Count <= 0 Then
                    dr = dtwk.Rows.Add
                    dr(0) = 0
                    dr(1) = ""
                    ' When the work record is missing, its name column gets the settlement amount
                    ' so that Rows(0) exists.
                    dr(2) = dtjiesuan.Rows(0)("jine")
                End If

                sf.Alignment = StringAlignment.Near
                rectt.Width = 180
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtwk.Rows(0)(1), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Center
                rectt.Width = 90
                rectt.X = Pleft + 90 + 180
                rectt.Y = Y
                ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                rectt.Width = -360 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90 + 180 + 90
                rectt.Y = Y
                Y = Y + 42
                ev.Graphics.DrawString(dt.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)
                '******************************************************************************************************************************
                sf.Alignment = StringAlignment.Center
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                Y = Y + 42
                ev.Graphics.DrawString(dtwk.Rows(0)(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)
                '******************************************************************************************************************************
                sf.Alignment = StringAlignment.Center
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("发 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ' 发包方 reuses the name found from the project's 甲方ID, read before dtfjf is
                ' overwritten below.
                ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y = Y + 42
                sf.Alignment = StringAlignment.Center
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("承 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                ' dtfjf is reused for the contractor name. This works only because the 发包方 cell
                ' has already been drawn from its earlier value.
                dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtwk.Rows(0)!yfid)
                If dtfjf.Rows.Count <= 0 Then
                    dr = dtfjf.Rows.Add
                    dr(0) = ""
                End If
                sf.Alignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                Y = Y + 42
                ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)
                '******************************************************************************************************************************
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                ' The contents box is 300 high, with the text area inset 7 and 293 high. It holds
                ' up to six contract lines plus the heading and closing lines.
                rectt.Height = 300
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算内容", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim sqlHetong, txtHetong As String
                sqlHetong = "select code, name, type from CONTRACT where type < 3 and jsID = " & dtjiesuan.Rows(0)("id") & " order by type, ID"
                ' This fills the field, not a local. The list branch reads it on later pages
                ' without querying again.
                dtHetong = (New YGData.MyData(gApp)).GetSqlDataByQuick(sqlHetong)
                txtHetong = "本结算包含的合同、补充协议及签证等："

                For i As Integer = 0 To Math.Min(dtHetong.Rows.Count, 6) - 1
                    dr = dtHetong.Rows(i)
                    Select Case dr(2)
                        Case 0
                            txtHetong = txtHetong & vbCrLf & "  ●主合同 (" & dr(0) & "): " & dr(1)
                        Case 1
                            txtHetong = txtHetong & vbCrLf & "  ●补充协议(" & dr(0) & "): " & dr(1)
                        Case 2
                            txtHetong = txtHetong & vbCrLf & "  ●其它签证(" & dr(0) & "): " & dr(1)
                        Case 3
                            txtHetong = txtHetong & vbCrLf & "  ●辅助项(" & dr(0) & "): " & dr(1)
                    End Select
                Next
                ' More than six contracts leaves a pointer to the list pages. Otherwise the box
                ' ends with the 以下无结算内容 line.
                If dtHetong.Rows.Count > 6 Then
                    txtHetong = txtHetong & vbCrLf & "（未完 ... 明细详见附表）"
                Else
                    txtHetong = txtHetong & vbCrLf & "（以下无结算内容）"
                End If

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                rectt.Height = 293
                rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
                rectt.X = Pleft + 90 + 7
                rectt.Y = Y + 7
                Y = Y + 300
                ev.Graphics.DrawString(txtHetong, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)


                '******************************************************************************************************************************
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 50
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算金额:" & vbCrLf & "(人民币)", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                rectt.Width = 180
                rectt.X = Pleft + 90
                rectt.Y = Y
                ' MyFormat is called with True here and with False on the approval forms, and the
                ' ￥ sign is added in front.
                ev.Graphics.DrawString("￥" & MyFormat(CDbl(dtjiesuan.Rows(0)("jine")), 2, True), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Center
                rectt.Width = 70
                rectt.X = Pleft + 90 + 180
                rectt.Y = Y
                ev.Graphics.DrawString("大写:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                ' The last cell takes the width left after 90 + 180 + 70. For example, 747 usable
                ' leaves 407.
                rectt.Width = -340 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90 + 180 + 70
                rectt.Y = Y
                Y = Y + 50
                ev.Graphics.DrawString(SMprint.DxNumber(CDbl(dtjiesuan.Rows(0)("jine"))), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                sf.Alignment = StringAlignment.Center
                ' The agreement box is 190 high. Its text area starts 7 lower and is 183 high.
                rectt.Height = 190
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算协议", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
                rectt.Height = 183
                rectt.X = Pleft + 90 + 7
                rectt.Y = Y + 7
                Y = Y + 190
                Dim dttxt As DataTable
                ' The agreement text is read from tag2 with its own query. A missing row falls
                ' back to an empty string.
                dttxt = (New YGData.MyData(gApp)).GetSqlDataByQuick("select tag2 from jiesuanList where id = " & dtjiesuan.Rows(0)!id)
                If dttxt.Rows.Count <= 0 Then
                    dr = dttxt.Rows.Add
                    dr(0) = ""
                End If
                ev.Graphics.DrawString(dttxt.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)

                '******************************************************************************************************************************
                Dim cwdylie As Integer
                ' Two equal signature columns. 747 / 2 = 373.5 is assigned to an Integer, which
                ' rounds to the even 374, so the right column gets 373.
                cwdylie = (Pwidth - Pleft - Pright) / 2
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                ' Both signature boxes stretch down to 15 above the footer, so their height
                ' depends on how much space the blocks above left.
                rectt.Height = Pheigh - Pbottom - Y - 15
                rectt.Width = cwdylie
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString(vbCrLf & vbCrLf & "  发包方盖章" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "  发包方签字" & vbCrLf & vbCrLf & vbCrLf & "  日期: ", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)
                ' The right box takes whatever the left one did not, so the two add up to the full
                ' usable width.
                rectt.Width = 0 - cwdylie + Me.Pwidth - pleft - pright
                rectt.X = Pleft + cwdylie
                rectt.Y = Y
                ev.Graphics.DrawString(vbCrLf & vbCrLf & "  承包方盖章" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "  承包方签字" & vbCrLf & vbCrLf & vbCrLf & "  日期: ", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 30
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("第" & pageNum & "页", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 30
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@mail.example;QQ:12345678", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)

                ' With six or fewer contracts, pageNum is never raised and stays 1. The next
                ' rendering starts on the agreement again without a reset.
                If dtHetong.Rows.Count > 6 Then
                    pageNum += 1
                    ev.HasMorePages = True
                End If
            Else
                ' This branch builds the header from the settlement record. It takes contract rows
                ' only from the dtHetong field filled by page 1.
                strSQL = "select crdate, wkid, pjid from jiesuanlist where ID = " & Me.intJiesuanid

                Dim dtjiesuan, dt, dtfjf As DataTable
                Dim dr As DataRow
                dt = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSQL)
                workid = dt.Rows(0)("wkid")
                pjid = dt.Rows(0)("pjid")

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 30
                rectt.X = Pleft
                ' Unlike the agreement page, this heading is drawn at the top margin itself, and Y
                ' moves 30 below it.
                rectt.Y = Y
                dtfjf = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name,甲方ID from project where id = " & pjid)
                Dim dt1 As DataTable
                ' The heading name comes from the project's 甲方ID. This lookup has no placeholder
                ' row.
                dt1 = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtfjf.Rows(0)("甲方ID"))
                ev.Graphics.DrawString(dt1.Rows(0)(0), New Font("黑体", 16, FontStyle.Bold), Brushes.Black, rectt, sf)
                Y = Y + 30

                sf.Alignment = StringAlignment.Center
                rectt.Width = Me.Pwidth - pleft - pright
                rectt.Height = 60
                rectt.X = Pleft
                rectt.Y = Y
                Y = Y + 60
                ev.Graphics.DrawString("工程结算内容列表附表", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Near
                rectt.Width = 380
                rectt.Height = 35
                rectt.X = Pleft
                rectt.Y = Y
                ' As on the agreement page, the ID and crdate are printed unformatted.
                ev.Graphics.DrawString("结算编号:" & intJiesuanid & "   工程编号:" & workid, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Far
                rectt.Width = -380 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 380
                rectt.Y = Y
                ev.Graphics.DrawString("编制日期:" & dt.Rows(0)("crdate"), New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectt, sf)
                Y = Y + 35
                '******************************************************************************************************************************
                sf.Alignment = StringAlignment.Center
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("合同编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim dtwk As DataTable
                dtwk = (New YGData.MyData(gApp)).GetSqlDataByQuick("select id, code, name, yfid from work where id = " & workid)
                If dtwk.Rows.Count <= 0 Then
                    dr = dtwk.Rows.Add
                    dr(0) = 0
                    dr(1) = ""
                    dr(2) = ""
                End If

                sf.Alignment = StringAlignment.Near
                rectt.Width = 180
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtwk.Rows(0)(1), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Center
                rectt.Width = 90
                rectt.X = Pleft + 90 + 180
                rectt.Y = Y
                ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                rectt.Width = -360 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90 + 180 + 90
                rectt.Y = Y
                ' dtfjf still holds the project row here, so its first column prints the project
                ' name in the 所属项目 cell.
                ev.Graphics.DrawString(dtfjf.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y = Y + 42
                sf.Alignment = StringAlignment.Center
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dtwk.Rows(0)(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                '******************************************************************************************************************************
                Y = Y + 42
                sf.Alignment = StringAlignment.Center
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("发 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                sf.Alignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                Dim dt2 As DataTable
                ' The project's 甲方ID is looked up again for the 发包方 cell. Unlike dt1 above, this
                ' result falls back to an empty name.
                dt2 = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtfjf.Rows(0)("甲方ID"))
                If dt2.Rows.Count <= 0 Then
                    dr = dt2.Rows.Add
                    dr(0) = ""
                End If
                ev.Graphics.DrawString(dt2.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)
                '******************************************************************************************************************************
                Y = Y + 42
                sf.Alignment = StringAlignment.Center
                rectt.Height = 42
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("承 包 方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                ' dt2 is reused for the contractor, after the 发包方 cell has been drawn from its
                ' previous contents.
                dt2 = (New YGData.MyData(gApp)).GetSqlDataByQuick("select name from danweiku where id = " & dtwk.Rows(0)!yfid)
                If dt2.Rows.Count <= 0 Then
                    dr = dt2.Rows.Add
                    dr(0) = ""
                End If
                sf.Alignment = StringAlignment.Near
                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawString(dt2.Rows(0)(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                Y = Y + 42
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                ' The contents box runs to 15 above the footer line. The text area below is 7
                ' shorter and starts 7 lower.
                rectt.Height = Pheigh - Pbottom - Y - 15
                rectt.Width = 90
                rectt.X = Pleft
                rectt.Y = Y
                ev.Graphics.DrawString("结算内容", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)
                ev.Graphics.DrawRectangle(pn, rectt)

                rectt.Width = -90 + Me.Pwidth - pleft - pright
                rectt.X = Pleft + 90
                rectt.Y = Y
                ev.Graphics.DrawRectangle(pn, rectt)

                Dim txtHetong As String = "本结算包含的合同、补充协议及签证等："
                ' Page N lists rows (N−2)*30 through (N−1)*30−1, so page 2 shows rows 0 to 29 and
                ' page 3 rows 30 to 59, as many as fit the box. The list restarts at row 0, so the up
                ' to six rows shown on the first page appear again here.
                For i As Integer = (pageNum - 2) * ListRows To (pageNum - 1) * ListRows - 1
                    ' The last list page usually holds fewer than 30 rows. Leaving the loop at the
                    ' end of the table keeps Rows(i) from being read past its last index.
                    If i > dtHetong.Rows.Count - 1 Then Exit For
                    dr = dtHetong.Rows(i)
                    Select Case dr(2)
                        Case 0
                            txtHetong = txtHetong & vbCrLf & "  ●主合同 (" & dr(0) & "): " & dr(1)
                        Case 1
                            txtHetong = txtHetong & vbCrLf & "  ●补充协议(" & dr(0) & "): " & dr(1)
                        Case 2
                            txtHetong = txtHetong & vbCrLf & "  ●其它签证(" & dr(0) & "): " & dr(1)
                        Case 3
                            txtHetong = txtHetong & vbCrLf & "  ●辅助项(" & dr(0) & "): " & dr(1)
                    End Select
                Next

                ' This uses the same condition as the page-advance check below, so the "continued"
                ' line is printed exactly when another list page will follow.
                If (pageNum - 1) * ListRows < dtHetong.Rows.Count Then
                    txtHetong = txtHetong & vbCrLf & "（未完... ，续下页）"
                Else
                    txtHetong = txtHetong & vbCrLf & "（以下无结算内容）"
                End If
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near
                ' With LineLimit, any lines beyond the box are dropped, so more than about
                ' ListRows lines in this box would not all show.
                rectt.Height = Pheigh - Pbottom - Y - 15 - 7
                rectt.Width = -90 + Me.Pwidth - pleft - pright - 7
                rectt.X = Pleft + 90 + 7
                rectt.Y = Y + 7
                ev.Graphics.DrawString(txtHetong, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectt, sf)

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 30
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("第" & pageNum & "页", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Center
                rectt.Height = 30
                rectt.Width = Pwidth - Pleft - Pright
                rectt.X = Pleft
                rectt.Y = Pheigh - Pbottom
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@mail.example;QQ:12345678", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectt, sf)

                ' The list pages go on while rows remain past this page's block. With 70 rows,
                ' page 2 checks 30 < 70 and page 3 checks 60 < 70, so page 4 prints rows 60 to
                ' 69; then 90 < 70 fails and pageNum returns to 1 for the next rendering. With
                ' 7 rows, page 2 checks 30 < 7, so it is the last page.
                If (pageNum - 1) * ListRows < dtHetong.Rows.Count Then
                    pageNum += 1
                    ev.HasMorePages = True
                Else
                    pageNum = 1
                End If
            End If
        Catch exp As Exception
            MsgBox(exp.ToString, MsgBoxStyle.OkOnly, "温馨提示")
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Sets disposedValue on the first call and does nothing on later calls. The disposing branch
    ''' releases nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' Set whether or not disposing is True, so any later call finds the flag already set.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
    End Sub
#End Region

End Class
End Namespace
