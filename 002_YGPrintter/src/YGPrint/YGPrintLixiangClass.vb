' Prints a project initiation request form for one record of the 工程立项 table, shown through a print
' preview dialog. The caller constructs the class with the app and user settings, assigns PrintSet
' to build the PrintDocument with its printer, paper, copies and orientation, and then calls
' PrintLixiiangShenqing with the record id. That method stores the id, works the page size and
' margins into the class fields, attaches the PrintPage handler and shows a MyPrinter preview
' form. The handler reads the record and its project name from the database. It draws the form as
' a fixed grid of boxed cells on one page, moving a vertical cursor down the page.
Namespace YGPrint
Public Class YGPrintLixiangClass
    ''' <summary>
    ''' Page geometry in the units returned by CInch. PrintLixiiangShenqing computes it and the
    ''' PrintPage handler reads it, so a new value only takes effect for the next preview. Pwidth
    ''' and Pheigh are already swapped for landscape.
    ''' </summary>
    Dim Pleft As Integer
    Dim Ptop As Integer
    Dim Pright As Integer
    Dim Pbottom As Integer
    Dim Pwidth As Integer
    Dim Pheigh As Integer
    ''' <summary>
    ''' Id of the record to print. It is stored before the preview opens because the PrintPage
    ''' handler has no parameter through which to receive it.
    ''' </summary>
    Dim _lxid As Integer
    ''' <summary>
    ''' Stays Nothing until PrintSet is assigned, so PrintSet must be set before
    ''' PrintLixiiangShenqing is called.
    ''' </summary>
    Dim PrintDoc As Printing.PrintDocument
    Dim _PrintSet As YGPrintSettings.PrintSettings
    Dim gApp As YGAppSettingClass.YGAppSetting
    Dim gUser As YGCoUserClass.YGCoUser

    Public Sub New(_gApp As YGAppSettingClass.YGAppSetting, _gUser As YGCoUserClass.YGCoUser)
        gApp = _gApp
        gUser = _gUser
        ' Writes a shared field on SMprint, so it is global state: the value copied by the most
        ' recently constructed instance is the one SMprint holds.
        SMprint.Geshihua = YGCoUserClass.YGCoUser.GeShiHua
    End Sub
    ''' <summary>
    ''' Assigning this property rebuilds PrintDoc from scratch. Earlier document settings are
    ''' discarded, and reading the property returns only the settings object, not the document.
    ''' </summary>
    Public Property PrintSet() As YGPrintSettings.PrintSettings
        Get
            Return _PrintSet
        End Get
        Set(value As YGPrintSettings.PrintSettings)
            _PrintSet = value
            PrintDoc = New Printing.PrintDocument()
            PrintDoc.DocumentName = "工程立项表"
            ' With OriginAtMargins off, drawing coordinates are measured from the printable area's
            ' corner. The layout code therefore adds its own Pleft and Ptop offsets instead of
            ' relying on the margins.
            PrintDoc.OriginAtMargins = False
            Dim ps As New Printing.PrinterSettings()
            ps.PrinterName = _PrintSet.PrintName
            ' pg is the printer's default page settings object. It is changed below and then
            ' handed to the document as its DefaultPageSettings.
            Dim pg = ps.DefaultPageSettings
            Dim pp As Boolean = False
            Dim i As Integer = 0
            Dim mySize As Printing.PaperSize
            ' The installed paper sizes are copied into an array so they can be searched by name.
            Dim MyPapetSizes(ps.PaperSizes.Count - 1) As Printing.PaperSize
            ps.PaperSizes.CopyTo(MyPapetSizes, 0)
            With ps
                For i = 0 To MyPapetSizes.Count - 1
                    mySize = MyPapetSizes(i)
                    ' The match must be exact and the first hit wins. When found, i is left at
                    ' that index because Exit For stops the loop before i advances.
                    If mySize.PaperName = _PrintSet.PName Then
                        pp = True
                        Exit For
                    End If
                Next
                If pp = True Then
                    pg.PaperSize = ps.PaperSizes(i)
                Else
                    ' If no installed paper has the configured name, a custom size is built from
                    ' PWidth and PHeight. It uses the same CInch(…, False) conversion that
                    ' PrintLixiiangShenqing applies to the layout.
                    pg.PaperSize = New Printing.PaperSize(_PrintSet.PName, CInch(_PrintSet.PWidth, False), CInch(_PrintSet.PHeight, False))
                End If
                .Copies = _PrintSet.Copys
            End With
            Debug.Print("指定纸型后纸张宽度" & pg.PaperSize.Width)
            With pg
                ' These fixed margins of 10 are added to the printable-area edges when
                ' PrintLixiiangShenqing computes the effective margins.
                .Margins = New Printing.Margins(10, 10, 10, 10)
                ' PXY also decides whether PrintLixiiangShenqing swaps width and height. Both
                ' places must agree, or the layout would be computed for the wrong orientation.
                .Landscape = _PrintSet.PXY
            End With
            PrintDoc.PrinterSettings = ps
            PrintDoc.DefaultPageSettings = pg
            Debug.Print("赋值给文档后纸张宽度" & PrintDoc.DefaultPageSettings.PaperSize.Width)
        End Set
    End Property


    ''' <summary>
    ''' Opens a modal preview of the form for record lxid and returns after the dialog closes. Its
    ''' error handling covers only this setup; drawing errors are handled separately in the
    ''' PrintPage handler.
    ''' </summary>
    Public Sub PrintLixiiangShenqing(ByVal lxid As Integer)
        Try
            _lxid = lxid
            ' The handler is attached only for the life of the dialog and removed afterwards.
            ' Without the removal, each further call would add another handler and every page
            ' would be drawn more than once.
            AddHandler PrintDoc.PrintPage, AddressOf PrintLixiangShenqing_PrintPage
            Dim pg = PrintDoc.DefaultPageSettings
            ' In landscape the paper's height becomes the layout width. For example, with PWidth
            ' 210 and PHeight 297, Pwidth takes CInch(297) and Pheigh takes CInch(210).
            If _PrintSet.PXY Then
                Pwidth = CInch(_PrintSet.PHeight, False)
                Pheigh = CInch(_PrintSet.PWidth, False)
            Else
                Pwidth = CInch(_PrintSet.PWidth, False)
                Pheigh = CInch(_PrintSet.PHeight, False)
            End If

            ' Each margin is the larger of the configured margin and the printer's unprintable
            ' edge plus the fixed margin of 10. For example, with PrintableArea.Left 12, the floor
            ' is 22, so a configured left margin of 30 gives Pleft 30 and one of 15 gives Pleft
            ' 22.
            If _PrintSet.PIsCut Then
                ' In cut mode PLeftRight is added to both the left and right configured margins
                ' before the comparison.
                Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), pg.PrintableArea.Left + pg.Margins.Left)
                Ptop = Math.Max(CInch(_PrintSet.PTop, False), pg.PrintableArea.Top + pg.Margins.Top)
                ' The right floor is the strip between the printable area's right edge and the
                ' page width, plus the margin. For example, Pwidth 827 with PrintableArea.Right
                ' 810 gives 17 + 10 = 27.
                Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - pg.PrintableArea.Right + pg.Margins.Right)
                Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - pg.PrintableArea.Bottom + pg.Margins.Bottom)
            Else
                Pleft = Math.Max(CInch(_PrintSet.PLeft, False), pg.PrintableArea.Left + pg.Margins.Left)
                Ptop = Math.Max(CInch(_PrintSet.PTop, False), pg.PrintableArea.Top + pg.Margins.Top)
                Pright = Math.Max(CInch(_PrintSet.PRight, False), Pwidth - pg.PrintableArea.Right + pg.Margins.Right)
                Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), Pheigh - pg.PrintableArea.Bottom + pg.Margins.Bottom)
            End If
            ' The preview form receives the same settings object so it can work with the
            ' configured printer options.
            Dim MyP = New MyPrinter With {.AutoSizeMode = AutoSizeMode.GrowOnly, .WindowState = FormWindowState.Maximized, .ptSet = _PrintSet}
            MyP.LoadDoc(PrintDoc)
            ' The page selector gets exactly one entry, matching the handler, which draws a single
            ' page.
            MyP.Tsb3.Text = MyP.PrintPreviewControl1.StartPage + 1
            For i = 1 To 1
                MyP.Tsb3.Items.Add(i)
            Next
            MyP.ShowDialog()
            MyP.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintLixiangShenqing_PrintPage
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the whole form on one page. HasMorePages is never set, so the document always ends
    ''' after this page. iTemp is the running top edge of the next row, and prect is reused for
    ''' every cell by overwriting its size and position.
    ''' </summary>
    Private Sub PrintLixiangShenqing_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try
            ' Measured from Ptop, the rows stack as 55, 45, 23, 40, 40, 400, 40, 40, 40, 40, 100,
            ' 100 and 23. The cursor therefore ends 986 units below Ptop before the footer is
            ' placed.
            Dim iTemp As Integer = Ptop
            Dim PrintFormat As New StringFormat With {.LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}
            Dim prect As New Rectangle
            Dim sPen = New Pen(Brushes.Black, 1)
            Dim mPen = New Pen(Brushes.Black, 1.7)
            Dim _Str As String
            Dim _sql = "select ID, pjID, coid, name, text, " & _
            " CrDate, isApply, jine, jine2, 指标, isTrue1, isTrue2, OK, notOK from 工程立项 where id = " & _lxid
            ' Row 0 of this result is read throughout the handler. If no record has this id, the
            ' first access throws and the Catch shows the error on a partly drawn page.
            Dim ZLXIANG = New YGData.MyData(gApp).GetSqlDataByQuick(_sql)

            PrintFormat.Alignment = StringAlignment.Center
            PrintFormat.LineAlignment = StringAlignment.Center
            ' Pwidth - Pleft - Pright is the content width. Every full-width row uses it, and
            ' every split row divides it.
            prect.Width = Pwidth - Pleft - Pright
            prect.Height = 30
            prect.X = Pleft
            ' The company text sits 25 units below Ptop inside the first 55-unit band.
            prect.Y = iTemp + 25
            _Str = gUser.GCoText
            ev.Graphics.DrawString(_Str, New Font("黑体", 16, FontStyle.Bold), Brushes.Black, prect, PrintFormat)

            iTemp = iTemp + 55
            PrintFormat.Alignment = StringAlignment.Center
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Width = Pwidth - Pleft - Pright
            prect.Height = 45
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "工程立项申请单"
            ev.Graphics.DrawString(_Str, New Font("黑体", 28, FontStyle.Bold), Brushes.Black, prect, PrintFormat)


            iTemp = iTemp + 45
            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Width = 380
            prect.Height = 23
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "立项编号:" & SMprint.MyStringLen(ZLXIANG.Rows(0)("id"), 10, "0"c)
            ev.Graphics.DrawString(_Str, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, prect, PrintFormat)

            PrintFormat.Alignment = StringAlignment.Far
            ' The date cell takes all width to the right of the 380-wide number cell and is
            ' right-aligned, so the date ends at the right margin.
            prect.Width = -380 + Pwidth - Pleft - Pright
            prect.X = Pleft + 380
            prect.Y = iTemp
            ' crdate must convert to a date. A null value would throw here.
            _Str = "申请日期:" & CDate(ZLXIANG.Rows(0)("crdate")).ToShortDateString
            ev.Graphics.DrawString(_Str, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, prect, PrintFormat)


            iTemp = iTemp + 23

            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Height = 40
            prect.Width = 100
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "所属项目:"
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            prect.Width = -100 + Pwidth - Pleft - Pright
            prect.X = Pleft + 100
            prect.Y = iTemp
            ' A second query looks up the project name by the record's pjid, and it needs a
            ' matching project row.
            Dim oData = New YGData.MyData(gApp).GetSqlDataByQuick("select name from project where id = " & ZLXIANG.Rows(0)("pjid"))
            _Str = oData.Rows(0)(0)
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            iTemp = iTemp + 40

            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Height = 40
            prect.Width = 100
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "立项名称:"
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            prect.Width = -100 + Pwidth - Pleft - Pright
            prect.X = Pleft + 100
            prect.Y = iTemp
            _Str = ZLXIANG.Rows(0)("name")
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            iTemp = iTemp + 40

            PrintFormat.Alignment = StringAlignment.Center
            PrintFormat.LineAlignment = StringAlignment.Center
            ' A fixed 400-unit box holds the free text of the request. It does not grow with the
            ' text.
            prect.Height = 400
            prect.Width = 100
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "立项事项:"
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            ' The text is inset 8 units from the left and top, while the border uses the un-inset
            ' rectangle, so the text does not touch the lines. The LineLimit flag drops a partial
            ' last line, so overflowing text is cut off instead of spilling into the next row.
            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Near
            prect.Width = -100 + Pwidth - Pleft - Pright - 8
            prect.X = Pleft + 100 + 8
            prect.Y = iTemp + 8
            _Str = ZLXIANG.Rows(0)("text")
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            prect.Width = -100 + Pwidth - Pleft - Pright
            prect.X = Pleft + 100
            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)

            iTemp = iTemp + 400

            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Height = 40
            prect.Width = 100
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "立项金额:"
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            prect.Width = 150
            prect.X = Pleft + 100
            prect.Y = iTemp
            _Str = "￥" & SMprint.MyFormat(ZLXIANG.Rows(0)("jine"), 2, False) & "元"
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            ' The spelled-out amount fills what remains after the 100-wide label and the 150-wide
            ' figure cell.
            prect.Width = -250 + Pwidth - Pleft - Pright
            prect.X = Pleft + 100 + 150
            prect.Y = iTemp
            _Str = "大写:" & SMprint.DxNumber(ZLXIANG.Rows(0)("jine"))
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)


            iTemp = iTemp + 40
            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Height = 40
            prect.Width = 100
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "现场核实:"
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)
            ' Two 100-wide label cells share the row, and the content width minus 200 is split
            ' between the two value cells. For example, with a content width of 767, p15 = 283.5,
            ' and the last cell gets 767 - 200 - 283.5 = 283.5. Values are rounded when stored
            ' into the integer Rectangle.
            Dim p15 As Double = (-200 + Pwidth - Pleft - Pright) / 2

            prect.Width = p15
            prect.X = Pleft + 100
            prect.Y = iTemp
            ' isTrue1 is used directly as a Boolean, so a null value here throws into the Catch.
            _Str = IIf(ZLXIANG.Rows(0)("isTrue1"), "情况属实", "情况不属实")
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            prect.Width = 100
            prect.X = Pleft + 100 + p15
            prect.Y = iTemp
            _Str = "技术可行:"
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)

            ' The last cell takes the remainder of the row rather than p15, so rounding
            ' differences end at the right margin.
            prect.Width = Pwidth - Pleft - Pright - 200 - p15
            prect.X = Pleft + 100 + 100 + p15
            prect.Y = iTemp
            _Str = IIf(ZLXIANG.Rows(0)("isTrue2"), "技术可行,满足规范及验收要求", "技术不可行,不建议立项")
            ev.Graphics.DrawString(_Str, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(sPen, prect)


            '新加三项
            iTemp = iTemp + 40
            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Height = 40
            prect.Width = 100
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "预(概)算额:"
            ' These rows use a bold font and the thicker mPen to set them apart from the rows
            ' above.
            ev.Graphics.DrawString(_Str, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(mPen, prect)
            prect.Width = p15
            prect.X = Pleft + 100
            prect.Y = iTemp
            _Str = SMprint.MyFormat(ZLXIANG.Rows(0)("jine2"), 2, False)
            ev.Graphics.DrawString(_Str, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(mPen, prect)

            prect.Width = 100
            prect.X = Pleft + 100 + p15
            prect.Y = iTemp
            _Str = "经济指标:"
            ev.Graphics.DrawString(_Str, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(mPen, prect)

            prect.Width = Pwidth - Pleft - Pright - 200 - p15
            prect.X = Pleft + 100 + 100 + p15
            prect.Y = iTemp
            _Str = ZLXIANG.Rows(0)("指标")
            ev.Graphics.DrawString(_Str, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(mPen, prect)


            iTemp = iTemp + 40
            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Height = 40
            prect.Width = 100
            prect.X = Pleft
            prect.Y = iTemp
            _Str = "立项结论:"
            ev.Graphics.DrawString(_Str, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(mPen, prect)


            prect.Width = p15
            prect.X = Pleft + 100
            prect.Y = iTemp
            ' ok is tested before notok, so a record with both flags set prints as passed. Only
            ' when neither flag is set does it print as pending.
            If ZLXIANG.Rows(0)("ok") Then
                ev.Graphics.DrawString("通过立项", New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ElseIf ZLXIANG.Rows(0)("notok") Then
                ev.Graphics.DrawString("立项被否决", New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            Else
                ev.Graphics.DrawString("立项尚未通过审批", New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            End If
            ev.Graphics.DrawRectangle(mPen, prect)

            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Width = 100
            prect.X = Pleft + 100 + p15
            prect.Y = iTemp
            _Str = "备注说明:"
            ev.Graphics.DrawString(_Str, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(mPen, prect)

            prect.Width = Pwidth - Pleft - Pright - 200 - p15
            prect.X = Pleft + 100 + 100 + p15
            prect.Y = iTemp
            _Str = "各个部门签名意见详细见附件"
            ev.Graphics.DrawString(_Str, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, prect, PrintFormat)
            ev.Graphics.DrawRectangle(mPen, prect)

            '审批意见
            iTemp = iTemp + 40
            ' sp must have at least seven entries because indexes 0 to 6 are read below. A shorter
            ' array throws into the Catch.
            Dim sp() As String = SMprint.读取审批人(7, 7, gApp, gUser)
            ' Each signature cell is a quarter of the content width. For example, 767 / 4 =
            ' 191.75.
            Dim pw = (Pwidth - Pleft - Pright) / 4
            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Near
            prect.Height = 100
            prect.Width = pw
            prect.X = Pleft
            ' The text starts 8 units below the cell top. prect.Y is reset before the border is
            ' drawn so the box aligns with the row.
            prect.Y = iTemp + 8
            ' An empty name leaves the cell blank with only its border. Otherwise the name is
            ' followed by three line breaks and the 日期 label, leaving space for signing.
            _Str = IIf(Len(sp(0)) > 0, sp(0) & vbCrLf & vbCrLf & vbCrLf & "日期", "")
            ev.Graphics.DrawString(_Str, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)

            prect.Width = pw
            prect.X = Pleft + pw
            prect.Y = iTemp + 8
            _Str = IIf(Len(sp(1)) > 0, sp(1) & vbCrLf & vbCrLf & vbCrLf & "日期", "")
            ev.Graphics.DrawString(_Str, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)

            prect.Width = pw
            prect.X = Pleft + pw + pw
            prect.Y = iTemp + 8
            _Str = IIf(Len(sp(2)) > 0, sp(2) & vbCrLf & vbCrLf & vbCrLf & "日期", "")
            ev.Graphics.DrawString(_Str, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)

            ' The fourth cell spans to the right margin, which absorbs the rounding of the quarter
            ' widths.
            prect.Width = Pwidth - Pleft - Pright - pw * 3
            prect.X = Pleft + pw * 3
            prect.Y = iTemp + 8
            _Str = IIf(Len(sp(3)) > 0, sp(3) & vbCrLf & vbCrLf & vbCrLf & "日期", "")
            ev.Graphics.DrawString(_Str, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)


            iTemp = iTemp + 100
            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Near
            prect.Height = 100
            prect.Width = pw
            prect.X = Pleft
            prect.Y = iTemp + 8
            _Str = IIf(Len(sp(4)) > 0, sp(4) & vbCrLf & vbCrLf & vbCrLf & "日期", "")
            ev.Graphics.DrawString(_Str, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)

            prect.Width = pw
            prect.X = Pleft + pw
            prect.Y = iTemp + 8
            _Str = IIf(Len(sp(5)) > 0, sp(5) & vbCrLf & vbCrLf & vbCrLf & "日期", "")
            ev.Graphics.DrawString(_Str, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, prect, PrintFormat)
            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)

            ' The second signature row has three cells, and the third covers the remaining two
            ' quarters up to the right margin.
            prect.Width = Pwidth - Pleft - Pright - pw * 2
            prect.X = Pleft + pw * 2
            prect.Y = iTemp + 8
            _Str = IIf(Len(sp(6)) > 0, sp(6) & vbCrLf & vbCrLf & vbCrLf & "日期", "")
            ev.Graphics.DrawString(_Str, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, prect, PrintFormat)

            prect.Y = iTemp
            ev.Graphics.DrawRectangle(sPen, prect)

            iTemp = iTemp + 100

            PrintFormat.Alignment = StringAlignment.Near
            PrintFormat.LineAlignment = StringAlignment.Far
            prect.Height = 23
            prect.Width = Pwidth - Pleft - Pright
            prect.X = Pleft
            prect.Y = iTemp
            _Str = ""
            ev.Graphics.DrawString(_Str, New Font("宋体", 9, FontStyle.Regular), Brushes.Black, prect, PrintFormat)

            'by:
            iTemp = iTemp + 23
            PrintFormat.Alignment = StringAlignment.Far
            PrintFormat.LineAlignment = StringAlignment.Center
            prect.Height = 30
            prect.Width = Pwidth - Pleft - Pright
            prect.X = Pleft
            ' The footer's top edge is fixed at the bottom margin line, independent of iTemp. Its
            ' 30-unit band therefore lies inside the bottom margin however far the content
            ' reaches.
            prect.Y = Pheigh - Pbottom

            _Str = "by: 晨星·工程成本与造价管理系统 Email:service@mail.example;QQ:10000000"
            ev.Graphics.DrawString(_Str, New Font("宋体", 8, FontStyle.Regular), Brushes.Black, prect, PrintFormat)




        Catch ex As Exception
            ' An error while drawing leaves whatever was already drawn on the page and reports the
            ' exception in a message box.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

End Class
End Namespace
