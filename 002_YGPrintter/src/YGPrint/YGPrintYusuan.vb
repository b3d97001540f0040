' Draws and previews a one-page printed cover sheet, either a project budget cover or a tender
' quotation cover, for one database record. The PrintSet setter has to run first: it builds the
' PrintDocument with the chosen printer, paper, copies, orientation and margins.
' PrintYusuanFengmian stores the record ID and attaches one of the two PrintPage handlers. It then
' works out the page offsets shared in the P* fields and opens a MyPrinter preview dialog. Each
' handler reads its record through YGData.MyData and draws a fixed grid of labelled boxes top to
' bottom, moving a running ypos down by each block's height.
Imports System.Drawing.Printing

Namespace YGPrint
Public Class YGPrintYusuan
    ''' <summary>
    ''' Page geometry shared between PrintYusuanFengmian, which fills it, and the two PrintPage
    ''' handlers, which read it; every box width in the handlers comes from the usable width Pwidth
    ''' - Pleft - Pright, for example 827 - 50 - 50 = 727.
    ''' </summary>
    Private Pleft As Integer
    Private Ptop As Integer
    Private Pright As Integer
    Private Pwidth As Integer
    Private Pheigh As Integer

    '标识号，用来区分打印的什么表格和打印什么编号的记录
    Dim intYsid As Integer

    ''' <summary>
    ''' Stays Nothing until PrintSet is assigned, and is replaced by a new document on every
    ''' assignment, so PrintYusuanFengmian must not be called before PrintSet is set.
    ''' </summary>
    Dim PrintDoc As System.Drawing.Printing.PrintDocument

    '打印配置
    Dim _PrintSet As YGPrintSettings.PrintSettings

    ''' <summary>
    ''' gApp is handed to every YGData.MyData query and to SMprint.读取审批人; gUser is only passed on to
    ''' SMprint.读取审批人.
    ''' </summary>
    Dim gApp As YGAppSettingClass.YGAppSetting
    Dim gUser As YGCoUserClass.YGCoUser

    ''' <summary>
    ''' Keeps the application and user objects for later queries and copies the shared
    ''' YGCoUser.GeShiHua value into SMprint.Geshihua, so it is in place before any SMprint helper
    ''' runs while printing.
    ''' </summary>
    Public Sub New(ByVal _gApp As YGAppSettingClass.YGAppSetting, ByVal _gUser As YGCoUserClass.YGCoUser)

        gApp = _gApp
        gUser = _gUser

        SMprint.Geshihua = YGCoUserClass.YGCoUser.GeShiHua

    End Sub


    Public Property PrintSet() As YGPrintSettings.PrintSettings
        Get
            Return _PrintSet
        End Get
        Set(ByVal value As YGPrintSettings.PrintSettings)

            ' The setter does more than store the value: it builds a fresh PrintDocument from it,
            ' so changing a property on the settings object after assignment has no effect on the
            ' document until PrintSet is assigned again.
            _PrintSet = value

            '实例化一个文档
            PrintDoc = New Printing.PrintDocument

            '设置文档的名称
            PrintDoc.DocumentName = "工程预算表"
            '设置文档的页边距，此参数一定要设定，否则在页面设置里设定边距后，打印位置会有偏移
            PrintDoc.OriginAtMargins = False

            '定义要打印的打印机
            Dim printS As New Printing.PrinterSettings
            ' The printer is picked by name; DefaultPageSettings is read from these settings on
            ' the next statement, so the name must be set before that point.
            printS.PrinterName = _PrintSet.PrintName

            '定义页面参数
            Dim pageS As System.Drawing.Printing.PageSettings = printS.DefaultPageSettings
            Dim pkSize As System.Drawing.Printing.PaperSize

            ' findPSize and findPsizeIndex record the first installed paper whose name matches
            ' PName; if none matches, the Else branch builds a custom size instead.
            Dim findPSize As Boolean = False
            Dim findPsizeIndex As Integer = 0

            '遍历所有纸张	
            Dim paperSize(printS.PaperSizes.Count - 1) As PaperSize
            Dim count As Integer

            '把所有纸张类型对象添加到paperSize数组中去
            printS.PaperSizes.CopyTo(paperSize, 0)

            With printS
                ' If the printer reports no paper sizes, the array has length zero, the loop body
                ' never runs, and the custom-size branch is taken.
                For count = 0 To paperSize.Count - 1
                    pkSize = paperSize(count)
                    ' Plain string equality, so the installed paper name must match PName exactly,
                    ' including case and spacing.
                    If pkSize.PaperName = _PrintSet.PName Then
                        findPsizeIndex = count
                        findPSize = True
                        Exit For
                    End If
                Next

                If findPSize = True Then
                    pageS.PaperSize = printS.PaperSizes(findPsizeIndex)
                Else
                    ' Fallback paper named PName, with width and height from SMprint.CInch;
                    ' PaperSize takes hundredths of an inch, so CInch's result is used in that
                    ' unit here.
                    pageS.PaperSize = New System.Drawing.Printing.PaperSize(_PrintSet.PName, SMprint.CInch(_PrintSet.PWidth, False), SMprint.CInch(_PrintSet.PHeight, False))
                End If

                ' Copies is set on the printer settings that are later assigned to the document,
                ' so the preview dialog prints that many copies.
                .Copies = _PrintSet.Copys

            End With

            ' Debug.Print output appears only in debug builds; it reports the paper width before
            ' and after the settings are handed to the document.
            Debug.Print("指定纸型后纸张宽度" & pageS.PaperSize.Width)

            '纸张横向或纵向
            With pageS
                '边距设置
                .Margins = New Printing.Margins(10, 10, 10, 10)
                ' PXY True means landscape; PrintYusuanFengmian reads the same flag to decide
                ' whether to swap PWidth and PHeight.
                .Landscape = _PrintSet.PXY

            End With

            '把设置好的打印机设置和页面设置赋值到文档
            PrintDoc.PrinterSettings = printS
            ' Margins of 10 on every side are set on pageS above and flow into the Pleft, Ptop and
            ' Pright calculations through DefaultPageSettings.
            PrintDoc.DefaultPageSettings = pageS

            Debug.Print("赋值给文档后纸张宽度" & PrintDoc.DefaultPageSettings.PaperSize.Width)

        End Set
    End Property

    ''' <summary>
    ''' Prints the cover for record _yspid: isyusuan True draws the budget cover from yusuanList,
    ''' and False draws the quotation cover from wkToubiao. The method blocks until the preview
    ''' dialog closes. Any exception raised here, including the one from an unset PrintSet, is
    ''' reduced to a generic error box.
    ''' </summary>
    Public Sub PrintYusuanFengmian(ByVal _yspid As Integer, Optional ByVal isyusuan As Boolean = True)

        Try

            '设置标识号
            intYsid = _yspid

            ' Only one handler is attached per call, so the document draws exactly one of the two
            ' layouts.
            If isyusuan = True Then
                '添加PrintPage事件
                AddHandler PrintDoc.PrintPage, AddressOf PrintYusuanFengmian_PrintPage
            Else
                AddHandler PrintDoc.PrintPage, AddressOf PrintYusuanFengmian2_PrintPage
            End If

            Dim pageS = PrintDoc.DefaultPageSettings

            '计算各边距的起始位置
            With pageS
                ' In landscape the configured width and height swap roles, so Pwidth is always the
                ' horizontal extent the handlers lay out across.
                If _PrintSet.PXY Then '纸张横向 
                    Pwidth = SMprint.CInch(_PrintSet.PHeight, False)
                    Pheigh = SMprint.CInch(_PrintSet.PWidth, False)
                Else   '纸张纵向
                    Pwidth = SMprint.CInch(_PrintSet.PWidth, False)
                    Pheigh = SMprint.CInch(_PrintSet.PHeight, False)
                End If

                ' With PIsCut, PLeftRight is added to both the left and the right setting. Each
                ' offset is the larger of the configured value and what the printer can reach:
                ' printable-area edge plus the 10 margin. For example, CInch giving 40 and a
                ' printable left of 12 gives max(40, 22) = 40.
                If _PrintSet.PIsCut Then
                    Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), (.PrintableArea.Left + .Margins.Left))

                    Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), (.PrintableArea.Top + .Margins.Top))

                    ' The right floor is the unprintable strip on the right plus the margin; for
                    ' example, Pwidth 827 with PrintableArea.Right 815 gives 827 - 815 + 10 = 22,
                    ' and Pright is the larger of that and the configured value.
                    Pright = Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - .PrintableArea.Right + .Margins.Right)
                Else
                    Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft, False), (.PrintableArea.Left + .Margins.Left))

                    Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), (.PrintableArea.Top + .Margins.Top))

                    Pright = Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - .PrintableArea.Right + .Margins.Right)

                End If
            End With

            '设置打印预览窗口的大小、状态和内容
            Dim pptFM As New MyPrinter

            With pptFM
                ' The preview window is maximized and gets the settings object and the document
                ' before it is shown.
                .AutoSizeMode = AutoSizeMode.GrowOnly
                .WindowState = FormWindowState.Maximized

                .ptSet = _PrintSet

                '设置打印预览窗口显示的内容
                .LoadDoc(PrintDoc)

                '设置页码
                .Tsb3.Text = .PrintPreviewControl1.StartPage + 1

                ' The page list holds only page 1, because neither handler sets HasMorePages, so
                ' the document always ends after one page.
                For i = 1 To 1
                    .Tsb3.Items.Add(i)
                Next

                ' ShowDialog blocks here; the preview and any printing started from it call the
                ' attached handler while the dialog is open.
                .ShowDialog()

            End With
            pptFM.Dispose()
            ' Both handlers are removed, because removing one that is not attached does nothing;
            ' this stops the next call on the same document from drawing two layouts onto one
            ' page.
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintYusuanFengmian_PrintPage
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintYusuanFengmian2_PrintPage

        Catch ex As Exception
            ' Exceptions inside the PrintPage handlers are caught there and shown in full; this
            ' box only covers setup and preview failures.
            MsgBox("打印错误，请检查打印设置！", MsgBoxStyle.Critical, "错误")
        End Try

    End Sub

    ''' <summary>
    ''' Draws the budget cover. The record and the project name are queried again each time the page
    ''' is rendered, for example once for the preview and again when printing. Rows(0) is read with
    ''' no row check, so a missing record fails into the Catch below.
    ''' </summary>
    Private Sub PrintYusuanFengmian_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try

            Dim ypos As Integer '相对纸张的打印位置  

            '定义字符串的打印格式
            Dim drawFormat2 As New StringFormat

            '定义一个矩形，用于设置每个字符串在纸张的打印位置
            Dim rect2 As New Rectangle


            '设置文本的打印位置从top开始  

            ypos = Ptop

            '设置字符串的打印格式
            Dim drawBrush As System.Drawing.Brush = Brushes.Black
            Dim drawPen As New Pen(Brushes.Black, 1)


            '准备读取数据
            Dim strsql As String
            Dim dt As DataTable

            ' intYsid is an Integer, so the ID is concatenated into the query as a plain number.
            strsql = "select text, jine, tag, pjid from yusuanList where ID = " & intYsid

            dt = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)


            ':::::::::::::::::以下为题头部分:::::::::::::::::::::::::::::

            ':::标题：工程预算书
            drawFormat2.Alignment = StringAlignment.Center
            ' The title spans the full usable width and is centred; its 80-high box starts 30
            ' below Ptop, and ypos then moves 120 so the first row sits just below it.
            rect2.Width = Pwidth - Pleft - Pright
            rect2.Height = 80
            rect2.X = Pleft
            rect2.Y = ypos + 30

            ev.Graphics.DrawString("工程预算书", New Drawing.Font("宋体", 32, FontStyle.Bold), drawBrush, rect2, drawFormat2)
            ypos = ypos + 120

            '1、工程名称
            drawFormat2.Alignment = StringAlignment.Near
            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("工程名称", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '多行文本加长
            rect2.Width = -100 + Pwidth - Pleft - Pright
            ' Value cells start 100 right of Pleft, after the fixed 100-wide label column, and
            ' take the rest of the usable width, for example 727 - 100 = 627.
            rect2.X = Pleft + 100
            ev.Graphics.DrawString(dt.Rows(0)("text"), New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '2、所属项目
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near
            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("所属项目", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '读取项目名称
            Dim dtpro As DataTable
            ' The project name comes from a second query keyed by the pjid of the budget row; an
            ' empty result here also fails into the Catch.
            dtpro = New YGData.MyData(gApp).GetSqlDataByQuick("select name from project where id = " & dt.Rows(0)("pjid"))

            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ev.Graphics.DrawString(dtpro.Rows(0)(0), New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ':::::::::::::::::end 以上为题头部分:::::::::::::::::::::::::::::


            ':::::::::::::::::以下为内容部分:::::::::::::::::::::::::::::

            '5 内容文本
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near
            ' drawFormat2 is one object reused for every block, so each block sets both alignments
            ' before drawing; otherwise the previous block's settings would carry over.
            drawFormat2.LineAlignment = StringAlignment.Center

            rect2.Width = 100
            rect2.Height = 400
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("预算范围" & vbCrLf & "预算说明", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '多行文本加长
            drawFormat2.Alignment = StringAlignment.Near
            drawFormat2.LineAlignment = StringAlignment.Near

            ' The 400-high border is drawn first at full size, and the text rectangle is then
            ' moved 10 right and 10 down. It is also made 10 narrower and 390 high, so its bottom
            ' still meets the border at ypos + 400.
            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = -100 + Pwidth - Pleft - Pright - 10
            rect2.X = Pleft + 100 + 10
            rect2.Y = ypos + 10
            rect2.Height = 390
            ev.Graphics.DrawString(dt.Rows(0)("tag"), New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            '6、预算金额
            ypos = ypos + 400
            drawFormat2.Alignment = StringAlignment.Near
            drawFormat2.LineAlignment = StringAlignment.Center

            ' The label is drawn in a full-width box, and the same row then gets the value box
            ' drawn over its right part, starting at Pleft + 100.
            rect2.Width = Pwidth - Pleft - Pright
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("预算金额", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '多行文本加长
            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ' The amount shown is SMprint.MyFormat with 0 decimals. The text in brackets comes
            ' from SMprint.DxNumber, applied to the amount formatted with 2 decimals and converted
            ' back to Double with CDbl.
            ev.Graphics.DrawString(SMprint.MyFormat(dt.Rows(0)("jine"), 0, False) & "(大写:" & SMprint.DxNumber(CDbl(SMprint.MyFormat(dt.Rows(0)("jine"), 2, False))) & ")", _
                                   New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '7、计价方式
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near

            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("计价方式", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = Pwidth - Pleft - Pright - 100
            rect2.X = Pleft + 100
            ' The pricing-method cell is static text with empty boxes to tick by hand; no record
            ' field feeds it.
            ev.Graphics.DrawString(" □全包(包工包料)    □全包(主材甲供)   □包工不包料", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '8、编制人、审核人
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near

            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("编制人", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ' The two blank cells share what is left after the two 100-wide label cells. For
            ' example, (727 - 200) / 2 = 263.5, and the Double result is rounded when stored in
            ' the Integer rectangle fields.
            rect2.Width = (Pwidth - Pleft - Pright - 100 - 100) / 2
            rect2.X = Pleft + 100
            ev.Graphics.DrawString("", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = 100
            rect2.X = Pleft + 100 + (Pwidth - Pleft - Pright - 100 - 100) / 2
            ev.Graphics.DrawString("审核人", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ' The last blank cell takes whatever remains, using the same half expression, so the
            ' row still ends at the right margin.
            rect2.Width = Pwidth - Pleft - Pright - 100 - (Pwidth - Pleft - Pright - 100 - 100) / 2 - 100
            rect2.X = Pleft + 100 + (Pwidth - Pleft - Pright - 100 - 100) / 2 + 100
            ev.Graphics.DrawString("", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '仅打印工程预算的主管审批人
            '9、工程部主管 5、工程部经理 3、总经理
            ypos = ypos + 50

            '循环读取取审批人并赋值给字符串数组
            Dim str_SPR() As String
            ' The result is indexed 0 through 6 below, so it must hold at least seven strings; an
            ' empty string leaves that signature box blank.
            str_SPR = SMprint.读取审批人(9, 7, gApp, gUser)

            '每个表签字区域的宽度
            Dim wd As Integer

            '赋值
            wd = (Pwidth - Pleft - Pright) / 4

            '设置打印格式
            drawFormat2.Alignment = StringAlignment.Near
            drawFormat2.LineAlignment = StringAlignment.Near

            '设置打印区域
            rect2.Height = 120
            ' Signatures sit in a grid of equal-width boxes, each a quarter of the usable width;
            ' for example, 727 / 4 = 181.75 is stored as 182.
            rect2.Width = wd
            rect2.X = Pleft
            ' Text starts 8 below the box top, and the border is then drawn at ypos with the same
            ' 120 height, which leaves a gap above the name.
            rect2.Y = ypos + 8

            '开始打印第1个签字区域
            ev.Graphics.DrawString(IIf(Len(str_SPR(0)) > 0, str_SPR(0) & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Drawing.Font("宋体", 11, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = wd
            rect2.X = Pleft + wd
            rect2.Y = ypos + 8
            '开始打印第2个签字区域
            ev.Graphics.DrawString(IIf(Len(str_SPR(1)) > 0, str_SPR(1) & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Drawing.Font("宋体", 11, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = wd
            rect2.X = Pleft + wd + wd
            rect2.Y = ypos + 8
            '开始打印第3个签字区域
            ev.Graphics.DrawString(IIf(Len(str_SPR(2)) > 0, str_SPR(2) & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Drawing.Font("宋体", 11, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ' The fourth box takes the remainder rather than wd, so rounding in wd does not leave
            ' a gap or overhang; for example, 727 - 3 * 182 = 181.
            rect2.Width = Pwidth - Pleft - Pright - wd * 3
            rect2.X = Pleft + wd * 3
            rect2.Y = ypos + 8
            '开始打印第4个签字区域
            ev.Graphics.DrawString(IIf(Len(str_SPR(3)) > 0, str_SPR(3) & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Drawing.Font("宋体", 11, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ' The second signature row has three boxes for entries 4 to 6, and its last box is
            ' stretched to the right margin.
            ypos = ypos + 120
            drawFormat2.Alignment = StringAlignment.Near
            drawFormat2.LineAlignment = StringAlignment.Near

            '设置打印区域
            rect2.Height = 120
            rect2.Width = wd
            rect2.X = Pleft
            rect2.Y = ypos + 8

            '开始打印第1个签字区域
            ev.Graphics.DrawString(IIf(Len(str_SPR(4)) > 0, str_SPR(4) & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Drawing.Font("宋体", 11, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = wd
            rect2.X = Pleft + wd
            rect2.Y = ypos + 8
            '开始打印第2个签字区域
            ev.Graphics.DrawString(IIf(Len(str_SPR(5)) > 0, str_SPR(5) & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Drawing.Font("宋体", 11, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ' Stretched over the last two quarters, for example 727 - 2 * 182 = 363, so the row
            ' ends at the right margin.
            rect2.Width = Pwidth - Pleft - Pright - wd * 2
            rect2.X = Pleft + wd * 2
            rect2.Y = ypos + 8
            '开始打印第3个签字区域
            ev.Graphics.DrawString(IIf(Len(str_SPR(6)) > 0, str_SPR(6) & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Drawing.Font("宋体", 11, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ' After both signature rows, the blocks so far total 120 + 50 + 50 + 400 + 50 + 50 +
            ' 50 + 120 + 120 = 1010 below Ptop, and the footer box sits 30 lower.
            ypos = ypos + 120
            '9 打印预算信息
            drawFormat2.Alignment = StringAlignment.Far
            drawFormat2.LineAlignment = StringAlignment.Center

            rect2.Height = 30
            rect2.Width = Pwidth - Pleft - Pright
            rect2.X = Pleft
            rect2.Y = ypos + 30

            ' A fixed footer line, right-aligned across the usable width in a small font.
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:support@mail.example;QQ:10000000", New Drawing.Font("宋体", 8, FontStyle.Regular), drawBrush, rect2, drawFormat2)


        Catch ex As Exception
            ' Errors here show the full exception text, and the page is left with whatever had
            ' been drawn before the failure.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try


    End Sub

    ''' <summary>
    ''' Draws the quotation cover. It follows the budget layout, with three header rows from the
    ''' wkToubiao record and the two text columns combined in the body. A single 450-high stamp box
    ''' replaces the signature grid, and Rows(0) is again read without a row check.
    ''' </summary>
    Private Sub PrintYusuanFengmian2_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try

            Dim ypos As Integer '相对纸张的打印位置  

            '定义字符串的打印格式
            Dim drawFormat2 As New StringFormat

            '定义一个矩形，用于设置每个字符串在纸张的打印位置
            Dim rect2 As New Rectangle


            '设置文本的打印位置从top开始  

            ypos = Ptop

            '设置字符串的打印格式
            Dim drawBrush As System.Drawing.Brush = Brushes.Black
            Dim drawPen As New Pen(Brushes.Black, 1)


            '准备读取数据
            Dim strsql As String
            Dim dt As DataTable

            ' One query supplies every field on this page, and it runs again each time the page is
            ' rendered.
            strsql = "select name, jine, tag, tag2, 招标人, CoName from wkToubiao where ID = " & intYsid

            dt = New YGData.MyData(gApp).GetSqlDataByQuick(strsql)


            ':::::::::::::::::以下为题头部分:::::::::::::::::::::::::::::

            ':::标题：工程报价书
            drawFormat2.Alignment = StringAlignment.Center
            rect2.Width = Pwidth - Pleft - Pright
            rect2.Height = 80
            rect2.X = Pleft
            rect2.Y = ypos + 30

            ev.Graphics.DrawString("工程报价书", New Drawing.Font("宋体", 32, FontStyle.Bold), drawBrush, rect2, drawFormat2)
            ypos = ypos + 120

            '1、工程名称
            drawFormat2.Alignment = StringAlignment.Near
            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("工程名称", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '多行文本加长
            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ev.Graphics.DrawString(dt.Rows(0)("name"), New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '2、招标人
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near
            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("招标人", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)
            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ' The 招标人 value is read straight from the column of that name in the query result.
            ev.Graphics.DrawString(dt.Rows(0)("招标人"), New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '3、投标人
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near
            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("投标人", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)
            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ' The CoName column fills the row labelled 投标人.
            ev.Graphics.DrawString(dt.Rows(0)("CoName"), New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ':::::::::::::::::end 以上为题头部分:::::::::::::::::::::::::::::


            ':::::::::::::::::以下为内容部分:::::::::::::::::::::::::::::

            '5 内容文本
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near
            drawFormat2.LineAlignment = StringAlignment.Center

            rect2.Width = 100
            rect2.Height = 400
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("投标范围" & vbCrLf & "投标说明", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '多行文本加长
            drawFormat2.Alignment = StringAlignment.Near
            drawFormat2.LineAlignment = StringAlignment.Near

            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = -100 + Pwidth - Pleft - Pright - 10
            rect2.X = Pleft + 100 + 10
            rect2.Y = ypos + 10
            rect2.Height = 390
            ' tag and tag2 go into the same inset text area, separated by a line break, and wrap
            ' within the 390-high rectangle.
            ev.Graphics.DrawString(dt.Rows(0)("tag") & vbCrLf & dt.Rows(0)("tag2"), New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            '4、报价金额
            ypos = ypos + 400
            drawFormat2.Alignment = StringAlignment.Near
            drawFormat2.LineAlignment = StringAlignment.Center

            rect2.Width = Pwidth - Pleft - Pright
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("报价金额", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '多行文本加长
            rect2.Width = -100 + Pwidth - Pleft - Pright
            rect2.X = Pleft + 100
            ' Same amount formatting as on the budget cover: the figure from SMprint.MyFormat
            ' followed by the SMprint.DxNumber text in brackets.
            ev.Graphics.DrawString(SMprint.MyFormat(dt.Rows(0)("jine"), 0, False) & "(大写:" & SMprint.DxNumber(CDbl(SMprint.MyFormat(dt.Rows(0)("jine"), 2, False))) & ")", _
                                   New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '编制人、审核人
            ypos = ypos + 50
            drawFormat2.Alignment = StringAlignment.Near

            rect2.Width = 100
            rect2.Height = 50
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawString("编制人", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = (Pwidth - Pleft - Pright - 100 - 100) / 2
            rect2.X = Pleft + 100
            ev.Graphics.DrawString("", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = 100
            rect2.X = Pleft + 100 + (Pwidth - Pleft - Pright - 100 - 100) / 2
            ev.Graphics.DrawString("审核人", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            rect2.Width = Pwidth - Pleft - Pright - 100 - (Pwidth - Pleft - Pright - 100 - 100) / 2 - 100
            rect2.X = Pleft + 100 + (Pwidth - Pleft - Pright - 100 - 100) / 2 + 100
            ev.Graphics.DrawString("", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)
            ev.Graphics.DrawRectangle(drawPen, rect2)

            ' In place of the signature rows, one full-width 450-high box is drawn empty, and only
            ' its lower-right part gets text.
            ypos = ypos + 50

            '设置打印格式
            drawFormat2.Alignment = StringAlignment.Center
            drawFormat2.LineAlignment = StringAlignment.Center

            '设置打印区域
            rect2.Width = Pwidth - Pleft - Pright
            rect2.Height = 450
            rect2.X = Pleft
            rect2.Y = ypos
            ev.Graphics.DrawRectangle(drawPen, rect2)

            '开始打印
            rect2.Width = Pwidth - Pleft - Pright - 400
            rect2.Height = 450 - 320
            ' The text is centred in the part of the box 400 right and 320 down from its corner.
            ' This places the stamp and date block in the lower right of the 450-high box drawn
            ' above.
            rect2.X = Pleft + 400
            rect2.Y = ypos + 320
            ev.Graphics.DrawString("投标人（盖章）" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "日期", New Drawing.Font("宋体", 12, FontStyle.Regular), drawBrush, rect2, drawFormat2)

            ' The footer follows the 450 box; the total is 120 + 50 + 50 + 50 + 400 + 50 + 50 +
            ' 450 = 1220 below Ptop, plus 30.
            ypos = ypos + 450
            '9 打印预算信息
            drawFormat2.Alignment = StringAlignment.Far
            drawFormat2.LineAlignment = StringAlignment.Center

            rect2.Height = 30
            rect2.Width = Pwidth - Pleft - Pright
            rect2.X = Pleft
            rect2.Y = ypos + 30

            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:support@mail.example;QQ:10000000", New Drawing.Font("宋体", 8, FontStyle.Regular), drawBrush, rect2, drawFormat2)


        Catch ex As Exception
            ' As in the budget handler, the full exception is shown, and the remaining blocks of
            ' the page are not drawn.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try


    End Sub

End Class

End Namespace
