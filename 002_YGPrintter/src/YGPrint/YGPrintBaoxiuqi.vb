' Prints fixed-layout single-page forms for a construction work record: a warranty pass
' certificate, a warranty management report, a completion acceptance sheet, a start-of-work order
' and an acceptance sheet. Assign PrintSet first, because its setter builds the PrintDocument,
' paper size and orientation that every later call uses. Each public Print method stores its
' record key or texts in fields, works out page size and margins into the shared P fields,
' attaches its PrintPage handler, shows the MyPrinter preview modally, then detaches the handler.
' Each handler queries the database as it draws, and HasMorePages is never set.
Imports YGSubs.YGSub
Namespace YGPrint

    Public Class YGPrintBaoxiuqi
        ''' <summary>
        ''' Left margin of the drawing area. All four margin fields are written by whichever public
        ''' Print method runs, and read later by its PrintPage handler, so that method has to run
        ''' first. Each holds the larger of the configured margin and the printer's hard offset plus
        ''' the page margin.
        ''' </summary>
        Private Pleft As Integer
        Private Ptop As Integer
        Private Pright As Integer
        Private Pbottom As Integer
        ''' <summary>
        ''' Page width and height after the orientation swap in the Print methods, so Pwidth is
        ''' always the horizontal extent as drawn. Every content width below is Pwidth - Pleft -
        ''' Pright.
        ''' </summary>
        Private Pwidth As Integer
        Private Pheigh As Integer
        Dim DrawBrush As New SolidBrush(Color.Black)
        ''' <summary>
        ''' Work id stored by the three work-based Print methods for their handlers to read, since
        ''' the PrintPage event signature cannot carry it.
        ''' </summary>
        Dim wkid As Integer
        ''' <summary>
        ''' Created only in the PrintSet setter, so it stays Nothing until PrintSet is assigned.
        ''' Until then, any Print method fails at AddHandler and its Catch shows the exception.
        ''' </summary>
        Dim PrintDoc As Printing.PrintDocument
        ''' <summary>
        ''' Paper and margin configuration shared by the setter and by every margin calculation in
        ''' the Print methods.
        ''' </summary>
        Private _PrintSet As YGPrintSettings.PrintSettings
        Private zmryijian As String = ""
        ''' <summary>
        ''' Texts for the start-of-work order, set by PrintPrintKaiGongLing. yshid is also kept here
        ''' as a String and filled from an Integer by PrintZhiliangYanshou.
        ''' </summary>
        Dim yfName, kglTxt, kglid, Jiafang, QianFaRen, yshid As String
        Dim gApp As YGAppSettingClass.YGAppSetting
        Dim gUser As YGCoUserClass.YGCoUser
        Dim ygSub As YGSubs.YGSub
        ''' <summary>
        ''' Server time read once in the constructor. Every printout from this instance shows this
        ''' date, and the warranty report compares the warranty end date against it, so an instance
        ''' kept open for days keeps the old date.
        ''' </summary>
        Dim myNow As Date
        ''' <summary>
        ''' Needs both the application settings and the current user. gApp goes to every database
        ''' query, and gUser supplies the company heading drawn at the top of most forms.
        ''' </summary>
        Public Sub New(_gApp As YGAppSettingClass.YGAppSetting, _gUser As YGCoUserClass.YGCoUser)
            MyBase.New()
            gApp = _gApp
            gUser = _gUser
            ygSub = New YGSubs.YGSub(gApp, gUser)
            ' Reads the time from the server rather than the local clock, through the YGSub helper
            ' built on the line above.
            myNow = ygSub.GetServerTime()
            ' Copies the shared GeShiHua value from YGCoUser onto SMprint before any printing
            ' starts.
            SMprint.Geshihua = YGCoUserClass.YGCoUser.GeShiHua

        End Sub

        ''' <summary>
        ''' Setting this property rebuilds the whole print document. Assigning a new value therefore
        ''' also drops any PrintPage handler attached to the previous PrintDocument.
        ''' </summary>
        Property PrintSet() As YGPrintSettings.PrintSettings
            Get
                Return _PrintSet
            End Get
            Set(ByVal value As YGPrintSettings.PrintSettings)
                _PrintSet = value
                '定义纸张大小,并指定纸张
                PrintDoc = New Printing.PrintDocument
                PrintDoc.DocumentName = "工程保修"
                ' With OriginAtMargins False, drawing coordinates are not shifted by the Margins.
                ' The handlers add their own offsets through Pleft and Ptop instead.
                PrintDoc.OriginAtMargins = False
                ' The configured printer name is applied to a new PrinterSettings. Its
                ' DefaultPageSettings and PaperSizes then describe that printer's own defaults and
                ' supported papers.
                Dim qPrintSet As New Printing.PrinterSettings '查询系统是否存在
                qPrintSet.PrinterName = _PrintSet.PrintName
                ' PageSettings object that is changed below and then handed to PrintDoc, so
                ' changes made here reach the document.
                Dim qDefaultPageSettings As Printing.PageSettings = qPrintSet.DefaultPageSettings

                Dim blExsit As Boolean = False
                Dim paperSizeIndex As Integer = 0
                Dim AllPaperSize() As Printing.PaperSize
                ' Sized to the printer's paper list. With an empty list the bound is -1, the array
                ' is empty, the search loop never runs and the custom-size branch is taken.
                ReDim AllPaperSize(qPrintSet.PaperSizes.Count - 1)
                qPrintSet.PaperSizes.CopyTo(AllPaperSize, 0)
                Dim ps As Printing.PrinterSettings = qPrintSet
                Dim p As Printing.PaperSize
                ' Stops at the first paper whose name exactly equals the configured name, so if
                ' the driver lists a name twice, the earlier entry wins.
                For i As Integer = 0 To AllPaperSize.Count - 1
                    p = AllPaperSize(i)
                    If p.PaperName = _PrintSet.PName Then
                        paperSizeIndex = i
                        blExsit = True
                        Exit For
                    End If
                Next
                If blExsit Then '系统中存在
                    qDefaultPageSettings.PaperSize = qPrintSet.PaperSizes(paperSizeIndex)

                Else
                    ' No matching paper name, so a custom size is built from the configured
                    ' dimensions. PaperSize takes hundredths of an inch, which is the unit CInch's
                    ' result is used in here.
                    qDefaultPageSettings.PaperSize = New Printing.PaperSize(_PrintSet.PName, CInch(_PrintSet.PWidth, False), CInch(_PrintSet.PHeight, False))
                End If
                ' ps refers to the same object as qPrintSet, so the copy count lands on the
                ' settings assigned to PrintDoc below. Setting ps to Nothing afterwards only drops
                ' the alias.
                ps.Copies = _PrintSet.Copys '设置默认打印份数
                ps = Nothing
                Debug.Print("指定纸型后纸张宽度" & qDefaultPageSettings.PaperSize.Width)

                With qDefaultPageSettings
                    ' Margins are in hundredths of an inch, so each side gets one tenth of an
                    ' inch. These values feed the lower bounds of the margin calculations in the
                    ' Print methods.
                    .Margins = New Printing.Margins(10, 10, 10, 10)
                    ' PXY True means landscape. The Print methods test the same flag to swap width
                    ' and height.
                    .Landscape = _PrintSet.PXY

                End With
                ' PrinterSettings is assigned before DefaultPageSettings, so the page settings
                ' built for this printer are the last ones set on the document.
                PrintDoc.PrinterSettings = qPrintSet
                PrintDoc.DefaultPageSettings = qDefaultPageSettings
                Debug.Print("赋值给文档后纸张宽度" & PrintDoc.DefaultPageSettings.PaperSize.Width)

            End Set
        End Property

        ''' <summary>
        ''' Prints the warranty pass certificate for one work id. The id is stored in wkid because
        ''' the handler reads it later while the preview renders.
        ''' </summary>
        Public Sub PrintBaoxiuHegeshu(_wkid As Integer)
            Try
                wkid = _wkid
                ' Attached only for the length of this call and removed after the dialog closes.
                ' Otherwise a later call would run this layout as well as its own on the same
                ' PrintDoc.
                AddHandler PrintDoc.PrintPage, AddressOf PrintBaoxiuHegeshu_PrintPage
                Dim ps As Printing.PageSettings = PrintDoc.DefaultPageSettings '纸张信息
                '配置参数
                If _PrintSet.PXY Then
                    ' In landscape, the configured height becomes the horizontal extent. For
                    ' example, a portrait 210 × 297 setting turns into Pwidth from 297 and Pheigh
                    ' from 210.
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If

                If _PrintSet.PIsCut Then
                    ' In cut mode the extra PLeftRight is added to both side margins. Each margin
                    ' is then raised to the printer's hard offset plus the 10-unit page margin.
                    ' Example: PrintableArea.Left 12 gives a floor of 22, so a configured 15
                    ' becomes 22 and a configured 40 stays 40.
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    ' The unprintable strip on the right is the page width minus
                    ' PrintableArea.Right. Example: Pwidth 827 and Right 810 leave 17, plus the
                    ' margin of 10 gives a floor of 27 for Pright.
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                Else
                    ' Without cut mode, the configured left and right margins are used unchanged,
                    ' subject to the same printer floors.
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                End If
                ps = Nothing
                ' Opens the preview window maximized and passes the print settings along. The
                ' PrintPage handler runs whenever the preview renders the document or prints it.
                Dim pp As New MyPrinter With {.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly,
                                             .WindowState = FormWindowState.Maximized,
                                             .ptSet = _PrintSet}
                pp.LoadDoc(PrintDoc)
                ' The page selector starts at the preview's current page, shown one-based.
                pp.Tsb3.Text = pp.PrintPreviewControl1.StartPage + 1
                ' Only page number 1 is offered, matching the single page every handler draws.
                For i = 1 To 1
                    pp.Tsb3.Items.Add(i)
                Next
                ' ShowDialog blocks until the user closes the preview, so the handler is still
                ' attached during every render or print done from the window.
                pp.ShowDialog()
                pp.Dispose()
                ' Runs only if the lines above completed. If any of them throws, the Catch is
                ' reached with the handler still attached to PrintDoc.
                RemoveHandler PrintDoc.PrintPage, AddressOf PrintBaoxiuHegeshu_PrintPage
            Catch ex As Exception
                ' Any failure, including a missing PrintSet, is shown as the full exception text
                ' in a message box and is not rethrown.
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try

        End Sub

        '打印工程保修合格证明
        Private Sub PrintBaoxiuHegeshu_PrintPage(sender As Object, ev As Printing.PrintPageEventArgs)
            ' Each call rebuilds the whole page from the current fields and fresh query results,
            ' so the preview and the printout each query the database again.
            Try

                Dim ptop_begin = Ptop
                Dim DrawFormat As New StringFormat
                DrawFormat.LineAlignment = StringAlignment.Center
                ' LineLimit shows only whole lines that fit in each layout rectangle, so overlong
                ' text is cut off at a line boundary rather than half-drawn.
                DrawFormat.FormatFlags = StringFormatFlags.LineLimit
                Dim MyRevtangle As New Rectangle
                Dim MyPen As New Pen(Brushes.Black, 1)

                Dim strSql As String
                ' Joins the work row to its project so the project name is available as name2. The
                ' id is concatenated from the Integer wkid.
                strSql = "select work.id,work.code,work.name,work.已竣工,work.竣工日期," +
                    "work.保修终止期,work.默认保修合格,work.确认保修合格,project.Name as name2 from work " +
                    "left join project on work.pjid = project.id " +
                    "where work.id = " + wkid.ToString
                ' The handler reads Rows(0) throughout. If no work row matches, the first access
                ' throws, and the Catch shows it after whatever was already drawn.
                Dim dt = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSql)

                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                ' The company heading is drawn 25 below the top margin in a 30-high band, which is
                ' why the cursor moves by 55 next.
                MyRevtangle.Y = ptop_begin + 25

                ' The cursor advances before DrawString, but the rectangle already holds the old
                ' position, so this order does not change the output. The same pattern recurs
                ' below.
                ptop_begin = ptop_begin + 55
                ev.Graphics.DrawString(gUser.GCoText, New Font("黑体", 16, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)
                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 60
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 60
                ev.Graphics.DrawString("工程保修合格证明", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Near
                ' The 30-high info row is split at a fixed 380: the serial number sits
                ' left-aligned in the first 380, and the date right-aligned in the remainder.
                MyRevtangle.Width = 380
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ' The work id is formatted by MyStringLen with width 10 and fill character '0'.
                ev.Graphics.DrawString("工程流水号:" + MyStringLen(dt.Rows(0).Item("id"), 10, "0"c), New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Far
                MyRevtangle.Width = -380 + Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft + 380
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 30
                ' The printed date is the server time captured at construction, not the time of
                ' printing.
                ev.Graphics.DrawString("日期:" + myNow.ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                ' Grid rows are 40 high with a 90-wide label cell, a 120-wide value cell, a
                ' 90-wide label cell and a last cell taking the rest. With a content width of 747,
                ' the last cell is 747 − 300 = 447.
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("code"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                ' The last cell's width is the content width minus the three fixed cells (90 + 120
                ' + 90), so it shrinks or grows with the paper width.
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40
                ev.Graphics.DrawString(dt.Rows(0).Item("name2"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                ' Name row: a single 90 label followed by one value cell spanning the remaining
                ' width.
                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40
                ev.Graphics.DrawString(dt.Rows(0).Item("name"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("竣工日期:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("竣工日期"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                ' This row uses a 150 label cell for the longer caption, so the final cell is the
                ' content width minus 360.
                MyRevtangle.Width = 150
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("保修期满日期:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -360 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 150
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40

                ev.Graphics.DrawString(dt.Rows(0).Item("保修终止期"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Center
                ' The record block is a fixed 460 high. The caption sits centred in the left 90
                ' column, and the records fill the box to its right.
                MyRevtangle.Height = 460
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("管理记录", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                ' Records are ordered by their own id, so they print in insertion order. The
                ' handler user's name is left-joined, so a record with no matching user still
                ' appears.
                Dim strSql2 As String = "select work保修管理记录.crdate, userx.text, work保修管理记录.tag " +
                                        "from work保修管理记录 left join userx on work保修管理记录.userid = userx.id" +
                                        " where work保修管理记录.wkid = " & dt.Rows(0).Item("id") & " order by work保修管理记录.id"
                Dim dt2 As DataTable = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSql2)

                Dim strCwzjl As String = "工程保修管理记录：" & vbCrLf
                ' Each record becomes a bullet line with date, handler and event, followed by a
                ' blank line. Fields are joined with &, so the values are converted to text.
                For Each d In dt2.Rows
                    strCwzjl &= "● " & d(0) & ",经手:" & d(1) & ",事件:" & d(2) & vbCrLf & vbCrLf
                Next
                ' The end marker is added only while the text is under 700 characters. Longer text
                ' gets no marker, and whatever does not fit the 460 box is dropped by LineLimit.
                If Len(strCwzjl) < 700 Then strCwzjl = strCwzjl & "(以下无内容)"
                DrawFormat.Alignment = StringAlignment.Near
                ' Switches to top-left alignment so the records start at the top of the box
                ' instead of being centred vertically.
                DrawFormat.LineAlignment = StringAlignment.Near

                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(strCwzjl, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ' Moves past the 460 record block. This advance has to match the box height above,
                ' or the later rows overlap it.
                ptop_begin = ptop_begin + 460
                DrawFormat.Alignment = StringAlignment.Center
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("保修结论", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40

                ' The certificate conclusion depends only on the default pass flag. The confirmed
                ' flag selected in the query plays no part here.
                If dt.Rows(0).Item("默认保修合格") Then
                    ev.Graphics.DrawString(" √ 保修合格，同意支付保修金", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                Else
                    ev.Graphics.DrawString(" √ 保修不合格，暂停支付保修金", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                End If

                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                ' A 200-high signature box spans the full content width. Its caption is placed at
                ' a 7-unit inset from the box corner.
                MyRevtangle.Height = 200
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.X = Pleft + 7
                MyRevtangle.Y = ptop_begin + 7
                ev.Graphics.DrawString("会签栏：", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 200

                DrawFormat.Alignment = StringAlignment.Far
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 30
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                ' The footer credit line sits in the 30-high band starting at the bottom margin,
                ' right-aligned in 8-point text. It is outside the content area, below the last
                ' box.
                MyRevtangle.Y = (Pheigh - Pbottom)
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@costsystem.example;QQ:10001000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)


            Catch ex As Exception
                ' Drawing errors are reported per render, so the message can appear once for the
                ' preview and again when printing.
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try


        End Sub

        ''' <summary>
        ''' Prints the warranty management report. The setup matches the certificate, with its own
        ''' handler attached and removed around the preview.
        ''' </summary>
        Public Sub PrintBaoxiuGuanliBaogao(_wkid As Integer)
            Try
                wkid = _wkid
                ' Same attach-preview-detach cycle, so this handler is the only one attached while
                ' this report's preview is open.
                AddHandler PrintDoc.PrintPage, AddressOf PrintBaoxiuGuanliBaogao_PrintPage
                Dim ps As Printing.PageSettings = PrintDoc.DefaultPageSettings '纸张信息
                '配置参数
                If _PrintSet.PXY Then
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If

                If _PrintSet.PIsCut Then
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                Else
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                End If
                ps = Nothing
                Dim pp As New MyPrinter With {.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly,
                                             .WindowState = FormWindowState.Maximized,
                                             .ptSet = _PrintSet}
                pp.LoadDoc(PrintDoc)
                pp.Tsb3.Text = pp.PrintPreviewControl1.StartPage + 1
                For i = 1 To 1
                    pp.Tsb3.Items.Add(i)
                Next
                pp.ShowDialog()
                pp.Dispose()
                RemoveHandler PrintDoc.PrintPage, AddressOf PrintBaoxiuGuanliBaogao_PrintPage
            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try

        End Sub

        '打印工程保修报告
        Private Sub PrintBaoxiuGuanliBaogao_PrintPage(sender As Object, ev As Printing.PrintPageEventArgs)
            ' Report layout: the header and grid rows match the certificate, with a taller record
            ' box, a multi-state conclusion and a two-cell signature row.
            Try

                '获取工程保修信息
                Dim strSql As String
                strSql = "select work.id,work.code,work.name,work.已竣工,work.竣工日期," +
                    "work.保修终止期,work.默认保修合格,work.确认保修合格,project.Name as name2 from work " +
                    "left join project on work.pjid = project.id " +
                    "where work.id = " + wkid.ToString
                ' The work row is queried before any layout variable is set up. If the query
                ' fails, nothing at all is drawn on the page.
                Dim dt = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSql)

                Dim ptop_begin = Ptop
                Dim DrawFormat As New StringFormat
                DrawFormat.LineAlignment = StringAlignment.Center
                DrawFormat.FormatFlags = StringFormatFlags.LineLimit
                Dim MyRevtangle As New Rectangle
                Dim MyPen As New Pen(Brushes.Black, 1)

                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin + 25

                ptop_begin = ptop_begin + 55
                ev.Graphics.DrawString(gUser.GCoText, New Font("黑体", 16, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)
                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 60
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 60
                ev.Graphics.DrawString("工程保修管理报告", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Width = 380
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程流水号:" + MyStringLen(dt.Rows(0).Item("id"), 10, "0"c), New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Far
                MyRevtangle.Width = -380 + Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft + 380
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 30
                ev.Graphics.DrawString("日期:" + myNow.ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("code"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40
                ev.Graphics.DrawString(dt.Rows(0).Item("name2"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40
                ev.Graphics.DrawString(dt.Rows(0).Item("name"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("竣工日期:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("竣工日期"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 150
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("保修期满日期:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -360 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 150
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40

                ev.Graphics.DrawString(dt.Rows(0).Item("保修终止期"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Center
                ' The record box here is 520 high, 60 more than on the certificate, since this
                ' page has no 200-high signature box.
                MyRevtangle.Height = 520
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("管理记录", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                Dim strSql2 As String = "select work保修管理记录.crdate, userx.text, work保修管理记录.tag " +
                                        "from work保修管理记录 left join userx on work保修管理记录.userid = userx.id" +
                                        " where work保修管理记录.wkid = " & wkid & " order by work保修管理记录.id"
                Dim dt2 As DataTable = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSql2)

                Dim strCwzjl As String = "工程保修管理记录：" & vbCrLf
                For Each d In dt2.Rows
                    strCwzjl &= "● " & d(0) & ",经手:" & d(1) & ",事件:" & d(2) & vbCrLf & vbCrLf
                Next
                If Len(strCwzjl) < 700 Then strCwzjl = strCwzjl & "(以下无内容)"
                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin

                ' The cursor jumps past the 520 block before the text is drawn. The rectangle
                ' keeps the block's own top, so the records still start inside it.
                ptop_begin = ptop_begin + 520
                ev.Graphics.DrawString(strCwzjl, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Center
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("保修结论", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin

                ptop_begin = ptop_begin + 40

                ' A confirmed pass overrides everything. Otherwise: not completed means not yet
                ' under warranty; completed is split by whether the server date is past the
                ' warranty end, then by the default pass flag. Example: completed, end date last
                ' month, default flag False gives the expired-with-problems text.
                If Not CBool(dt.Rows(0).Item("确认保修合格")) Then
                    If dt.Rows(0).Item("已竣工") Then
                        ' Compares the instance's captured server time with the stored warranty
                        ' end date.
                        If myNow > dt.Rows(0).Item("保修终止期") Then
                            If dt.Rows(0).Item("默认保修合格") Then
                                ev.Graphics.DrawString(" 工程竣工,已过保修期,当前无质量问题,可以支付质保金", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            Else
                                ev.Graphics.DrawString(" 工程竣工,已过保修期,当前存在质量问题,暂停支付质保金", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            End If
                        Else
                            If dt.Rows(0).Item("默认保修合格") Then
                                ev.Graphics.DrawString(" 工程竣工,未过保修期,当前无质量问题", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            Else
                                ev.Graphics.DrawString(" 工程竣工,未过保修期,当前有质量问题", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            End If
                        End If
                    Else
                        ev.Graphics.DrawString(" 工程未竣工,未进入保修状态", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    End If
                Else
                    ' Reached only when the confirmed pass flag is True, whatever the completion
                    ' or date fields hold.
                    ev.Graphics.DrawString(" √ 保修合格,可以支付质保金", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                End If

                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                ' Halves the content width for the two signature cells. CInt rounds ties to even,
                ' so 747 / 2 = 373.5 gives 374, and the right cell below gets 747 − 374 = 373.
                Dim cell_width = CInt((Pwidth - Pleft - Pright) / 2)

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                MyRevtangle.Height = 130
                MyRevtangle.Width = cell_width
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ' The left cell holds a single signer line and a date line, spaced with blank
                ' lines for handwriting.
                ev.Graphics.DrawString((vbCrLf + " 物业公司(工程部)签名:" +
                                        vbCrLf + vbCrLf + vbCrLf + vbCrLf + " 日期: "),
                                       New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                MyRevtangle.Width = cell_width
                MyRevtangle.X = Pleft + cell_width
                MyRevtangle.Y = ptop_begin
                ' The right cell's text is drawn while the rectangle is still cell_width wide,
                ' then the border is widened to the exact remainder so both cells fill the content
                ' width.
                ev.Graphics.DrawString(" " + vbCrLf + "打印出单签名：          日期：" +
                                       vbCrLf + vbCrLf + vbCrLf + "审核人签名：            日期：",
                           New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ' 0 − cell_width + content width keeps the two cells summing to the content width
                ' after the CInt rounding above.
                MyRevtangle.Width = 0 - cell_width + Pwidth - Pleft - Pright
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ptop_begin = ptop_begin + 130

                DrawFormat.Alignment = StringAlignment.Far
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 30
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                ' The footer is placed at the same bottom-margin band as on the other forms.
                MyRevtangle.Y = (Pheigh - Pbottom)
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@costsystem.example;QQ:10001000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)


            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try


        End Sub

        ''' <summary>
        ''' Prints the completion quality acceptance sheet for one work id, using the same geometry
        ''' and preview cycle as the other Print methods.
        ''' </summary>
        Public Sub PrintZhiliangHegeZhengming(_wkid As Integer)
            Try
                wkid = _wkid
                ' Attached for this call only. While its preview is open, this handler draws the
                ' acceptance-sheet layout for the stored wkid.
                AddHandler PrintDoc.PrintPage, AddressOf PrintZhiliangHegeZhengming_PrintPage
                Dim ps As Printing.PageSettings = PrintDoc.DefaultPageSettings '纸张信息
                '配置参数
                If _PrintSet.PXY Then
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If

                If _PrintSet.PIsCut Then
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                Else
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                End If
                ps = Nothing
                Dim pp As New MyPrinter With {.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly,
                                             .WindowState = FormWindowState.Maximized,
                                             .ptSet = _PrintSet}
                pp.LoadDoc(PrintDoc)
                pp.Tsb3.Text = pp.PrintPreviewControl1.StartPage + 1
                For i = 1 To 1
                    pp.Tsb3.Items.Add(i)
                Next
                pp.ShowDialog()
                pp.Dispose()
                RemoveHandler PrintDoc.PrintPage, AddressOf PrintZhiliangHegeZhengming_PrintPage
            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try

        End Sub

        ''' <summary>
        ''' Lists every acceptance entry of the work in one table, below the work's own fields and
        ''' overall acceptance result.
        ''' </summary>
        Private Sub PrintZhiliangHegeZhengming_PrintPage(sender As Object, ev As Printing.PrintPageEventArgs)
            Try
                Dim strSql As String
                ' Reads the work's acceptance flags straight from the work table. No project join
                ' is done, so this page shows no project name.
                strSql = "select id, code, name, 已竣工, 竣工日期, isapply2, " +
                        "验收合格, 工程不合格, 保修终止期 from work where id = " + wkid.ToString + " order by ID"
                Dim dt As DataTable = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSql)

                Dim ptop_begin = Ptop
                Dim DrawFormat As New StringFormat
                DrawFormat.LineAlignment = StringAlignment.Center
                DrawFormat.FormatFlags = StringFormatFlags.LineLimit
                Dim MyRevtangle As New Rectangle
                Dim MyPen As New Pen(Brushes.Black, 1)

                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin + 25

                ptop_begin = ptop_begin + 55
                ev.Graphics.DrawString(gUser.GCoText, New Font("黑体", 16, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)
                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 60
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程竣工质量验收表", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 60

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Width = 380
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ' The serial here is formatted from wkid with width 7 and fill character '0',
                ' unlike the 10 used on the warranty forms.
                ev.Graphics.DrawString("工程流水号:" + MyStringLen(wkid.ToString, 7, "0"c), New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Far
                MyRevtangle.Width = -380 + Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft + 380
                MyRevtangle.Y = ptop_begin

                ' On this page the cursor advances after the date is drawn; either order gives the
                ' same output, since the rectangle was set first.
                ev.Graphics.DrawString("日期:" + myNow.ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 30

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程编号", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("code"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程名称", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("name"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ptop_begin = ptop_begin + 40

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("竣工日期", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("竣工日期"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("保修日期", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin

                ' The warranty-date value cell is drawn with empty text, so only its border
                ' appears, leaving room to write by hand.
                ev.Graphics.DrawString("", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ptop_begin = ptop_begin + 40

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 80
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收结论", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ' The acceptance result comes from the work's pass flag and is shown as a
                ' tick-pass or cross-fail mark in the 120 cell.
                If dt.Rows(0).Item("验收合格") Then
                    ev.Graphics.DrawString("√合  格", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                Else
                    ev.Graphics.DrawString("×不合格", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                End If
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("结论描述", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                ' The description cell gets empty text, so it prints as a blank bordered area.
                ev.Graphics.DrawString("", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 80

                DrawFormat.Alignment = StringAlignment.Center
                DrawFormat.LineAlignment = StringAlignment.Center
                ' The record block is 470 high. Only its left caption cell is centred; the table
                ' to its right is drawn top-aligned.
                MyRevtangle.Height = 470
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收记录", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ' Final acceptances sort first through 是竣工 desc, then by id. The iif turns the
                ' flag into the type label shown in the table.
                strSql = "select crdate, iif(是竣工 = 1,'竣工验收','过程验收') as type, name, isOK from 工程验收 where wkid = " + _
                         wkid.ToString + " order by 是竣工 desc, ID"
                Dim dt2 As DataTable = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSql)

                ' With no rows, a single notice is drawn in place of the table.
                If dt2.Rows.Count > 0 Then
                    DrawFormat.LineAlignment = StringAlignment.Near
                    MyRevtangle.Height = 45
                    ' The header row sits 7 below the box top. Its columns are 100, 90 and 90
                    ' wide, and the name column takes the content width minus 370, which covers
                    ' those 280 plus the 90 caption column.
                    MyRevtangle.Y = ptop_begin + 7
                    MyRevtangle.Width = 100
                    MyRevtangle.X = Pleft + 90
                    ev.Graphics.DrawString("验收日期", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    MyRevtangle.Width = 90
                    MyRevtangle.X = Pleft + 90 + 100
                    ev.Graphics.DrawString("验收类型", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    MyRevtangle.Width = 90
                    MyRevtangle.X = Pleft + 90 + 100 + 90
                    ev.Graphics.DrawString("验收结论", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    MyRevtangle.Width = Pwidth - Pleft - Pright - 370
                    MyRevtangle.X = Pleft + 90 + 100 + 90 + 90
                    ev.Graphics.DrawString("验收名称", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    Dim i As Integer
                    With dt2
                        ' Rows are 45 high and are not limited to the box. Beyond roughly nine
                        ' rows they are drawn past its bottom edge, over the signature box below.
                        For i = 0 To .Rows.Count - 1
                            DrawFormat.LineAlignment = StringAlignment.Near
                            MyRevtangle.Height = 45
                            ' Row i is placed one row under the header. With 3 rows they sit at
                            ' +52, +97 and +142 from the block top.
                            MyRevtangle.Y = ptop_begin + 7 + 45 * (i + 1)
                            MyRevtangle.Width = 100
                            MyRevtangle.X = Pleft + 90
                            ' The date is converted with CDate and shown in short format, so a
                            ' missing date makes the conversion throw and ends drawing in the
                            ' Catch.
                            ev.Graphics.DrawString(CDate(.Rows(i).Item("crdate")).ToShortDateString,
                                                   New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            MyRevtangle.Width = 90
                            MyRevtangle.X = Pleft + 90 + 100
                            ev.Graphics.DrawString(.Rows(i).Item("type"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            MyRevtangle.Width = 90
                            MyRevtangle.X = Pleft + 90 + 100 + 90
                            ' IIf picks the pass or fail mark from the isOK flag of each row.
                            ev.Graphics.DrawString(IIf(.Rows(i).Item("isOK"), "√ 合  格", "× 不合格"),
                                                   New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            MyRevtangle.Width = Pwidth - Pleft - Pright - 370
                            MyRevtangle.X = Pleft + 90 + 100 + 90 + 90
                            ev.Graphics.DrawString(.Rows(i).Item("name"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                        Next
                        ' After a VB For loop the counter equals the row count, so the end marker
                        ' lands one row below the last entry. With 3 rows it sits at +187.
                        MyRevtangle.Y = ptop_begin + 7 + 45 * (i + 1)
                        MyRevtangle.Width = Pwidth - Pleft - Pright - 90
                        MyRevtangle.X = Pleft + 90
                        ev.Graphics.DrawString("------以下无-----", New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                    End With
                Else
                    ' The leading line break pushes the notice one line down from the box top.
                    ev.Graphics.DrawString(vbCrLf + " (当前系统未录入验收记录)", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                End If


                ' Moves past the 470 block whatever number of rows was drawn, so the signature box
                ' position never depends on the data.
                ptop_begin = ptop_begin + 470

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                MyRevtangle.Height = 200
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.X = Pleft + 7
                MyRevtangle.Y = ptop_begin + 7
                ev.Graphics.DrawString("会签栏：", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 200

                DrawFormat.Alignment = StringAlignment.Far
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 30
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                MyRevtangle.Y = (Pheigh - Pbottom)
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@costsystem.example;QQ:10001000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try
        End Sub


        ''' <summary>
        ''' The start-of-work order draws only the texts passed in here, with no database query.
        ''' QianFaRen picks the issuer signature layout and defaults to the developer-only block.
        ''' </summary>
        Public Sub PrintPrintKaiGongLing(_yfName As String, _kglTxt As String, _kglid As String, _Jiafang As String, Optional _QianFaRen As String = "开发商")
            Try
                yfName = _yfName
                kglTxt = _kglTxt
                kglid = _kglid
                ' Any value other than the three cases in the handler's Select Case gives a page
                ' with no issuer signature block.
                QianFaRen = _QianFaRen
                Jiafang = _Jiafang
                ' Same attach-preview-detach cycle as the other forms, with the stored strings
                ' read by the handler.
                AddHandler PrintDoc.PrintPage, AddressOf PrintKaiGongLing_PrintPage
                Dim ps = PrintDoc.DefaultPageSettings
                If _PrintSet.PXY Then
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If

                If _PrintSet.PIsCut Then
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                Else
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                End If
                ps = Nothing
                Dim pp As New MyPrinter With {.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly,
                                             .WindowState = FormWindowState.Maximized,
                                             .ptSet = _PrintSet}
                pp.LoadDoc(PrintDoc)
                pp.Tsb3.Text = pp.PrintPreviewControl1.StartPage + 1
                For i = 1 To 1
                    pp.Tsb3.Items.Add(i)
                Next
                pp.ShowDialog()
                pp.Dispose()
                RemoveHandler PrintDoc.PrintPage, AddressOf PrintKaiGongLing_PrintPage

            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try

        End Sub

        '打印工程开工令
        Private Sub PrintKaiGongLing_PrintPage(sender As Object, ev As Printing.PrintPageEventArgs)
            Try
                ' Layout: heading with the employer name, title, number and date row, then a body
                ' box above a 180-high contractor strip pinned to the bottom margin.
                Dim ptop_begin = Ptop
                Dim DrawFormat As New StringFormat
                DrawFormat.LineAlignment = StringAlignment.Center
                DrawFormat.FormatFlags = StringFormatFlags.LineLimit
                Dim MyRevtangle As New Rectangle
                ' A 1.5-wide pen, thicker than the 1-wide pen of the other forms, draws the two
                ' boxes of this page.
                Dim MyPen As New Pen(Brushes.Black, 1.5)

                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin + 25

                ptop_begin = ptop_begin + 55
                ' The heading is the employer text passed by the caller, not the logged-in user's
                ' company as on the other forms.
                ev.Graphics.DrawString(Jiafang, New Font("黑体", 16, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)
                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 60
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程施工开工令", New Font("黑体", 26, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 60

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Width = 380
                MyRevtangle.Height = 35
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ' The order number is shown exactly as passed, with no padding.
                ev.Graphics.DrawString("开工令编号:" + kglid, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Far
                MyRevtangle.Width = -380 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 380
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("打印日期:" + myNow.ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 35

                MyRevtangle.Width = Pwidth - Pleft - Pright
                ' The body box runs from the cursor down to the top of the bottom strip. Example:
                ' Pheigh 1169, Pbottom 40, cursor 190 gives a height of 1169 − 190 − 40 − 180 =
                ' 759.
                MyRevtangle.Height = Pheigh - ptop_begin - Pbottom - 180
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                '画签字栏
                MyRevtangle.Height = 180
                MyRevtangle.X = Pleft
                ' The strip's bottom edge is Pheigh − Pbottom, the same line where the footer band
                ' starts.
                MyRevtangle.Y = (Pheigh - Pbottom - 180)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                ' The addressee line "致：" plus the contractor name is drawn in the first 40 of the
                ' body box.
                MyRevtangle.Y = ptop_begin
                Dim str As String = "致：" + yfName
                ev.Graphics.DrawString(str, New Font("宋体", 14, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 40

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                ' The order text gets half of the space left to the bottom margin. The Double
                ' result is rounded on assignment with ties to even: (1169 − 230 − 40) / 2 = 449.5
                ' gives 450.
                MyRevtangle.Height = (Pheigh - ptop_begin - Pbottom) / 2
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(kglTxt, New Font("宋体", 14, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ' The cursor is an inferred Integer, so it is rounded too: 230 + 449.5 = 679.5
                ' gives 680. The issuer blocks start there.
                ptop_begin = ptop_begin + (Pheigh - ptop_begin - Pbottom) / 2

                ' Matches the exact caller string. The single-issuer cases sit in the right half;
                ' the combined case puts the supervisor on the left and the developer on the
                ' right.
                Select Case QianFaRen
                    Case "开发商"
                        DrawFormat.Alignment = StringAlignment.Near
                        MyRevtangle.Height = 140
                        ' Right half less a 10 gap. With a content width of 747 this is 747 −
                        ' 373.5 − 10 = 363.5, rounded to 364, and X below is Pleft + 383.5,
                        ' rounded to Pleft + 384.
                        MyRevtangle.Width = Pwidth - Pleft - Pright - (Pwidth - Pleft - Pright) / 2 - 10
                        MyRevtangle.X = Pleft + 10 + (Pwidth - Pleft - Pright) / 2
                        MyRevtangle.Y = ptop_begin
                        str = "发 包 人： （盖章）" + vbCrLf + vbCrLf + vbCrLf + "现场工程师：" + vbCrLf + vbCrLf + "签发日期："
                        ev.Graphics.DrawString(str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    Case "监理公司"
                        DrawFormat.Alignment = StringAlignment.Near
                        MyRevtangle.Height = 140
                        MyRevtangle.Width = Pwidth - Pleft - Pright - (Pwidth - Pleft - Pright) / 2 - 10
                        MyRevtangle.X = Pleft + 10 + (Pwidth - Pleft - Pright) / 2
                        MyRevtangle.Y = ptop_begin
                        str = "监理公司： （盖章）" + vbCrLf + vbCrLf + vbCrLf + "监理工程师：" + vbCrLf + vbCrLf + "签发日期："
                        ev.Graphics.DrawString(str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    Case "开发商与监理公司"
                        DrawFormat.Alignment = StringAlignment.Near
                        MyRevtangle.Height = 140
                        MyRevtangle.Width = (Pwidth - Pleft - Pright) / 2
                        ' In the combined case, the supervisor block starts 10 inside the left
                        ' margin and is half the content width wide.
                        MyRevtangle.X = Pleft + 10
                        MyRevtangle.Y = ptop_begin
                        str = "监理公司： （盖章） " + vbCrLf + vbCrLf + vbCrLf + "监理工程师：" + vbCrLf + vbCrLf + "签发日期："
                        ev.Graphics.DrawString(str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                        DrawFormat.Alignment = StringAlignment.Near
                        MyRevtangle.Height = 140
                        MyRevtangle.Width = Pwidth - Pleft - Pright - (Pwidth - Pleft - Pright) / 2 - 10
                        MyRevtangle.X = Pleft + 10 + (Pwidth - Pleft - Pright) / 2
                        MyRevtangle.Y = ptop_begin
                        str = "发 包 人： （盖章）" + vbCrLf + vbCrLf + vbCrLf + "现场工程师：" + vbCrLf + vbCrLf + "签发日期："
                        ev.Graphics.DrawString(str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                End Select

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 180
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                MyRevtangle.Y = (Pheigh - Pbottom - 180)
                str = " 承包人意见及签收栏："

                ' The caption starts 10 below the top of the bottom strip, inside the box drawn
                ' earlier.
                MyRevtangle.Y = Pheigh - Pbottom - 180 + 10
                ev.Graphics.DrawString(str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Far
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 30
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                ' Shares the footer band with the other forms, just below the contractor strip.
                MyRevtangle.Y = (Pheigh - Pbottom)
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@costsystem.example;QQ:10001000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try

        End Sub

        ''' <summary>
        ''' Prints one acceptance entry by its id, with its signatures. The Integer id is stored in
        ''' the String field yshid.
        ''' </summary>
        Public Sub PrintZhiliangYanshou(_yshid As Integer)
            Try
                ' The Integer becomes its decimal text here. The handler concatenates that text
                ' into SQL and turns it back with CInt for the signature lookup.
                yshid = _yshid
                AddHandler PrintDoc.PrintPage, AddressOf PrintZhiliangYanshou_PrintPage
                Dim ps = PrintDoc.DefaultPageSettings
                If _PrintSet.PXY Then
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If

                If _PrintSet.PIsCut Then
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                Else
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), ps.PrintableArea.Left + ps.Margins.Left)
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), ps.PrintableArea.Top + ps.Margins.Top)
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - ps.PrintableArea.Right + ps.Margins.Right)
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - ps.PrintableArea.Bottom + ps.Margins.Bottom)
                End If
                ps = Nothing
                Dim pp As New MyPrinter With {.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly,
                                             .WindowState = FormWindowState.Maximized,
                                             .ptSet = _PrintSet}
                pp.LoadDoc(PrintDoc)
                pp.Tsb3.Text = pp.PrintPreviewControl1.StartPage + 1
                For i = 1 To 1
                    pp.Tsb3.Items.Add(i)
                Next
                pp.ShowDialog()
                pp.Dispose()
                RemoveHandler PrintDoc.PrintPage, AddressOf PrintZhiliangYanshou_PrintPage

            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try

        End Sub

        Private Sub PrintZhiliangYanshou_PrintPage(sender As Object, ev As Printing.PrintPageEventArgs)
            Try
                Dim strSql As String
                ' Left join to work supplies the work code and name, so the acceptance entry still
                ' prints if its work row is missing, with empty work fields.
                strSql = "select 工程验收.id, 工程验收.crdate, 工程验收.是竣工, " +
                    "工程验收.name, 工程验收.text, 工程验收.isOK, work.code, work.name as name2 from 工程验收 " +
                    "left join work on 工程验收.wkid = work.id where 工程验收.id = " + yshid
                Dim dt As DataTable = (New YGData.MyData(gApp)).GetSqlDataByQuick(strSql)

                Dim ptop_begin = Ptop
                Dim DrawFormat As New StringFormat
                DrawFormat.LineAlignment = StringAlignment.Center
                DrawFormat.FormatFlags = StringFormatFlags.LineLimit
                Dim MyRevtangle As New Rectangle
                Dim MyPen As New Pen(Brushes.Black, 1)

                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin + 25

                ptop_begin = ptop_begin + 55
                ev.Graphics.DrawString(gUser.GCoText, New Font("黑体", 16, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)
                DrawFormat.Alignment = StringAlignment.Center
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.Height = 60
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程质量验收表", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 60

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Width = 380
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ' On this form the print date takes the left half of the info row, and the right
                ' half is drawn empty.
                ev.Graphics.DrawString("打印日期:" + myNow.ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                DrawFormat.Alignment = StringAlignment.Far
                MyRevtangle.Width = -380 + Pwidth - Pleft - Pright
                MyRevtangle.Height = 30
                MyRevtangle.X = Pleft + 380
                MyRevtangle.Y = ptop_begin

                ev.Graphics.DrawString("", New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 30

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收编号", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ' The acceptance id is formatted by MyStringLen with width 7 and fill character
                ' '0', the same width as the completion sheet's serial.
                ev.Graphics.DrawString(MyStringLen(yshid, 7, "0"c), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收名称", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("name"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ptop_begin = ptop_begin + 40

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程编号", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("code"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("工程名称", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("name2"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                ptop_begin = ptop_begin + 40

                DrawFormat.Alignment = StringAlignment.Near
                MyRevtangle.Height = 40
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收日期", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString(dt.Rows(0).Item("crdate"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收类型", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin
                ' The final-acceptance flag picks the type label, the same wording the completion
                ' sheet gets from its SQL iif.
                ev.Graphics.DrawString(IIf(dt.Rows(0).Item("是竣工"), "竣工验收", "过程验收"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ptop_begin = ptop_begin + 40

                DrawFormat.Alignment = StringAlignment.Center
                DrawFormat.LineAlignment = StringAlignment.Center
                ' The signature record block is 340 high. Rows are 40 apart here, so about seven
                ' fit below the header before they spill past the box.
                MyRevtangle.Height = 340
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收记录", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near
                MyRevtangle.Width = -90 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ' Signatures come from QianMingRead for this acceptance id. The table below reads
                ' them by column position: 1 signer, 2 date, 3 opinion, 4 agreement flag.
                Dim dt2 As DataTable = QianMingRead(CInt(yshid), 19, gApp, False)
                If dt2.Rows.Count > 0 Then

                    DrawFormat.Alignment = StringAlignment.Near
                    DrawFormat.LineAlignment = StringAlignment.Near

                    MyRevtangle.Height = 40
                    MyRevtangle.Y = ptop_begin + 7
                    MyRevtangle.Width = 100
                    MyRevtangle.X = Pleft + 90
                    ev.Graphics.DrawString("签名人", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    MyRevtangle.Width = 100
                    MyRevtangle.X = Pleft + 90 + 100
                    ev.Graphics.DrawString("日期", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    MyRevtangle.Width = 70
                    MyRevtangle.X = Pleft + 90 + 100 + 100
                    ev.Graphics.DrawString("结论", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    ' Column widths 100, 100 and 70 add up to 270, so the opinion column gets the
                    ' content width minus 270.
                    MyRevtangle.Width = Pwidth - Pleft - Pright - 270
                    MyRevtangle.X = Pleft + 90 + 100 + 100 + 70
                    ev.Graphics.DrawString("签意见", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    Dim i As Integer
                    With dt2
                        For i = 0 To .Rows.Count - 1
                            ' Row i sits 40 × (i + 1) below the header at +7. With 2 signatures,
                            ' the rows are at +47 and +87 and the end marker at +127.
                            MyRevtangle.Y = ptop_begin + 7 + 40 * (i + 1)
                            MyRevtangle.Width = 100
                            MyRevtangle.X = Pleft + 90
                            ev.Graphics.DrawString(.Rows(i).Item(1), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            MyRevtangle.Width = 100
                            MyRevtangle.X = Pleft + 90 + 100
                            ' The date column goes through CDate, so a non-date value throws and
                            ' stops the page in the Catch.
                            ev.Graphics.DrawString(CDate(.Rows(i).Item(2)).ToShortDateString, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            MyRevtangle.Width = 70
                            MyRevtangle.X = Pleft + 90 + 100 + 100
                            ' The agreement flag in column 4 picks the agree or disagree mark.
                            ev.Graphics.DrawString(IIf(.Rows(i).Item(4), "√同意", "×不同意"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                            MyRevtangle.Width = Pwidth - Pleft - Pright - 270
                            MyRevtangle.X = Pleft + 90 + 100 + 100 + 70
                            ev.Graphics.DrawString(.Rows(i).Item(3), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                        Next
                        ' Uses the loop counter left at the row count to place the end marker just
                        ' below the last signature.
                        MyRevtangle.Y = ptop_begin + 7 + 40 * (i + 1)
                        MyRevtangle.Width = Pwidth - Pleft - Pright - 90
                        MyRevtangle.X = Pleft + 90
                        ev.Graphics.DrawString("------以下无-----", New Font("宋体", 10, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                    End With
                Else
                    ev.Graphics.DrawString(vbCrLf + " (当前系统未录入验收记录)", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                End If

                ptop_begin = ptop_begin + 340

                DrawFormat.Alignment = StringAlignment.Center
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 140
                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收结论", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.Width = 120
                MyRevtangle.X = Pleft + 90
                MyRevtangle.Y = ptop_begin
                ' The entry's own isOK flag sets the overall verdict, whatever the individual
                ' signatures say.
                If dt.Rows(0).Item("isOK") Then
                    ev.Graphics.DrawString("√合  格", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                Else
                    ev.Graphics.DrawString("×不合格", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                End If
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                MyRevtangle.Width = 90
                MyRevtangle.X = Pleft + 90 + 120
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawString("验收描述", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft + 90 + 120 + 90
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)

                ' The description text is inset 7 from the left and top of its cell, and is 7
                ' narrower so it stays inside the border.
                MyRevtangle.Width = -300 + Pwidth - Pleft - Pright - 7
                MyRevtangle.X = Pleft + 90 + 120 + 90 + 7
                MyRevtangle.Y = ptop_begin + 7
                ev.Graphics.DrawString(dt.Rows(0).Item("text"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 140

                DrawFormat.Alignment = StringAlignment.Near
                DrawFormat.LineAlignment = StringAlignment.Near

                ' A 260-high countersign box, taller than the 200 box on the warranty certificate,
                ' fills the space down toward the footer.
                MyRevtangle.Height = 260
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                MyRevtangle.Y = ptop_begin
                ev.Graphics.DrawRectangle(MyPen, MyRevtangle)
                MyRevtangle.X = Pleft + 7
                MyRevtangle.Y = ptop_begin + 7
                ev.Graphics.DrawString("会签栏：", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

                ptop_begin = ptop_begin + 260

                DrawFormat.Alignment = StringAlignment.Far
                DrawFormat.LineAlignment = StringAlignment.Center
                MyRevtangle.Height = 30
                MyRevtangle.Width = Pwidth - Pleft - Pright
                MyRevtangle.X = Pleft
                ' The footer is drawn at the bottom margin band as on every other form in this
                ' class.
                MyRevtangle.Y = (Pheigh - Pbottom)
                ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:contact@costsystem.example;QQ:10001000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, MyRevtangle, DrawFormat)

            Catch ex As Exception
                MsgBox(ex.ToString(), vbOKOnly, "温馨提示")
            End Try

        End Sub

    End Class
End Namespace
