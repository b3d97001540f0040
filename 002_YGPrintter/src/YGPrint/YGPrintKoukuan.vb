' Prints one deduction notice, read from the 零星扣款单 table, through a preview dialog. Setting
' PrintSet must come first: it builds the PrintDocument with the chosen printer, paper, copies and
' orientation. PrintKoukuandan then stores the record id, turns the settings into page size and
' margins in the shared P* fields, attaches the page handler and opens the MyPrinter preview.
' Koukuandan_PrintPage reads those fields and the id, queries the database and draws the form top
' to bottom, advancing a running y position.
Imports System.Drawing.Printing
Imports YGData
Imports FenbeVex.SMprint
Imports YGSubs
Imports YGCoUserClass
Imports YGAppSettingClass
Imports YGPrintSettings

Namespace YGPrint
Public Class YGPrintKoukuan
    ''' <summary>
    ''' Page geometry in print units. PrintKoukuandan fills these fields and Koukuandan_PrintPage
    ''' reads them. Pwidth and Pheigh are already swapped for landscape.
    ''' </summary>
    Dim Pleft, Ptop, Pright, Pbottom, Pwidth, Pheigh As Integer
    ''' <summary>
    ''' Record id saved by PrintKoukuandan so the PrintPage handler, which gets no argument for it,
    ''' knows which deduction to query.
    ''' </summary>
    Dim intkkdid As Integer
    Dim PrintDoc As PrintDocument
    Dim _PrintSet As PrintSettings
    Dim gApp As YGAppSetting
    Dim gUser As YGCoUser
    Public Sub New(ByVal _gApp As YGAppSetting, ByVal _gUser As YGCoUser)
        gApp = _gApp
        gUser = _gUser
        Geshihua = YGCoUser.GeShiHua
    End Sub

    ''' <summary>
    ''' Each assignment replaces PrintDoc with a new PrintDocument, so a handler attached to the old
    ''' one no longer fires.
    ''' </summary>
    Public Property PrintSet As PrintSettings
        Get
            Return _PrintSet
        End Get
        Set(ByVal value As PrintSettings)
            _PrintSet = value
            PrintDoc = New PrintDocument
            PrintDoc.DocumentName = "工程款审批表"
            PrintDoc.OriginAtMargins = False
            Dim ptSetP = New System.Drawing.Printing.PrinterSettings
            ptSetP.PrinterName = _PrintSet.PrintName
            ' ptSet is the PageSettings object of ptSetP. The paper, margin and orientation
            ' changes below are made on it and then handed to the document.
            Dim ptSet = ptSetP.DefaultPageSettings
            Dim psfound As Boolean = False
            Dim i As Integer = 0
            Dim ifound As Integer = 0
            Dim ps As System.Drawing.Printing.PaperSize
            ' The array has PaperSizes.Count slots. If the printer reports no sizes, the loop
            ' below does not run and the custom size branch is taken.
            Dim myPs(ptSetP.PaperSizes.Count - 1) As PaperSize
            ptSetP.PaperSizes.CopyTo(myPs, 0)
            With ptSetP
                For i = 0 To myPs.Count - 1
                    ps = myPs(i)
                    ' The first paper whose name equals PName wins. Names are compared exactly, so
                    ' a differently cased name falls through to the custom size.
                    If ps.PaperName = _PrintSet.PName Then
                        ifound = i
                        psfound = True
                        Exit For
                    End If
                Next
                If psfound Then
                    ptSet.PaperSize = ptSetP.PaperSizes(ifound)
                Else
                    ' When the printer has no paper with that name, a custom size is built from
                    ' the stored width and height, converted by CInch.
                    ptSet.PaperSize = New PaperSize(_PrintSet.PName, CInch(_PrintSet.PWidth, False), CInch(_PrintSet.PHeight, False))
                End If
                .Copies = _PrintSet.Copys
            End With

            Debug.Print("指定纸型后纸张宽度" + CStr(ptSet.PaperSize.Width))
            With ptSet
                ' Margins of 10 on each side (0.1 inch in PageSettings units). PrintKoukuandan
                ' uses them only as a lower bound when it computes the drawing margins.
                .Margins = New Margins(10, 10, 10, 10)
                .Landscape = _PrintSet.PXY
            End With

            PrintDoc.PrinterSettings = ptSetP
            PrintDoc.DefaultPageSettings = ptSet
            Debug.Print("赋值给文档后纸张宽度" + CStr(PrintDoc.DefaultPageSettings.PaperSize.Width))

        End Set
    End Property


    ''' <summary>
    ''' PrintSet must be assigned beforehand. Otherwise PrintDoc is Nothing, and the failure is
    ''' caught and shown as the print-settings message.
    ''' </summary>
    Public Sub PrintKoukuandan(ByVal _kkdid As Integer)

        Try

            intkkdid = _kkdid

            ' The handler is attached while the preview is open and removed once it is closed.
            AddHandler PrintDoc.PrintPage, AddressOf Koukuandan_PrintPage


            With PrintDoc.DefaultPageSettings
                ' In landscape (PXY) the stored width and height swap roles, so Pwidth is always
                ' the horizontal extent that the layout below uses.
                If _PrintSet.PXY Then
                    Pwidth = CInch(_PrintSet.PHeight, False)
                    Pheigh = CInch(_PrintSet.PWidth, False)
                Else
                    Pwidth = CInch(_PrintSet.PWidth, False)
                    Pheigh = CInch(_PrintSet.PHeight, False)
                End If

                ' Each margin is the larger of the user margin and the printer's unprintable edge
                ' plus the page margin. For example, with Pwidth 827, PrintableArea.Right 807 and
                ' Margins.Right 10, the printer bound is 827-807+10=30, so a user right margin
                ' converting to 20 gives Pright 30. When PIsCut is set, PLeftRight is added to
                ' both the left and right user values before the comparison.
                If _PrintSet.PIsCut Then
                    Pleft = Math.Max(CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), (.PrintableArea.Left + .Margins.Left))
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), (.PrintableArea.Top + .Margins.Top))
                    Pright = Math.Max(CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), (Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), (Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                Else
                    Pleft = Math.Max(CInch(_PrintSet.PLeft, False), (.PrintableArea.Left + .Margins.Left))
                    Ptop = Math.Max(CInch(_PrintSet.PTop, False), (.PrintableArea.Top + .Margins.Top))
                    Pright = Math.Max(CInch(_PrintSet.PRight, False), (Pwidth - .PrintableArea.Right + .Margins.Right))
                    Pbottom = Math.Max(CInch(_PrintSet.PBottom, False), (Pheigh - .PrintableArea.Bottom + .Margins.Bottom))
                End If
            End With

            Dim fmMyPrint As New MyPrinter
            With fmMyPrint

                .AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
                .WindowState = FormWindowState.Maximized

                .ptSet = _PrintSet
                .LoadDoc(PrintDoc) '将打印文档类文件传给打印预览窗体

                ' The page box shows StartPage+1 because the preview control counts pages from
                ' zero.
                .Tsb3.Text = .PrintPreviewControl1.StartPage + 1

                ' Exactly one page entry is listed, which matches the handler: it never sets
                ' HasMorePages, so the document always has one page.
                For u = 1 To 1
                    .Tsb3.Items.Add(u)
                Next
                .ShowDialog()

            End With
            ' ShowDialog blocks until the preview closes, so the form is disposed and the handler
            ' removed only after all previewing and printing from it are done.
            fmMyPrint.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf Koukuandan_PrintPage


        Catch ex As Exception
            MsgBox("打印错误，请检查打印设置！", MsgBoxStyle.Critical, "错误")
        End Try

    End Sub


    ''' <summary>
    ''' Runs for the single page of the notice. Every run re-queries the database, so preview and
    ''' actual print each fetch fresh data. If the record id returns no rows, ht.Rows(0) throws, and
    ''' the whole exception text is shown in a message box.
    ''' </summary>
    Private Sub Koukuandan_PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)

        Try
            'sender 表示打印事件的发件人，通常是打印事件的发起者（或者调用者）

            Dim i As Integer = Ptop


            With ev.Graphics
                ' sFmt is one shared StringFormat whose Alignment and LineAlignment are changed
                ' block by block. Each block depends on the values left by the block before it, so
                ' reordering blocks changes how text is placed.
                Dim sFmt As New StringFormat With {.LineAlignment = StringAlignment.Center, .FormatFlags = Drawing.StringFormatFlags.LineLimit}
                ' Rectangle holds integers, so the widths below, which derive from the Integer P*
                ' fields, need no rounding.
                Dim rectF As New Rectangle

                Dim mPen As New Pen(Brushes.Black, 1)

                Dim SQL As String = "select 零星扣款单.id,零星扣款单.code,零星扣款单.text,danweiku.name, 零星扣款单.jine,零星扣款单.isapply,零星扣款单.ok,'',零星扣款单.pjid,零星扣款单.wkid, userx.text, 零星扣款单.crdate, 零星扣款单.wxid from (零星扣款单 left join danweiku on 零星扣款单.yfid=danweiku.id) left join userx on 零星扣款单.userid=userx.id where 零星扣款单.id = " & intkkdid
                Dim ht As DataTable
                ht = New MyData(gApp).GetSqlDataByQuick(SQL)

                sFmt.Alignment = StringAlignment.Center
                ' Content width is Pwidth-Pleft-Pright. Every full-width row uses it, and split
                ' rows subtract their fixed label widths from it.
                rectF.Width = Pwidth - Pleft - Pright - 0 * 2
                rectF.Height = 30
                rectF.X = Pleft + 0
                rectF.Y = i + 25
                ' The running position i jumps 55 while the company name box starts 25 below Ptop.
                ' After the title, i is Ptop+115. The rows then add 30, 50, 50, 50, 50, 300, 40,
                ' 100, 140, 60 and 30, ending at Ptop+1015.
                i = i + 55
                .DrawString(gUser.GCoText, New Font("黑体", 16, FontStyle.Bold Or FontStyle.Regular), Brushes.Black, rectF, sFmt)   '单位名称

                sFmt.Alignment = StringAlignment.Center
                rectF.Width = Pwidth - Pleft - Pright - 0 * 2
                rectF.Height = 60
                rectF.X = Pleft + 0
                rectF.Y = i
                i = i + 60
                .DrawString("工程款扣款(违约金)通知单", New Font("黑体", 28, FontStyle.Bold Or FontStyle.Regular), Brushes.Black, rectF, sFmt)


                ''=============================
                sFmt.Alignment = StringAlignment.Near
                rectF.Width = 380
                rectF.Height = 30
                rectF.X = Pleft
                rectF.Y = i

                .DrawString("扣款单ID号:" + MyStringLen(CStr(ht.Rows(0)("id")), 10, "0"c) + "   扣款单编号:" & ht.Rows(0)("code"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)

                sFmt.Alignment = StringAlignment.Far
                ' The right half starts 380 in and takes the remaining width, with far alignment
                ' so the date ends at the right margin.
                rectF.Width = -380 + Pwidth - Pleft - Pright - 0 * 2
                rectF.Height = 30
                rectF.X = Pleft + 380
                rectF.Y = i
                i = i + 30

                ' A wxid of zero or less prints " (无)" instead of a linked repair-order id.
                .DrawString("关联维修单:" & IIf(ht.Rows(0)("wxid") <= 0, " (无)", ht.Rows(0)("wxid")) & "   日期:" & ht.Rows(0)("crdate"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)


                sFmt.Alignment = StringAlignment.Near
                rectF.Height = 50
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i
                .DrawString("合同编号:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)

                .DrawRectangle(mPen, rectF)

                Dim wt As DataTable = New MyData(gApp).GetSqlDataByQuick("select id, code, name from work where id =" & ht.Rows(0)("wkid"))
                ' If the linked work row is missing, a placeholder row is added: empty code, and
                ' the deduction's own text as the name. The contract and project-name cells below
                ' then still have values to draw.
                If wt.Rows.Count <= 0 Then
                    With wt.Rows.Add
                        .Item(0) = 0
                        .Item(1) = ""
                        .Item(2) = ht.Rows(0)("text")

                    End With
                End If

                Dim ptName As DataTable = New MyData(gApp).GetSqlDataByQuick("select name from project where id =" & ht.Rows(0)("pjid"))
                ' Likewise, a missing project gives an empty name, so Rows(0) cannot fail here.
                If ptName.Rows.Count <= 0 Then
                    With ptName.Rows.Add
                        .Item(0) = ""
                    End With
                End If

                rectF.Width = 120
                rectF.X = Pleft + 90
                rectF.Y = i
                .DrawString(wt.Rows(0).Item(1), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                rectF.Width = 90
                rectF.X = Pleft + 90 + 120
                rectF.Y = i
                .DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                ' Four-column row: label 90, value 120, label 90, and the rest takes content width
                ' minus 300. For example, content 700 leaves a 400 wide last cell.
                rectF.Width = -300 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90 + 120 + 90
                rectF.Y = i
                i = i + 50
                .DrawString(ptName.Rows(0).Item(0), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)


                sFmt.Alignment = StringAlignment.Near
                rectF.Height = 50
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i
                .DrawString("工程名称:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)

                .DrawRectangle(mPen, rectF)


                rectF.Width = -90 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90
                rectF.Y = i
                i = i + 50
                .DrawString(wt.Rows(0).Item(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                sFmt.Alignment = StringAlignment.Near
                rectF.Height = 50
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i
                .DrawString("被扣款方:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)

                .DrawRectangle(mPen, rectF)

                rectF.Width = -90 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90
                rectF.Y = i
                i = i + 50
                .DrawString(ht.Rows(0)("name"), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                sFmt.Alignment = StringAlignment.Near
                rectF.Height = 50
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i
                .DrawString("扣款金额:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)


                rectF.Width = 120
                rectF.X = Pleft + 90
                rectF.Y = i
                ' Amount is formatted via MyFormat with 2 and False. The cell to its right shows
                ' the same jine value passed through DxNumber.
                .DrawString(MyFormat(ht.Rows(0)("jine"), 2, False), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)


                rectF.Width = 90
                rectF.X = Pleft + 90 + 120
                rectF.Y = i
                .DrawString("大写金额:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                rectF.Width = -300 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90 + 120 + 90
                rectF.Y = i
                i = i + 50


                .DrawString(DxNumber(ht.Rows(0)("jine")), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)


                sFmt.Alignment = StringAlignment.Center
                ' The reason block is 300 high. Its label is centred both ways, while the value
                ' cell below switches to top-left alignment so long text starts at the top.
                rectF.Height = 300
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i

                '写扣款内容

                .DrawString("扣款依据" + vbCrLf + "或原因", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                sFmt.Alignment = StringAlignment.Near
                sFmt.LineAlignment = StringAlignment.Near
                rectF.Width = -90 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90
                rectF.Y = i


                ' The tag column is fetched with a separate query keyed by the id already read.
                ' The text starts after a line break and a five-space indent, in a larger 14 point
                ' font.
                .DrawString(vbCrLf + "     " & New MyData(gApp).GetSqlDataByQuick("select tag from 零星扣款单 where id = " & ht.Rows(0)("id")).Rows(0)(0), New Font("宋体", 14, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                i = i + 300
                sFmt.Alignment = StringAlignment.Near
                ' LineAlignment goes back to Center after the top-aligned reason cell, so the
                ' remaining single-line rows are vertically centred.
                sFmt.LineAlignment = StringAlignment.Center
                rectF.Height = 40
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i


                .DrawString("备  注", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                rectF.Width = -90 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90
                rectF.Y = i
                i = i + 40
                .DrawString("支付方式: √现金支付,  ×结算款中扣减", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                '====================================================
                '======审查人操作打印过程==============
                '====================================================


                sFmt.Alignment = StringAlignment.Near
                rectF.Height = 100
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i
                .DrawString("被扣款方" + vbCrLf + "签字确认" + vbCrLf + "与意见栏", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                rectF.Width = -90 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90
                rectF.Y = i
                i = i + 100
                .DrawRectangle(mPen, rectF)

                ' 读取审批人 is called with 5 and 6, and psrr(0) to psrr(4) are read below. An empty
                ' entry leaves its signature cell blank.
                Dim psrr As String() = 读取审批人(5, 6, gApp, gUser)

                ' Integer assignment rounds the division. For example, content 703 gives 140.6,
                ' stored as 141. The last column is then computed as 703-4*141=139, so it absorbs
                ' the rounding difference.
                Dim sdt As Integer = (Pwidth - Pleft - Pright) / 5
                sFmt.Alignment = StringAlignment.Near
                sFmt.LineAlignment = StringAlignment.Near
                rectF.Height = 140
                rectF.Width = sdt
                rectF.X = Pleft
                rectF.Y = i
                ' Five line breaks after the name push the date label toward the bottom of the 140
                ' high cell, leaving space to sign in between.
                .DrawString(IIf(Len(psrr(0)) > 0, vbCrLf + psrr(0) + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + "日期", ""), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                rectF.Width = sdt
                rectF.X = Pleft + sdt * 1
                rectF.Y = i
                .DrawString(IIf(Len(psrr(1)) > 0, vbCrLf + psrr(1) + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + "日期", ""), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                rectF.Width = sdt
                rectF.X = Pleft + sdt * 2
                rectF.Y = i
                .DrawString(IIf(Len(psrr(2)) > 0, vbCrLf + psrr(2) + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + "日期", ""), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)


                rectF.Width = sdt
                rectF.X = Pleft + sdt * 3
                rectF.Y = i
                .DrawString(IIf(Len(psrr(3)) > 0, vbCrLf + psrr(3) + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + "日期", ""), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                ' The fifth column spans whatever remains after four sdt widths, so the row always
                ' ends exactly at the right margin.
                rectF.Width = (-sdt) * 4 + Pwidth - Pleft - Pright
                rectF.X = Pleft + sdt * 4
                rectF.Y = i
                i = i + 140
                .DrawString(IIf(Len(psrr(4)) > 0, vbCrLf + psrr(4) + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + "日期", ""), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                sFmt.Alignment = StringAlignment.Near
                sFmt.LineAlignment = StringAlignment.Center
                rectF.Height = 60
                rectF.Width = 90
                rectF.X = Pleft
                rectF.Y = i
                .DrawString("财务意见" + vbCrLf + "及签收栏", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                rectF.Width = -90 + Pwidth - Pleft - Pright
                rectF.X = Pleft + 90
                rectF.Y = i
                i = i + 60
                ' The finance value cell only gets its border; the empty string leaves room for
                ' handwriting.
                .DrawString("", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, rectF, sFmt)
                .DrawRectangle(mPen, rectF)

                sFmt.Alignment = StringAlignment.Near
                sFmt.LineAlignment = StringAlignment.Center
                rectF.Height = 30
                rectF.Width = Pwidth - Pleft - Pright
                rectF.X = Pleft
                rectF.Y = i
                i = i + 30
                .DrawString(" 注: 扣款单一式三份,第一联公司财务部门,第二联公司成本预算部门备份,第三联递送被扣款方 ", New Font("宋体", 10, FontStyle.Regular), Brushes.Black, rectF, sFmt)

                sFmt.Alignment = StringAlignment.Far
                sFmt.LineAlignment = StringAlignment.Center
                rectF.Height = 30
                rectF.Width = Pwidth - Pleft - Pright
                rectF.X = Pleft
                ' The credit line is placed from the bottom margin, Pheigh-Pbottom, not from i.
                ' Its position therefore does not depend on how far the table grew.
                rectF.Y = Pheigh - Pbottom
                .DrawString("by: 阳光·工程成本与造价管理系统 Email:author@mail.example;QQ:10000000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, rectF, sFmt)

            End With

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try


    End Sub

End Class
End Namespace
