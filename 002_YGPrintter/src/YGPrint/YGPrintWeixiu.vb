Imports System.Drawing.Printing
Imports YGAppSettingClass
Imports YGCoUserClass
Imports YGData
Imports YGSubs

Namespace YGPrint

''' <summary>
''' One instance holds one PrintDocument plus per-call state: record ids, page size and margins. Use
''' it in this order: construct, assign PrintSet, then call one Print method at a time, because all
''' four handlers read the same margin fields and the Print methods overwrite them.
''' </summary>
Public Class YGPrintWeixiu
    '默认的页边距
    ' 用于测量的纸张相关参数“像素”：页面宽度、起始左偏移 白纸的边缘。 而测量所有位置时都需要从白纸边缘开始，而不是从可打印区域边缘开始。
    Private Pleft As Integer
    ''' <summary>
    ''' Pleft, Ptop, Pright and Pbottom are the layout margins. Each is the larger of the configured
    ''' margin (after SMprint.CInch) and the printer's hardware offset plus the 10-unit page margin.
    ''' They are recomputed on every Print call and read only by the PrintPage handlers.
    ''' </summary>
    Private Ptop As Integer
    Private Pright As Integer
    Private Pbottom As Integer
    ''' <summary>
    ''' Pwidth and Pheigh are the paper size as laid out, already swapped for landscape, so the
    ''' usable content width on every form is Pwidth - Pleft - Pright.
    ''' </summary>
    Private Pwidth As Integer '总宽
    Private Pheigh As Integer '总高
    ''' <summary>
    ''' Set by PrintWeixiuShenqingbiao and read by its handler, which selects the weixiumulu row
    ''' with this id and then the weixiu rows whose pid equals that row's id.
    ''' </summary>
    Private intWxpid As Integer ' 用于打印的维修请款单
    ''' <summary>
    ''' Set by PrintWeixiuZhifuShenqingbiao; its handler follows the weixiuZhifu row's wxid to
    ''' weixiumulu, and that row's yfid to danweiku.
    ''' </summary>
    Private intWxZhifuId As Integer '用于指定打印支付款项

    ''' <summary>
    ''' Shared by both complaint forms: PrintToushuDan and PrintToushuChuzhiDan each overwrite it
    ''' before the preview opens, and both handlers select the 售后维修 row with this id.
    ''' </summary>
    Private _tsid As Integer '用于存储投诉单ID

    '**************************报表变量*************************
    Private PrintDoc As PrintDocument
    ''' <summary>
    ''' Kept after PrintSet so the Print methods can read orientation, the PIsCut flag and margin
    ''' values, and so it can be handed to the preview form as ptSet.
    ''' </summary>
    Private _PrintSet As YGPrintSettings.PrintSettings
    '******************************用于数据操作的新建全局****************************
    Dim gApp As YGAppSettingClass.YGAppSetting
    Dim gUser As YGCoUserClass.YGCoUser
    Dim ygSub As YGSubs.YGSub
    ''' <summary>
    ''' Read once from the server when the instance is created. It fills the default crdate on the
    ''' request form and is printed as the print date on both complaint forms, so a long-lived
    ''' instance keeps printing its creation time.
    ''' </summary>
    Dim myNow As Date

    '*********初始化赋值*************
    Public Sub New(ByVal _gApp As YGAppSettingClass.YGAppSetting, ByVal _gUser As YGCoUserClass.YGCoUser)

        gApp = _gApp
        gUser = _gUser
        ' YGSub is built from the same app and user objects; in this class it is used only to
        ' fetch the server time.
        ygSub = New YGSub(gApp, gUser)
        myNow = ygSub.GetServerTime
        ' Runs before any handler calls an SMprint helper, so SMprint.Geshihua already holds the
        ' user's GeShiHua value when pages are drawn.
        SMprint.Geshihua = YGCoUserClass.YGCoUser.GeShiHua
    End Sub
    '*********定义纸张及页边距*************
    Public Property PrintSet() As YGPrintSettings.PrintSettings
        Get
            Return _PrintSet
        End Get
        Set(ByVal value As YGPrintSettings.PrintSettings)
            ' Each assignment replaces the previous PrintDocument with a new one, so a handler
            ' attached to the old document does not carry over. Assign PrintSet before calling a
            ' Print method, not while a preview is open.
            _PrintSet = value
            PrintDoc = New PrintDocument()
            '命名文档
            PrintDoc.DocumentName = "工程维修表"
            '页余量仅用于页边距所指定的区域
            PrintDoc.OriginAtMargins = False

            ' A new PrinterSettings aimed at the printer named in PrintName. pgs is taken from its
            ' DefaultPageSettings, so the paper list and default page belong to that printer.
            Dim ps As New PrinterSettings
            '打印机名称
            ps.PrinterName = _PrintSet.PrintName
            ' pgs is changed below (paper, margins, orientation) and then becomes the document's
            ' DefaultPageSettings.
            Dim pgs As PageSettings = ps.DefaultPageSettings
            '设置纸张大小
            Dim find As Boolean = False
            Dim findindex As Integer = 0
            Dim aSize As System.Drawing.Printing.PaperSize
            ' Copies the printer's paper sizes into an array whose indexes match PaperSizes, so
            ' findindex can be used on the collection afterwards. Example: with sizes Letter, A4,
            ' A5 and PName "A4", the loop stops at i = 1.
            Dim sizes(ps.PaperSizes.Count - 1) As System.Drawing.Printing.PaperSize
            ps.PaperSizes.CopyTo(sizes, 0)
            With ps
                For i As Integer = 0 To sizes.Count - 1                 ' 所有的纸
                    aSize = sizes(i)
                    ' The first entry whose PaperName equals PName is used; later entries with the
                    ' same name are never examined.
                    If aSize.PaperName = _PrintSet.PName Then    '如果找到了
                        findindex = i
                        find = True
                        Exit For
                    End If
                Next

                ' A named match keeps the printer's own paper definition, including its paper
                ' kind, instead of building a custom size.
                If find Then
                    pgs.PaperSize = .PaperSizes(findindex)
                Else
                    ' With no named match, a custom PaperSize is built from PWidth and PHeight
                    ' passed through SMprint.CInch. PaperSize takes width and height in hundredths
                    ' of an inch. The values stay portrait here because Landscape is applied
                    ' separately below.
                    pgs.PaperSize = New PaperSize(_PrintSet.PName, CInt(SMprint.CInch(_PrintSet.PWidth, False)), CInt(SMprint.CInch(_PrintSet.PHeight, False)))
                End If

                '设置份数
                .Copies = _PrintSet.Copys
            End With
            ' Debug.Print compiles only into debug builds. This trace and the one after the
            ' assignment show the paper width chosen here and the width the document finally
            ' holds.
            Debug.Print("指定纸型后纸张宽度" & pgs.PaperSize.Width)
            ' 纸张方向
            With pgs
                '设置页边距
                .Margins = New Margins(10, 10, 10, 10)
                ' Orientation comes from PXY. The Print methods swap Pwidth and Pheigh on the same
                ' flag, so both read the same PrintSet. The 10-unit margins set just above are
                ' added to the hardware offsets in those methods' margin calculation.
                .Landscape = _PrintSet.PXY
            End With
            ' pgs came from ps, so the printer settings and default page settings assigned to the
            ' document refer to the same printer.
            PrintDoc.PrinterSettings = ps
            PrintDoc.DefaultPageSettings = pgs
            Debug.Print("赋值给文档后纸张宽度" & PrintDoc.DefaultPageSettings.PaperSize.Width)
        End Set
    End Property
#Region "打印维修单"
    ''' <summary>
    ''' Previews the maintenance request approval sheet for weixiumulu row _wxpid. The id is passed
    ''' through intWxpid because the PrintPage handler has no parameter for it. The handler is
    ''' attached only while the modal preview is open, so after a normal close the next Print
    ''' method's handler is the only one on the shared PrintDoc.
    ''' </summary>
    Public Sub PrintWeixiuShenqingbiao(ByVal _wxpid As Integer)
        Try
            ' Must be set before the preview opens, because the handler reads intWxpid each time
            ' the page is rendered.
            intWxpid = _wxpid '全局赋值
            AddHandler PrintDoc.PrintPage, AddressOf PrintWeixiuShenqingbiao_PrintPage
            Dim frmPrintView1 As MyPrinter
            ' PrintableArea and Margins come from the document's DefaultPageSettings and are in
            ' hundredths of an inch, the unit the computed margins are compared against.
            With PrintDoc.DefaultPageSettings
                ' 纸张尺寸
                If _PrintSet.PXY Then
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                Else
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                End If
                '设置纸张的边缘大小,此处还是需要使用系统中设置的值
                If _PrintSet.PIsCut Then
                    ' With PIsCut, PLeftRight is added to both the left and right configured
                    ' margins before conversion; top and bottom are the same in both branches.
                    ' Each side takes the larger of the configured value and the hardware offset
                    ' plus the 10-unit margin.
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    ' The right hardware offset is the distance from the printable area's right
                    ' edge to the paper width. For example, with Pwidth 827, PrintableArea.Right
                    ' 810 and Margins.Right 10 it is 827 - 810 + 10 = 27, so a configured right
                    ' margin that converts to 20 is raised to 27.
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    ' The bottom uses the same rule on the height: Pheigh minus
                    ' PrintableArea.Bottom plus Margins.Bottom, or the configured bottom margin if
                    ' that is larger.
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                Else
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    ' Without PIsCut the configured left and right margins are used as they are,
                    ' still raised to the hardware offset when they are smaller.
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                End If
            End With

            ' The preview form opens maximised and receives the same PrintSettings object as
            ' ptSet.
            frmPrintView1 = New MyPrinter With {
                .AutoSizeMode = AutoSizeMode.GrowOnly,
                .WindowState = FormWindowState.Maximized,
                .ptSet = _PrintSet
                   }

            ' After LoadDoc receives PrintDoc, the handler attached above draws the page whenever
            ' the document is rendered from this form. It reads the margin and id fields set
            ' earlier in this method.
            frmPrintView1.LoadDoc(PrintDoc)
            ' StartPage is zero-based, so adding 1 shows the first page as 1. The loop then adds
            ' exactly one entry, because each handler draws a single page and never sets
            ' HasMorePages.
            frmPrintView1.Tsb3.Text = frmPrintView1.PrintPreviewControl1.StartPage + 1
            For i = 1 To 1
                frmPrintView1.Tsb3.Items.Add(i)
            Next
            ' ShowDialog blocks until the preview is closed, so every preview and print made from
            ' the dialog runs with this handler attached.
            frmPrintView1.ShowDialog()
            ' Only the form is disposed; PrintDoc stays for the next Print call.
            frmPrintView1.Dispose()
            ' RemoveHandler with the same AddressOf target on the same instance removes the
            ' delegate added above.
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintWeixiuShenqingbiao_PrintPage

        Catch ex As Exception
            ' Any exception here, including one caused by a missing PrintSet, is shown with its
            ' full text, and the method returns without previewing.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the request sheet for intWxpid. One weixiumulu row supplies the serial id, date, code,
    ''' name, summary (tag) and amount (bjine); the weixiu rows with that pid supply the content
    ''' list. Each band sets rect, draws text and usually a border, then advances top by the band
    ''' height. The fixed heights add up to 1072 below Ptop with no page break.
    ''' </summary>
    Private Sub PrintWeixiuShenqingbiao_PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)
        Try
            Dim top As Integer = Ptop
            ' LineLimit keeps only lines that fit entirely inside each rect, so overflowing text
            ' is cut at the last whole line. The one StringFormat is re-aligned before each band,
            ' so any new band must set the alignment it needs.
            Dim myStringFormat As New StringFormat With {
                .LineAlignment = StringAlignment.Center,
                .FormatFlags = StringFormatFlags.LineLimit
           }
            Dim rect As New Rectangle
            Dim blackPen As New Pen(Brushes.Black, 1)
            Dim drI As DataRow

            ' The default-row branch below fills columns by position, so this select order (id,
            ' crdate, code, text, bjine, tag, yfid) must match drI(0) to drI(6).
            Dim strsql As String = "select id, crdate, code, text, bjine, tag, yfid from weixiumulu where id = " & intWxpid
            Dim dt As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)
            ' With no matching row, a row of defaults is added so every dt.Rows(0) lookup below
            ' succeeds: id 0, date myNow, empty code, name and tag, amount 0, yfid 0. The weixiu
            ' query then asks for pid 0.
            If dt.Rows.Count > 0 Then
            Else
                drI = dt.Rows.Add
                drI(0) = 0
                drI(1) = myNow
                drI(2) = ""
                drI(3) = ""
                drI(4) = 0
                drI(5) = ""
                drI(6) = 0
            End If

            '*************************************************************公司名称头部********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            ' Content width is the paper width minus both margins. For example, Pwidth 827, Pleft
            ' 40 and Pright 27 give 760, and every full-width band below reuses this expression.
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 30
            rect.X = Pleft
            ' This 30-unit band starts 5 above Ptop and draws an empty string, so it only reserves
            ' space above the title.
            rect.Y = top - 5
            top = top + 30
            ev.Graphics.DrawString("", New Font("黑体", 14, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '*************************************************************文件头********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 55
            rect.X = Pleft
            rect.Y = top
            top = top + 55
            ev.Graphics.DrawString("物业维修申请审批表", New Font("黑体", 28, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Center
            ' The id takes a fixed 420-unit left cell and the date takes the rest, right-aligned.
            ' With a content width of 760 the date cell is 340 wide.
            rect.Width = 420
            rect.Height = 35
            rect.X = Pleft
            rect.Y = top
            ' The id is passed to MyStringLen with length 11 and fill character '0'. The payment
            ' and complaint forms use length 10.
            ev.Graphics.DrawString("维修流水号:" & (SMprint.MyStringLen(dt.Rows(0)("id"), 11, "0"c)), New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Bold), System.Drawing.Brushes.Black, rect, myStringFormat)

            '右对齐
            myStringFormat.Alignment = StringAlignment.Far
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Width = -420 + Pwidth - Pleft - Pright
            rect.X = Pleft + 420
            rect.Y = top
            top = top + 35
            ' CDate then ToShortDateString prints crdate in the current culture's short date
            ' pattern. A DBNull crdate makes CDate throw, and drawing stops here.
            ev.Graphics.DrawString("日期:" & CDate(dt.Rows(0)("crdate")).ToShortDateString, New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)

            '居中
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Height = 42  '28+10+4
            ' The field row is a four-cell grid reused on every form: a 90 label, a 120 value, a
            ' 90 label, and the remainder. The remainder is the content width minus 300, which is
            ' 460 when the content width is 760.
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("维修编号:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ' code goes through MyStringLen with length 10 and fill '0' into a 120-wide cell; text
            ' beyond the cell is clipped.
            ev.Graphics.DrawString(SMprint.MyStringLen(dt.Rows(0)("code"), 10, "0"c), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '居中
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("维修名称:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            ' Only Alignment changes here; the LineAlignment Center set above still applies.
            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            top = top + 42
            ev.Graphics.DrawString(dt.Rows(0)("text"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '****************************************************维修内容******************************'
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            ' The content band is 240 high, with a 90-wide centred label on the left and the item
            ' list to its right.
            rect.Height = 240
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("维修内容", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            ' Detail rows are those in weixiu whose pid equals this record's id, which is 0 when
            ' the default row was used.
            strsql = "select fanghao, wenti from weixiu where pid = " & dt.Rows(0)("id")
            Dim dtI As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)
            Dim txt As String
            txt = "本次维修所包含的维修内容："
            For i = 0 To dtI.Rows.Count - 1
                ' Each item becomes a numbered line "n、fanghao:wenti;", with line breaks inside
                ' wenti replaced by a full-width comma so a CRLF does not split one item. For
                ' example, rows (101, A) and (102, B) give "1、101:A;" and "2、102:B;" on separate
                ' lines.
                txt = txt & vbCrLf & i + 1 & "、" & dtI.Rows(i)(0) & ":" & dtI.Rows(i)(1).ToString.Replace(vbCrLf, "，") & ";"
            Next
            ' The end marker is added only while the text is under 500 characters (Len counts
            ' characters). A longer list prints without it, and LineLimit drops whatever does not
            ' fit the 240-high box.
            If Len(txt) < 500 Then
                txt = txt & vbCrLf & "(以下无维修内容)"
            End If
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            ' Near/Near starts the list at the top-left corner of its cell instead of centring it.
            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            top = top + 240
            ev.Graphics.DrawString(txt, New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '****************************************************维修综述******************************'
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            ' Summary band: 170 high, with the label on the left and the tag text in an inset box
            ' on the right.
            rect.Height = 170
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("维修综述" & vbCrLf & "或说明", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '****************************************************维修综述内容****************************
            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            ' The border is drawn around the full cell first. The rect is then moved 7 right and 7
            ' down and given height 163 and width minus 7, so the text stays inside the border
            ' without touching it.
            ev.Graphics.DrawRectangle(blackPen, rect)
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 163
            rect.Width = -90 + Pwidth - Pleft - Pright - 7
            rect.X = Pleft + 90 + 7
            rect.Y = top + 7
            top = top + 170
            ' Trailing spaces of tag are removed and three leading spaces are added, which indents
            ' the first line of the summary.
            txt = dt.Rows(0)("tag")
            txt = "   " & RTrim(txt)


            ev.Graphics.DrawString(txt, New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)

            '*************************************************************申报金额********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("申报金额:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ' bjine is shown through SMprint.MyFormat with 2 and False. The same value passed to
            ' DxNumber fills the wide cell labelled 大写金额 further along the row.
            ev.Graphics.DrawString(SMprint.MyFormat(dt.Rows(0)("bjine"), 2, False), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            top = top + 40

            ev.Graphics.DrawString(SMprint.DxNumber(dt.Rows(0)("bjine")), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '*************************************************************物业公司会签栏********************************************************* 
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            ' A 150-high box, bordered on all sides and holding only its caption, reserved for the
            ' property company's countersignatures.
            rect.Height = 150
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            top = top + 150
            '定义画的框框
            ev.Graphics.DrawString("物业公司会签栏:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)  '线1
            '*************************************************************金额及大小写********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            ' Approved-amount row: the same four-cell grid as the declared amount, but both value
            ' cells receive empty strings and print blank.
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("审批金额:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawString("", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            top = top + 40

            ev.Graphics.DrawString("", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '***************会签栏头*********************************************************************** 
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Height = 30
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            top = top + 30
            ' Header band for the developer countersign grid, centred and bold in 30 units.
            ev.Graphics.DrawString("开发商审核会签栏:", New Font("宋体", 10, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '*****************用于进行签字格式分布定义******************************
            Dim 签名() As String
            签名 = SMprint.读取审批人(2, 7, gApp, gUser)
            ' A quarter of the content width. '/' yields a Double that is converted to Integer
            ' with round-half-to-even: 761 / 4 = 190.25 gives 190, and 762 / 4 = 190.5 also gives
            ' 190.
            Dim weiz As Integer = (Pwidth - Pleft - Pright) / 4 '定位定出下个单元格的开始位置

            '***************第1行******************************************************************
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 100
            rect.Width = weiz
            rect.X = Pleft
            ' Text is drawn 8 below the cell top while the border is drawn at the top, so each
            ' name starts just under the line. Both use height 100.
            rect.Y = top + 8
            ' A non-empty entry prints as the name, three line breaks and "日期", leaving blank
            ' lines under the name. An empty or Nothing entry leaves the cell blank, because Len
            ' returns 0 for both.
            ev.Graphics.DrawString(IIf(Len(签名(0)) > 0, 签名(0) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            rect.Width = weiz
            rect.X = Pleft + weiz
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(1)) > 0, 签名(1) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            rect.Width = weiz
            rect.X = Pleft + weiz + weiz
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(2)) > 0, 签名(2) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            ' The fourth cell takes whatever width is left after three quarters, so rounding
            ' leaves no gap at the right edge: 761 - 3 × 190 = 191.
            rect.Width = Pwidth - Pleft - Pright - weiz * 3
            rect.X = Pleft + weiz * 3
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(3)) > 0, 签名(3) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            ' Second grid row: entries 4 to 6 in three cells.
            top = top + 100
            '***************第2行******************************************************************
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 100
            rect.Width = weiz
            rect.X = Pleft
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(4)) > 0, 签名(4) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            rect.Width = weiz
            rect.X = Pleft + weiz
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(5)) > 0, 签名(5) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            ' The last cell of the second row spans two quarters plus any rounding remainder, for
            ' example 761 - 2 × 190 = 381.
            rect.Width = Pwidth - Pleft - Pright - weiz * 2
            rect.X = Pleft + weiz * 2
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(6)) > 0, 签名(6) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            top = top + 100


            '*************************************************************备注********************************************************* 
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 30
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            ' The note is drawn 10 below the cursor while the cursor advances 40, leaving 10 free
            ' below its 30-high box.
            rect.Y = top + 10
            top = top + 40
            ev.Graphics.DrawString("        本申请表一式三份,财务部门一份,物业公司一份,成本部一份:", New Font("宋体", 9, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

            '***********************************************自定义的图例脚注*****************
            myStringFormat.Alignment = StringAlignment.Far
            myStringFormat.LineAlignment = StringAlignment.Far
            ' The footer box covers the whole margin area but is shifted 30 left and 30 down, and
            ' the text is aligned Far/Far. Its bottom-right corner therefore sits at Pwidth -
            ' Pright - 30 across and Pheigh - Pbottom + 30 down, whatever the value of top.
            rect.Height = Pheigh - Ptop - Pbottom
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft - 30
            rect.Y = Ptop + 30
            ev.Graphics.DrawString("by: 示例·工程成本与造价管理系统 Email:service@mail.example;QQ:10000001", New Font("宋体", 8, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

        Catch ex As Exception
            ' An exception while drawing shows its text in a message box; anything drawn before it
            ' stays on the page.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

#End Region

#Region "打印维修支付款项单"
    ''' <summary>
    ''' Same sequence as PrintWeixiuShenqingbiao for weixiuZhifu row _intWxZhifuId; only the stored
    ''' id field and the attached handler differ.
    ''' </summary>
    Public Sub PrintWeixiuZhifuShenqingbiao(ByVal _intWxZhifuId As Integer)
        Try
            intWxZhifuId = _intWxZhifuId '全局赋值
            AddHandler PrintDoc.PrintPage, AddressOf PrintWeixiuZhifuShenqingbiao_PrintPage
            Dim frmPrintView1 As MyPrinter
            ' The page size and margin rules repeat those of PrintWeixiuShenqingbiao; all four
            ' Print methods compute them the same way.
            With PrintDoc.DefaultPageSettings
                ' 纸张尺寸
                If _PrintSet.PXY Then
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                Else
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                End If
                '设置纸张的边缘大小,此处还是需要使用系统中设置的值
                If _PrintSet.PIsCut Then
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                Else
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                End If
            End With

            frmPrintView1 = New MyPrinter With {
                .AutoSizeMode = AutoSizeMode.GrowOnly,
                .WindowState = FormWindowState.Maximized,
                .ptSet = _PrintSet
                   }
            ' PrintDoc is loaded with only PrintWeixiuZhifuShenqingbiao_PrintPage attached,
            ' provided the earlier Print calls finished normally.
            frmPrintView1.LoadDoc(PrintDoc)
            frmPrintView1.Tsb3.Text = frmPrintView1.PrintPreviewControl1.StartPage + 1
            For i = 1 To 1
                frmPrintView1.Tsb3.Items.Add(i)
            Next
            frmPrintView1.ShowDialog()
            frmPrintView1.Dispose()
            ' Removes the handler once the dialog closes, so the next Print method draws its own
            ' form only.
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintWeixiuZhifuShenqingbiao_PrintPage

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the payment request sheet from three lookups chained by id: the weixiuZhifu row (jine,
    ''' name, tag, crdate1, wxid), the weixiumulu row for wxid (code, text, yfid) and the danweiku
    ''' name for yfid. Weixiu rows with that weixiumulu id fill the content list. The fixed band
    ''' heights add up to 982 below Ptop.
    ''' </summary>
    Private Sub PrintWeixiuZhifuShenqingbiao_PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)
        Try
            ' This first row gets no default values. When no weixiuZhifu row matches, dt.Rows(0)
            ' throws at the id line, after the title is drawn, and the Catch reports it.
            Dim strsql As String = "select id, crdate1, jine, name, tag, crdate2, wxid from weixiuZhifu where id = " & intWxZhifuId
            Dim dt As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)
            Dim top As Integer = Ptop
            Dim myStringFormat As New StringFormat With {
                .LineAlignment = StringAlignment.Center,
                .FormatFlags = StringFormatFlags.LineLimit
           }
            Dim rect As New Rectangle
            Dim blackPen As New Pen(Brushes.Black, 1)
            Dim dtr As DataRow

            '*************************************************************公司名称头部********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 30
            rect.X = Pleft
            rect.Y = top - 5
            top = top + 30
            ev.Graphics.DrawString("", New Font("黑体", 14, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '*************************************************************文件头********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 55
            rect.X = Pleft
            rect.Y = top
            top = top + 55
            ev.Graphics.DrawString("维修款支付申请审批表", New Font("黑体", 28, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 420
            rect.Height = 35
            rect.X = Pleft
            rect.Y = top
            ' The left header cell joins the id (MyStringLen, length 10, fill '0') with the row's
            ' name. Both share the fixed 420 × 35 cell, and anything that does not fit is not
            ' shown.
            ev.Graphics.DrawString("申请编号:" & (SMprint.MyStringLen(dt.Rows(0)("id"), 10, "0"c)) & "  摘要:" & dt.Rows(0)("name"), New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Bold), System.Drawing.Brushes.Black, rect, myStringFormat)

            '右对齐
            myStringFormat.Alignment = StringAlignment.Far
            rect.Width = -420 + Pwidth - Pleft - Pright
            rect.X = Pleft + 420
            rect.Y = top
            top = top + 35
            ev.Graphics.DrawString("日期:" & CDate(dt.Rows(0)("crdate1")).ToShortDateString, New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)

            '居中
            myStringFormat.Alignment = StringAlignment.Center
            rect.Height = 42  '28+10+4
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("维修编号:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            ' weixiumulu is looked up by the payment's wxid. With no match, a row of defaults (id
            ' 0, empty code and name, yfid 0) keeps the positional lookups below working.
            Dim dt1 As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick("select id, code, text, yfid from weixiumulu where id = " & dt.Rows(0)("wxid"))
            If dt1.Rows.Count > 0 Then
            Else
                dtr = dt1.Rows.Add
                dtr(0) = 0
                dtr(1) = ""
                dtr(2) = ""
                dtr(3) = 0
            End If

            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ' Columns are read by position: 1 is code and 2 is text, matching the select order id,
            ' code, text, yfid. Here code is printed as stored, without MyStringLen.
            ev.Graphics.DrawString(dt1.Rows(0)(1), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '居中
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("维修名称:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            top = top + 42
            ev.Graphics.DrawString(dt1.Rows(0)(2), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '*************************************************************维修单位********************************************************* 
            myStringFormat.Alignment = StringAlignment.Near
            ' Unit band, 40 high. Both cells are Near-aligned and stay vertically centred from the
            ' earlier setting.
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("维修单位:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            ' The unit name comes from danweiku by the weixiumulu yfid. With no match, a row with
            ' an empty name is added so the cell prints blank.
            Dim dt11 As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick("select name from danweiku where id = " & dt1.Rows(0)("yfid"))
            If dt11.Rows.Count > 0 Then
            Else
                dtr = dt11.Rows.Add
                dtr(0) = ""
            End If


            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            top = top + 40
            ev.Graphics.DrawString(dt11.Rows(0)(0), New System.Drawing.Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            '****************************************************维修内容******************************'
            myStringFormat.Alignment = StringAlignment.Center
            rect.Height = 240
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("维修内容", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            ' Uses the weixiumulu id at position 0, which is 0 when the default row was added.
            strsql = "select fanghao, wenti from weixiu where pid = " & dt1.Rows(0)(0)
            Dim dtI As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)
            Dim txt As String
            txt = "本次维修所包含的维修内容："
            ' dtr is reused as the loop variable. Each item line is two spaces, fanghao, a space,
            ' then wenti with line breaks turned into "/". Items are not numbered on this form.
            For Each dtr In dtI.Rows
                txt = txt & vbCrLf & "  " & dtr(0) & " " & dtr(1).ToString.Replace(vbCrLf, "/")
            Next
            ' The end marker threshold here is 300 characters, against 500 on the request form.
            If Len(txt) < 300 Then
                txt = txt & vbCrLf & "(以下无维修内容)"
            End If
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            top = top + 240
            ev.Graphics.DrawString(txt, New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '****************************************************维修备注******************************'
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Center
            ' The note band is 70 high; its label is Near-aligned and vertically centred.
            rect.Height = 70
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("维修备注" & vbCrLf & "或说明", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '****************************************************维修备注内容****************************
            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)
            ' The inner text box is inset 7 on the left and top and is 63 high inside the 70-high
            ' border. The payment's tag is drawn there without trimming or indent.
            rect.Height = 63
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Width = -90 + Pwidth - Pleft - Pright - 7
            rect.X = Pleft + 90 + 7
            rect.Y = top + 7
            top = top + 70

            ev.Graphics.DrawString(dt.Rows(0)("tag"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)

            '*************************************************************支付情况
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("支付情况", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            top = top + 40
            ' The payment status line is fixed text with spaces after each label; no amounts are
            ' filled in.
            ev.Graphics.DrawString("已付款金额：             未付款金额：              物业财务签名：", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '*************************************************************金额及大小写********************************************************* 
            myStringFormat.Alignment = StringAlignment.Near
            ' No Alignment change follows in this row, so all four cells, labels included, stay
            ' Near-aligned and vertically centred.
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("本次请款:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ' jine is shown through MyFormat with 2 and False in the 120 cell and passed to
            ' DxNumber for the 大写金额 cell, as bjine is on the request form.
            ev.Graphics.DrawString(SMprint.MyFormat(dt.Rows(0)("jine"), 2, False), New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("大写金额:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            top = top + 40

            ev.Graphics.DrawString(SMprint.DxNumber(dt.Rows(0)("jine")), New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '*************************************************************物业公司会签栏********************************************************* 
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            ' The property company countersign box is 120 high here, against 150 on the request
            ' form. This form has no approved-amount row after it.
            rect.Height = 120
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            top = top + 120
            '定义画的框框
            ev.Graphics.DrawString("物业公司会签栏:", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)  '线1


            '***************会签栏头*********************************************************************
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Center
            rect.Height = 30
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            top = top + 30
            ev.Graphics.DrawString("开发商审核会签栏:", New Font("宋体", 10, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '*****************用于进行签字格式分布定义******************************
            Dim 签名() As String
            签名 = SMprint.读取审批人(4, 7, gApp, gUser)
            ' Same quarter-width rule as the request form; a fractional .5 result rounds to the
            ' even integer.
            Dim weiz As Integer = (Pwidth - Pleft - Pright) / 4 '定位定出下个单元格的开始位置

            '***************第1行******************************************************************
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 100
            ' The grid repeats the request form's layout: four quarter cells, then three cells
            ' with the last taking the remaining width.
            rect.Width = weiz
            rect.X = Pleft
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(0)) > 0, 签名(0) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            rect.Width = weiz
            rect.X = Pleft + weiz
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(1)) > 0, 签名(1) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            rect.Width = weiz
            rect.X = Pleft + weiz + weiz
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(2)) > 0, 签名(2) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            rect.Width = Pwidth - Pleft - Pright - weiz * 3
            rect.X = Pleft + weiz * 3
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(3)) > 0, 签名(3) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            top = top + 100
            '***************第2行******************************************************************
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 100
            rect.Width = weiz
            rect.X = Pleft
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(4)) > 0, 签名(4) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            rect.Width = weiz
            rect.X = Pleft + weiz
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(5)) > 0, 签名(5) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            ' Third cell of the second row: width is the content width minus two quarters, so the
            ' row ends exactly at the right margin.
            rect.Width = Pwidth - Pleft - Pright - weiz * 2
            rect.X = Pleft + weiz * 2
            rect.Y = top + 8
            ev.Graphics.DrawString(IIf(Len(签名(6)) > 0, 签名(6) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)  '线03

            top = top + 100
            '*************************************************************备注********************************************************* 
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 30
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top + 10
            top = top + 40
            ev.Graphics.DrawString("        本申请表一式三份,财务部门一份,物业公司一份,成本部一份:", New Font("宋体", 9, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

            '***********************************************自定义的图例脚注*****************
            myStringFormat.Alignment = StringAlignment.Far
            myStringFormat.LineAlignment = StringAlignment.Far
            ' Same footer placement as the request form: bottom-right at Pwidth - Pright - 30 and
            ' Pheigh - Pbottom + 30.
            rect.Height = Pheigh - Ptop - Pbottom
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft - 30
            rect.Y = Ptop + 30
            ev.Graphics.DrawString("by: 示例·工程成本与造价管理系统 Email:service@mail.example;QQ:10000001", New Font("宋体", 8, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

        Catch ex As Exception
            ' Exceptions, including a missing weixiuZhifu row, end drawing here with the message
            ' box.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub
#End Region

#Region "打印保修申请表"
    ''' <summary>
    ''' Previews the warranty application for 售后维修 row tsid with the same steps as the other Print
    ''' methods. The id goes into _tsid, the field PrintToushuChuzhiDan also writes.
    ''' </summary>
    Public Sub PrintToushuDan(ByVal tsid As Integer)
        Try
            _tsid = tsid '全局赋值
            AddHandler PrintDoc.PrintPage, AddressOf PrintToushuDan_PrintPage
            Dim frmPrintView1 As MyPrinter
            With PrintDoc.DefaultPageSettings
                ' 纸张尺寸
                If _PrintSet.PXY Then
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                Else
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                End If
                '设置纸张的边缘大小,此处还是需要使用系统中设置的值
                If _PrintSet.PIsCut Then
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                Else
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                End If
            End With

            frmPrintView1 = New MyPrinter With {
                .AutoSizeMode = AutoSizeMode.GrowOnly,
                .WindowState = FormWindowState.Maximized,
                .ptSet = _PrintSet
                   }
            frmPrintView1.LoadDoc(PrintDoc)
            frmPrintView1.Tsb3.Text = frmPrintView1.PrintPreviewControl1.StartPage + 1
            For i = 1 To 1
                frmPrintView1.Tsb3.Items.Add(i)
            Next
            frmPrintView1.ShowDialog()
            frmPrintView1.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintToushuDan_PrintPage

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the warranty application from one 售后维修 row: the name, 规格型号, phone, crdate and address
    ''' in the four-cell grid, the 投诉问题 text in a 440-high box, then two captioned boxes. No default
    ''' row is added, so a missing id ends drawing at the first dt.Rows(0) access. The band heights
    ''' add up to 1020 below Ptop.
    ''' </summary>
    Private Sub PrintToushuDan_PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)
        Try
            ' Columns are read by name below, so the order in this select does not matter to the
            ' drawing code.
            Dim strsql As String = "select id, crdate, 手机号, 姓名, 地址, 规格型号, 投诉问题 from 售后维修 where id = " & _tsid
            Dim dt As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)

            Dim top As Integer = Ptop
            Dim myStringFormat As New StringFormat With {
                .LineAlignment = StringAlignment.Center,
                .FormatFlags = StringFormatFlags.LineLimit
           }
            Dim rect As New Rectangle
            Dim blackPen As New Pen(Brushes.Black, 1)
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 30
            rect.X = Pleft
            rect.Y = top - 5
            top = top + 30
            ev.Graphics.DrawString("", New Font("黑体", 14, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '*************************************************************文件头********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 55
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("保修申请表", New Font("黑体", 28, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '*************************************************************申请编号********************************************************* 
            top = top + 55
            ' The title band's 55 units were added just above; the id and date line follows in a
            ' 35-high band.
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 420
            rect.Height = 35
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("申请编号:" & (SMprint.MyStringLen(dt.Rows(0)("id"), 10, "0"c)), New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Bold), System.Drawing.Brushes.Black, rect, myStringFormat)

            '右对齐
            myStringFormat.Alignment = StringAlignment.Far
            rect.Width = -420 + Pwidth - Pleft - Pright
            rect.X = Pleft + 420
            rect.Y = top
            ' The right header prints myNow, the server time captured when this object was
            ' created, not a column of the row; the row's own crdate appears in the grid below.
            ev.Graphics.DrawString("打印日期:" & myNow.ToShortDateString, New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)

            top = top + 35
            myStringFormat.Alignment = StringAlignment.Near
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("申 请 人", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawString(dt.Rows(0)("姓名"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '居中
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("房  号", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            ' The cell under the "房  号" label is filled from the 规格型号 column.
            ev.Graphics.DrawString(dt.Rows(0)("规格型号"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            top = top + 40
            myStringFormat.Alignment = StringAlignment.Near
            rect.Height = 40   '30+4+4
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("手机号码", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawString(dt.Rows(0)("手机号"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '居中
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("申请日期", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            ev.Graphics.DrawString(CDate(dt.Rows(0)("crdate")).ToShortDateString, New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            top = top + 40
            myStringFormat.Alignment = StringAlignment.Near
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("详细地址", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            ' The address takes the full width right of the 90-wide label, Pwidth - Pleft - Pright
            ' - 90, instead of the four-cell split.
            rect.Width = Pwidth - Pleft - Pright - 90
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawString(dt.Rows(0)("地址"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '*************************************************************申请内容********************************************************* 
            top = top + 40
            myStringFormat.Alignment = StringAlignment.Center
            ' Content band is 440 high. The label is centred both ways, then Near/Near is set for
            ' the text box to its right.
            rect.Height = 440
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("申请内容", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)
            ' The text box is inset 7 on the left and top and is 433 high inside the 440 border,
            ' so long text is cut by LineLimit before it reaches the line.
            rect.Width = -90 + Pwidth - Pleft - Pright - 7
            rect.Height = 433
            rect.X = Pleft + 90 + 7
            rect.Y = top + 7

            ' Two leading spaces indent the first line of the application text.
            ev.Graphics.DrawString("  " & dt.Rows(0)("投诉问题"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)

            '*************************************************************签名栏********************************************************* 
            top = top + 440
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            ' Two bordered boxes, 220 and 120 high, hold only their captions and print otherwise
            ' blank.
            rect.Height = 220
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString(" 客户与物业公司签名栏:", New Font("宋体", 10, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            '定义画的框框
            ev.Graphics.DrawRectangle(blackPen, rect)  '线E         
            top = top + 220

            '*************************************************************开发商签收栏********************************************************* 
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Height = 120
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString(" 开发商签收栏:", New Font("宋体", 10, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            '定义画的框框
            ev.Graphics.DrawRectangle(blackPen, rect)  '线E
            top = top + 120

            '*************************************************************输出文件底部******************************
            myStringFormat.Alignment = StringAlignment.Far
            myStringFormat.LineAlignment = StringAlignment.Far
            ' Footer placed as on the other forms, independent of the final value of top.
            rect.Height = Pheigh - Ptop - Pbottom
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft - 30
            rect.Y = Ptop + 30
            ev.Graphics.DrawString("by: 示例·工程成本与造价管理系统 Email:service@mail.example;QQ:10000001", New Font("宋体", 8, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

        Catch ex As Exception
            ' An exception, such as a missing row, shows its text; whatever was drawn before it
            ' stays on the page.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub
#End Region

#Region "打印投诉处置表"
    ''' <summary>
    ''' Previews the complaint handling sheet for 售后维修 row tsid. It follows the same steps as
    ''' PrintToushuDan and writes the same _tsid field.
    ''' </summary>
    Public Sub PrintToushuChuzhiDan(ByVal tsid As Integer)
        Try
            _tsid = tsid '全局赋值
            AddHandler PrintDoc.PrintPage, AddressOf PrintToushuChuzhiDan_PrintPage
            Dim frmPrintView1 As MyPrinter
            With PrintDoc.DefaultPageSettings
                ' 纸张尺寸
                If _PrintSet.PXY Then
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                Else
                    Pwidth = CInt(SMprint.CInch(_PrintSet.PWidth, False))
                    Pheigh = CInt(SMprint.CInch(_PrintSet.PHeight, False))
                End If
                '设置纸张的边缘大小,此处还是需要使用系统中设置的值
                If _PrintSet.PIsCut Then
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                Else
                    Pleft = CInt(Math.Max(SMprint.CInch(_PrintSet.PLeft, False), .PrintableArea.Left + .Margins.Left))
                    Ptop = CInt(Math.Max(SMprint.CInch(_PrintSet.PTop, False), .PrintableArea.Top + .Margins.Top))
                    Pright = CInt(Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = CInt(Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                End If
            End With

            frmPrintView1 = New MyPrinter With {
                .AutoSizeMode = AutoSizeMode.GrowOnly,
                .WindowState = FormWindowState.Maximized,
                .ptSet = _PrintSet
                   }
            frmPrintView1.LoadDoc(PrintDoc)
            frmPrintView1.Tsb3.Text = frmPrintView1.PrintPreviewControl1.StartPage + 1
            For i = 1 To 1
                frmPrintView1.Tsb3.Items.Add(i)
            Next
            frmPrintView1.ShowDialog()
            frmPrintView1.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintToushuChuzhiDan_PrintPage

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the complaint handling sheet from the full 售后维修 row. It shows a header with withdrawal
    ''' status, the same contact grid as the warranty form, the complaint text, and a 420-high 处置过程
    ''' box. That box's text is assembled from the acceptance, verification, handling and completion
    ''' columns. A missing row ends drawing at the withdrawal check, and the band heights add up to
    ''' 1020 below Ptop.
    ''' </summary>
    Private Sub PrintToushuChuzhiDan_PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)
        Try


            ' Only some of these columns are drawn below (id, crdate, name, phone, address, 规格型号,
            ' the flags, dates and results); all are read by name.
            Dim strsql As String = "select id,userid,crdate,手机号,姓名,地址,规格型号,投诉问题,已受理,受理日期,已核实,核实结果,核实日期,处置方式,处置方法,维修进度,维修日期,完结,完结日期,隐藏,撤诉,撤诉日期 from 售后维修 where id = " & _tsid
            Dim dt As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)


            Dim top As Integer = Ptop
            Dim myStringFormat As New StringFormat With {
                .LineAlignment = StringAlignment.Center,
                .FormatFlags = StringFormatFlags.LineLimit
           }
            Dim rect As New Rectangle
            Dim blackPen As New Pen(Brushes.Black, 1)

            '*************************************************************公司名称头部********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 30
            rect.X = Pleft
            rect.Y = top - 5
            top = top + 30
            ev.Graphics.DrawString("", New Font("黑体", 14, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '*************************************************************文件头********************************************************* 
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = Pwidth - Pleft - Pright
            rect.Height = 55
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("客户投诉处置表", New Font("黑体", 28, System.Drawing.FontStyle.Bold), Brushes.Black, rect, myStringFormat)
            '*************************************************************投诉编号********************************************************* 
            top = top + 55
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 420
            rect.Height = 35
            rect.X = Pleft
            rect.Y = top

            ' 撤诉 is used directly as the If condition, so it is converted to Boolean. When true,
            ' the withdrawal date is appended in its default string form, not through
            ' ToShortDateString.
            If dt.Rows(0)("撤诉") Then
                ev.Graphics.DrawString("投诉编号:" & (SMprint.MyStringLen(dt.Rows(0)("id"), 10, "0"c)) & ",   是否撤诉：是" & ",撤诉日期" & dt.Rows(0)("撤诉日期"), New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Bold), System.Drawing.Brushes.Black, rect, myStringFormat)
            Else
                ev.Graphics.DrawString("投诉编号:" & (SMprint.MyStringLen(dt.Rows(0)("id"), 10, "0"c)) & ",   是否撤诉：否", New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Bold), System.Drawing.Brushes.Black, rect, myStringFormat)
            End If
            '右对齐
            myStringFormat.Alignment = StringAlignment.Far
            rect.Width = -420 + Pwidth - Pleft - Pright
            rect.X = Pleft + 420
            rect.Y = top
            ' The print date again comes from myNow rather than from the row.
            ev.Graphics.DrawString("打印日期:" & myNow.ToShortDateString, New System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            top = top + 35
            myStringFormat.Alignment = StringAlignment.Near
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("投诉人", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawString(dt.Rows(0)("姓名"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '居中
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("房  号", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            ev.Graphics.DrawString(dt.Rows(0)("规格型号"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            top = top + 40
            myStringFormat.Alignment = StringAlignment.Near
            rect.Height = 40   '30+4+4
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("手机号码", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = 120
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawString(dt.Rows(0)("手机号"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '居中
            myStringFormat.Alignment = StringAlignment.Center
            rect.Width = 90
            rect.X = Pleft + 90 + 120
            rect.Y = top
            ev.Graphics.DrawString("投诉日期", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)
            '左对齐
            myStringFormat.Alignment = StringAlignment.Near
            rect.Width = -300 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90 + 120 + 90
            rect.Y = top
            ev.Graphics.DrawString(CDate(dt.Rows(0)("crdate")).ToShortDateString, New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            top = top + 40
            myStringFormat.Alignment = StringAlignment.Near
            rect.Height = 40
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("详细地址", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            rect.Width = Pwidth - Pleft - Pright - 90
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawString(dt.Rows(0)("地址"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)

            '*************************************************************投诉内容********************************************************* 
            top = top + 40
            myStringFormat.Alignment = StringAlignment.Center
            ' Complaint text band, 240 high. It has a centred label, a border around the right
            ' cell, and a 7-unit inset text box 233 high.
            rect.Height = 240
            rect.Width = 90
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString("投诉内容", New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)
            ev.Graphics.DrawRectangle(blackPen, rect)


            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            rect.Width = -90 + Pwidth - Pleft - Pright
            rect.X = Pleft + 90
            rect.Y = top
            ev.Graphics.DrawRectangle(blackPen, rect)

            rect.Width = -90 + Pwidth - Pleft - Pright - 7
            rect.Height = 233
            rect.X = Pleft + 90 + 7
            rect.Y = top + 7

            ev.Graphics.DrawString("  " & dt.Rows(0)("投诉问题"), New Font("宋体", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, rect, myStringFormat)

            '***********************************************处置过程******************
            top = top + 240
            myStringFormat.Alignment = StringAlignment.Center
            myStringFormat.LineAlignment = StringAlignment.Near
            ' Handling box: a 420-high full-width border. The caption is centred 7 below its top,
            ' and the assembled text follows at 30 below the top.
            rect.Height = 420
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            '定义画的框框
            ev.Graphics.DrawRectangle(blackPen, rect)  '线E       
            rect.Y = top + 7
            ev.Graphics.DrawString("处置过程", New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

            ' sb is built as plain text with a blank line after each part, in the order
            ' acceptance, verification, handling method, completion.
            Dim sb As String = ""
            ' CBool converts the stored flag. The acceptance date is appended in its default
            ' string form, and only when the flag is true.
            If Not CBool(dt.Rows(0)("已受理")) Then
                sb = sb & "已受理:否" & vbCrLf & vbCrLf
            Else
                sb = sb & "已受理:是" & ", 受理日期:" & dt.Rows(0)("受理日期") & vbCrLf & vbCrLf
            End If
            If Not CBool(dt.Rows(0)("已核实")) Then
                sb = sb & "已核实:否" & vbCrLf & vbCrLf
            Else
                ' A verified record adds the verification date and, on a line of its own after
                ' "核实内容:", the 核实结果 text.
                sb = sb & "已核实:是" & ", 核实日期:" & dt.Rows(0)("核实日期") & vbCrLf & "核实内容:" & dt.Rows(0)("核实结果") & vbCrLf & vbCrLf
            End If
            ' 处置方式 chooses the wording. 0 prints "(不需要)". 1 and 2 print their method text plus
            ' repair progress and date. Any other value, for example 3, prints "客户自修" without
            ' progress.
            If dt.Rows(0)("处置方式") = 0 Then
                sb = sb & "处置方式:(不需要)" & vbCrLf & vbCrLf
            ElseIf dt.Rows(0)("处置方式") = 1 Then
                sb = sb & "处置方式:商家保修, 处置方法:" & dt.Rows(0)("处置方法") & vbCrLf & vbCrLf
                ' 维修进度 is read as a whole percentage. For example, 45 becomes 0.45, and
                ' FormatPercent with one decimal prints it as 45.0%, followed by 维修日期 as a short
                ' date.
                sb = sb & "返修进度:" & FormatPercent(0.01 * dt.Rows(0)("维修进度"), 1) & " 进度更新:" & CDate(dt.Rows(0)("维修日期")).ToShortDateString & vbCrLf & vbCrLf
            ElseIf dt.Rows(0)("处置方式") = 2 Then
                sb = sb & "处置方式:商家有限保修, 处置方法:" & dt.Rows(0)("处置方法") & vbCrLf & vbCrLf
                sb = sb & "返修进度:" & FormatPercent(0.01 * dt.Rows(0)("维修进度"), 1) & " 进度更新:" & CDate(dt.Rows(0)("维修日期")).ToShortDateString & vbCrLf & vbCrLf
            Else
                sb = sb & "处置方式:客户自修" & vbCrLf & vbCrLf
            End If
            ' The completion flag decides whether "已办结:是" and the completion date, in its default
            ' string form, are appended.
            If Not CBool(dt.Rows(0)("完结")) Then
                sb = sb & "已办结:否" & vbCrLf & vbCrLf
            Else
                sb = sb & "已办结:是" & ", 办结日期:" & dt.Rows(0)("完结日期") & vbCrLf & vbCrLf
            End If

            myStringFormat.Alignment = StringAlignment.Near
            ' The text area keeps the box's full width and runs from 30 below the box top to its
            ' bottom edge (390 high). Lines that do not fit are dropped under LineLimit instead of
            ' overlapping the box below.
            rect.Height = 390
            rect.Y = top + 30
            ev.Graphics.DrawString(sb, New Font("宋体", 12, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

            '*************************************************************会签栏********************************************************* 
            top = top + 420
            myStringFormat.Alignment = StringAlignment.Near
            myStringFormat.LineAlignment = StringAlignment.Near
            ' The final countersign box is 120 high, full width, with only its caption.
            rect.Height = 120
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft
            rect.Y = top
            ev.Graphics.DrawString(" 会签栏:", New Font("宋体", 10, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)
            '定义画的框框
            ev.Graphics.DrawRectangle(blackPen, rect)  '线E

            top = top + 120
            myStringFormat.Alignment = StringAlignment.Far
            myStringFormat.LineAlignment = StringAlignment.Far
            ' Footer box spans the margin area shifted 30 left and down, so the credit line's
            ' corner sits at Pwidth - Pright - 30 and Pheigh - Pbottom + 30.
            rect.Height = Pheigh - Ptop - Pbottom
            rect.Width = Pwidth - Pleft - Pright
            rect.X = Pleft - 30
            rect.Y = Ptop + 30
            ev.Graphics.DrawString("by: 示例·工程成本与造价管理系统 Email:service@mail.example;QQ:10000001", New Font("宋体", 8, System.Drawing.FontStyle.Regular), Brushes.Black, rect, myStringFormat)

        Catch ex As Exception
            ' Errors while drawing, such as a missing row or a DBNull in a converted column, end
            ' the page here with a message box.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub
#End Region

End Class


End Namespace
