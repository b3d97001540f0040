' Prints a one-page approval-flow form for a single approval record. The PrintSet setter builds
' PrintDoc with the chosen printer, paper, copies, orientation and a 10-unit margin.
' PrintShenpiBaogao works out the page size and effective margins into fields, hooks the page
' handler and shows the MyPrinter preview dialog. The handler reads the record, its type name and
' its ordered approval steps from the database and draws the form from top to bottom. Calls must
' run in the order New, PrintSet, PrintShenpiBaogao, because PrintDoc only exists once PrintSet
' has been assigned.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace YGPrint
Public Class YGPrintShenpiliucheng
    ' 页面大小及边距
    Private Pleft As Integer ' 打印内容有效区左上角x坐标
    Private Ptop As Integer  ' 打印内容有效区左上角y坐标
    ''' <summary>
    ''' Right and bottom margins, measured inward from the page edges. PrintPage subtracts Pleft and
    ''' Pright from Pwidth to get the content width that every full-width row uses.
    ''' </summary>
    Private Pright As Integer
    Private Pbottom As Integer
    ''' <summary>
    ''' Page width and height in the orientation actually printed. PrintShenpiBaogao swaps the
    ''' configured values for landscape.
    ''' </summary>
    Private Pwidth As Integer
    Private Pheigh As Integer
    ''' <summary>
    ''' Record id to print. PrintShenpiBaogao stores it and the PrintPage handler builds its queries
    ''' from it.
    ''' </summary>
    Private spid As Integer
    '============== get print data ===============================================
    Private PrintDoc As PrintDocument
    Private _PrintSet As YGPrintSettings.PrintSettings
    Private gApp As YGAppSettingClass.YGAppSetting '新增变量声明
    Private gUser As YGCoUserClass.YGCoUser
    Private ygSub As YGSubs.YGSub
    ''' <summary>
    ''' Date printed on the form.
    ''' </summary>
    Private myNow As Date
    '===============================================================================

#Region "gApp Value"
    Public Sub New(ByVal _gApp As YGAppSettingClass.YGAppSetting, ByVal _gUser As YGCoUserClass.YGCoUser, _
                ByVal _myNow As Date)
        gApp = _gApp
        gUser = _gUser
        ygSub = New YGSubs.YGSub(gApp, gUser)
        ' The printed date comes from the server clock through ygSub.
        myNow = ygSub.GetServerTime
        ' Copies the user class's GeShiHua string into SMprint before the page handler calls any
        ' SMprint helper.
        SMprint.Geshihua = YGCoUserClass.YGCoUser.GeShiHua '格式化字符串
    End Sub
#End Region

#Region "gUser Value"
    ' 打印设置. 赋值时同时设置打印对象PrintDoc.
    Public Property PrintSet() As YGPrintSettings.PrintSettings
        Get
            Return Me._PrintSet
        End Get
        Set(ByVal value As YGPrintSettings.PrintSettings)
            Me._PrintSet = value
            ' A new document on each assignment, so settings from an earlier PrintSet value do not
            ' carry over.
            PrintDoc = New System.Drawing.Printing.PrintDocument
            PrintDoc.DocumentName = "工程款审批表"
            ' With OriginAtMargins False, the drawing origin is not moved to the margins, so the
            ' handler applies Pleft and Ptop itself.
            PrintDoc.OriginAtMargins = False '设置无边界，默认为有边界

            Dim PrinterSet As New PrinterSettings
            PrinterSet.PrinterName = _PrintSet.PrintName '打印机名称
            ' Page settings taken from this printer, so the paper, margin and orientation changes
            ' below belong to the settings later handed to PrintDoc.
            Dim PageSet As PageSettings = PrinterSet.DefaultPageSettings
            ' 设置纸张
            Dim f As Boolean = False
            Dim n As Integer = 0
            Dim fPaperS As PaperSize
            ' The sizes are copied into an array in collection order, so index n found below also
            ' addresses PaperSizes.Item(n).
            Dim _PaperSize(PrinterSet.PaperSizes.Count - 1) As PaperSize
            PrinterSet.PaperSizes.CopyTo(_PaperSize, 0) 'copy判定的参数
            With PrinterSet '日常命令
                For i As Integer = 0 To _PaperSize.Count - 1 '赋予集合里面所有打印纸类型
                    fPaperS = _PaperSize(i)
                    ' Matches on exact paper name, and the first match wins.
                    If fPaperS.PaperName = _PrintSet.PName Then
                        n = i
                        f = True
                        Exit For
                    End If
                Next
                If f Then '用选定的纸类型
                    PageSet.PaperSize = PrinterSet.PaperSizes.Item(n)
                Else
                    ' With no match by name, a custom size is built from the configured width and
                    ' height. PaperSize takes hundredths of an inch, so the CInch results are used
                    ' in that unit.
                    PageSet.PaperSize = New PaperSize(_PrintSet.PName, SMprint.CInch(_PrintSet.PWidth, False), SMprint.CInch(_PrintSet.PHeight, False))
                End If
                .Copies = _PrintSet.Copys
            End With
            'debug 
            Debug.Print("指定纸型后纸张宽度" & PageSet.PaperSize.Width)

            With PageSet
                ' 10 on each side. PrintShenpiBaogao adds these to the printable-area offsets to
                ' get the minimum margins.
                .Margins = New Margins(10, 10, 10, 10) '设置边界
                .Landscape = _PrintSet.PXY ' 指定为横向打印
            End With
            ' Both settings objects are assigned, so the preview and the printer see the same
            ' paper and orientation.
            PrintDoc.PrinterSettings = PrinterSet
            PrintDoc.DefaultPageSettings = PageSet
            ' debug
            Debug.Print("赋值给文档后纸张宽度" & PrintDoc.DefaultPageSettings.PaperSize.Width)

        End Set
    End Property
#End Region

    ' 打印指定流程表的流程审批表
    Public Sub PrintShenpiBaogao(ByVal _spid As Integer)
        Try
            spid = _spid ' 设置全局流程号
            ' Added on each call and removed after the dialog closes, so a second call does not
            ' draw the page twice.
            AddHandler PrintDoc.PrintPage, New PrintPageEventHandler(AddressOf Me.PrintShenpiBaogao_PrintPage) '设置事件
            ' 获取可打印范围来设置默认边距为5mm以上   
            ' 必须这么写才出现正确的对话框,若用new则警告只读变量
            Dim PageSet As PageSettings = PrintDoc.DefaultPageSettings
            ' 获取纸张大小，考虑横向打印时长宽要转换
            If _PrintSet.PXY = True Then
                ' Landscape swaps the configured sizes: a width of 210 and a height of 297 give
                ' Pwidth from 297 and Pheigh from 210.
                Me.Pwidth = SMprint.CInch(_PrintSet.PHeight, False)
                Me.Pheigh = SMprint.CInch(_PrintSet.PWidth, False)
            Else
                Me.Pwidth = SMprint.CInch(_PrintSet.PWidth, False)
                Me.Pheigh = SMprint.CInch(_PrintSet.PHeight, False)
            End If

            ' 设置边距.不能小于不可打印区域大小，默认页边距大小10mm,不能评估为实际打印边距大小要相差30毫米
            If _PrintSet.PIsCut = True Then
                ' Each margin is the larger of the configured value and the printer's
                ' non-printable offset plus the 10-unit margin. If the configured left converts to
                ' 20 and PrintableArea.Left is 18, Pleft becomes 18 + 10 = 28. With PIsCut set,
                ' PLeftRight is added to both the left and the right margins.
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), PageSet.PrintableArea.Left + PageSet.Margins.Left)
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), PageSet.PrintableArea.Top + PageSet.Margins.Top)
                ' Pwidth - PrintableArea.Right is the non-printable strip on the right edge.
                ' Bottom uses the same pattern with Pheigh.
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - PageSet.PrintableArea.Right + PageSet.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - PageSet.PrintableArea.Bottom + PageSet.Margins.Bottom)
            Else
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft, False), PageSet.PrintableArea.Left + PageSet.Margins.Left)  ' 要除以10才是真实毫米数
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), PageSet.PrintableArea.Top + PageSet.Margins.Top)
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - PageSet.PrintableArea.Right + PageSet.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - PageSet.PrintableArea.Bottom + PageSet.Margins.Bottom)
            End If

            ' Preview form that loads PrintDoc and drives both preview and printing.
            Dim printerForm As New MyPrinter
            ' 设置打印窗体
            With printerForm
                .AutoSizeMode = AutoSizeMode.GrowOnly
                .WindowState = FormWindowState.Maximized
                .ptSet = _PrintSet
                .LoadDoc(PrintDoc)
                ' StartPage is zero-based, hence the +1. The page list gets only page 1 because
                ' the handler always draws exactly one page.
                .Tsb3.Text = .PrintPreviewControl1.StartPage + 1
                For i As Integer = 1 To 1
                    .Tsb3.Items.Add(i)
                Next
                ' Modal, so the handler stays attached until the user closes the preview.
                .ShowDialog() 'module
            End With
            printerForm.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf Me.PrintShenpiBaogao_PrintPage
        Catch ex As Exception
            ' Any failure here shows one generic message. This includes PrintDoc still being
            ' Nothing when PrintSet was never assigned.
            MsgBox("打印错误，请检查打印设置！", MsgBoxStyle.Critical, "错误")
        End Try
    End Sub

    ' 对document1进行实际的打印.这部分代码不是调试的.;

    Private Sub PrintShenpiBaogao_PrintPage(ByVal sender As System.Object, _
                                         ByVal ev As System.Drawing.Printing.PrintPageEventArgs)


        Try
            ' X is the running top of the next row. Each block draws at X and then adds its own
            ' height.
            Dim X As Integer = Ptop ' 定义变量来表示开始坐标

            ' 定义打印用参数： 1.StringFormat 2.矩形区域 3.写字的font 4.边线笔
            Dim strF As New StringFormat With {
            .LineAlignment = StringAlignment.Center,
            .FormatFlags = StringFormatFlags.LineLimit}
            ' One rectangle is reused for every cell. Its X, Y, Width and Height are reset before
            ' each draw.
            Dim CellF As New Rectangle
            Dim MyPen As New Pen(Brushes.Black, 1)
            ' The Rows(0)(n) reads below depend on this column order (0 id, 1 type, 2 name, 3
            ' matter, 4 conclusion, 5 passed, 6 amount, 7 project name). Reordering the select
            ' shifts every index.
            Dim _sql As String = "select sp审批.id, sp审批.type, sp审批.name, sp审批.事项, sp审批.结论描述, sp审批.审批通过, sp审批.jine2, " & _
                    "project.name from sp审批 left join project on sp审批.pjid = project.id where sp审批.ID = " & spid.ToString
            ' Only Rows(0) is read below. If spid has no record, the first Rows(0) access throws,
            ' and the catch at the end reports it after the heading has been drawn.
            Dim dt As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(_sql)

            ' Overrides the initializer so the headings are centered both ways.
            With strF '设定StringFormat格式
                .Alignment = StringAlignment.Center     ' 文字相对于布置格式水平布置
                .LineAlignment = StringAlignment.Center ' 相对于布置格式上下居中文字方位 
            End With

            ' 打印送款单位
            CellF.Width = Pwidth - Pleft - Pright
            CellF.Height = 30
            CellF.X = Pleft
            ' The name box starts 25 below the top margin and is 30 tall, so X advances 55.
            CellF.Y = X + 25
            X = X + 55
            ev.Graphics.DrawString(gUser.GCoText, New Font("黑体", 16, FontStyle.Bold), Brushes.Black, CellF, strF)

            ' 打印标头
            strF.Alignment = StringAlignment.Center
            CellF.Width = Pwidth - Pleft - Pright
            CellF.Height = 60
            CellF.X = Pleft
            CellF.Y = X
            X += 60
            ev.Graphics.DrawString("流程审批单", New Font("黑体", 28, FontStyle.Bold), Brushes.Black, CellF, strF)

            ' 打印审批编号、类型
            strF.Alignment = StringAlignment.Near
            ' Record number and type fill a fixed 380-wide cell on the left.
            CellF.Width = 380
            CellF.Height = 30
            CellF.X = Pleft
            CellF.Y = X
            ' A second query turns the type code in column 1 into its name.
            ev.Graphics.DrawString("审批编号:" & dt.Rows(0)(0) & " 审批类型:" & _
                                   New YGData.MyData(gApp).GetSqlDataByQuick("select name from sp流程类型 where type = " & dt.Rows(0)(1)).Rows(0)(0), _
                                   New Font("宋体", 10, FontStyle.Regular), Brushes.Black, CellF, strF)

            strF.Alignment = StringAlignment.Far
            ' The date cell takes the rest of the content width from Pleft + 380, right-aligned,
            ' so the two cells span the row exactly.
            CellF.Width = -380 + Pwidth - Pleft - Pright
            CellF.Height = 30
            CellF.X = Pleft + 380
            CellF.Y = X
            X += 30
            ev.Graphics.DrawString("打印日期:" & myNow.ToShortDateString, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, CellF, strF)

            ' 打印审批提要
            strF.Alignment = StringAlignment.Near
            CellF.Height = 45
            CellF.Width = 90
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("审批提要:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF) ' 画边框
            ' Label and value pattern: a 90-wide label cell, then a value cell filling the rest of
            ' the content width.
            CellF.Width = -90 + Pwidth - Pleft - Pright
            CellF.X = Pleft + 90
            CellF.Y = X
            X += 45
            ev.Graphics.DrawString(" " & dt.Rows(0)(2), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)

            ' 打印审批金额和所属项目
            strF.Alignment = StringAlignment.Near
            CellF.Height = 45
            CellF.Width = 90
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("审批金额:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF) '边框
            ' The space left after two 90-wide labels is halved. With a content width of 701, (701
            ' - 180) / 2 = 260.5, which rounds to even and gives 260.
            CellF.Width = (Pwidth - Pleft - Pright - 90 - 90) / 2
            CellF.X = Pleft + 90
            CellF.Y = X
            ' An amount shows only when its magnitude is at least about one cent. Smaller amounts,
            ' including zero, print as none.
            If Math.Abs(dt.Rows(0)(6)) > 0.009 Then '大于分
                ev.Graphics.DrawString(" ￥" & SMprint.MyFormat(dt.Rows(0)(6), 2, False) & "元", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            Else
                ev.Graphics.DrawString(" 无", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            End If
            ev.Graphics.DrawRectangle(MyPen, CellF)
            CellF.Width = 90
            ' The second label starts after the first label and the rounded half: Pleft + 90 + 260
            ' in the example.
            CellF.X = Pleft + 90 + CInt((Pwidth - Pleft - Pright - 90 - 90) / 2)
            CellF.Y = X
            ev.Graphics.DrawString("所属项目:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)
            ' The last cell takes the remainder rather than the half: 521 - 260 = 261 in the
            ' example, so the row ends exactly at the right margin.
            CellF.Width = Pwidth - Pleft - Pright - 90 - 90 - CInt((Pwidth - Pleft - Pright - 90 - 90) / 2)
            CellF.X = Pleft + 90 + CInt((Pwidth - Pleft - Pright - 90 - 90) / 2 + 90)
            CellF.Y = X
            X += 45
            ' A project with no match from the left join comes back as DBNull and prints as empty
            ' text.
            ev.Graphics.DrawString(IIf(dt.Rows(0)(7) Is System.DBNull.Value, "", dt.Rows(0)(7)), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)

            ' 打印审批事项
            strF.Alignment = StringAlignment.Near
            strF.LineAlignment = StringAlignment.Center
            CellF.Height = 180
            CellF.Width = 90
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("审批事项:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)
            ' The value text is top-aligned, unlike its vertically centered label.
            strF.LineAlignment = StringAlignment.Near
            CellF.Width = -90 + Pwidth - Pleft - Pright
            CellF.X = Pleft + 90
            CellF.Y = X
            ' The border is drawn before Y is shifted, so it stays level with the label cell. Only
            ' the text moves 7 down.
            ev.Graphics.DrawRectangle(MyPen, CellF)
            CellF.Y = X + 7
            ' The text is passed through SMprint.CharAddCrlf with 69 and vbCrLf before drawing.
            ' LineLimit keeps any partly visible last line from showing.
            ev.Graphics.DrawString(" " & SMprint.CharAddCrlf(dt.Rows(0)(3), 69, vbCrLf), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            X += 180

            ' 打印审批过程
            strF.Alignment = StringAlignment.Near
            strF.LineAlignment = StringAlignment.Center
            ' A 450-tall section that holds the header row and one 30-tall row per approval step.
            CellF.Height = 450
            CellF.Width = 90
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("审批过程:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)

            ' 获取过程
            Dim _sql1 As String = "select UserLevel.TEXT, userx.text, sp流程明细.已审批, sp流程明细.审批通过, sp流程明细.并且, sp流程明细.tag " & _
                "from (sp流程明细 left join userx on sp流程明细.审批人 = userx.id) left join UserLevel on userx.LID = UserLevel.ID where sp流程明细.spid = " & spid.ToString & _
                " order by sp流程明细.次序"
            ' Steps come back sorted by 次序, so they print in approval order.
            Dim dt1 As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(_sql1)

            strF.LineAlignment = StringAlignment.Near
            CellF.Height = 40
            CellF.Y = X + 7
            ' Column widths 110, 75, 70, 80 and 80 follow the 90-wide label column.
            CellF.Width = 110
            CellF.X = Pleft + 90
            ev.Graphics.DrawString("部门", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            CellF.Width = 75
            CellF.X = Pleft + 90 + 110
            ev.Graphics.DrawString("审批人", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            CellF.Width = 70
            CellF.X = Pleft + 90 + 110 + 75
            ev.Graphics.DrawString("已审核", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            CellF.Width = 80
            CellF.X = Pleft + 90 + 110 + 75 + 70
            ev.Graphics.DrawString("审批通过", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            CellF.Width = 80
            CellF.X = Pleft + 90 + 110 + 75 + 70 + 80
            ev.Graphics.DrawString("审批逻辑", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ' 505 = 90 + 110 + 75 + 70 + 80 + 80, so the opinion column gets whatever content
            ' width is left.
            CellF.Width = -505 + Pwidth - Pleft - Pright
            CellF.X = Pleft + 90 + 110 + 75 + 70 + 80 + 80
            ev.Graphics.DrawString("审批意见", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            Dim i As Integer
            With dt1
                For i = 0 To .Rows.Count - 1
                    strF.LineAlignment = StringAlignment.Near
                    CellF.Height = 30
                    ' Step i sits 30 * (i + 1) below the header: step 0 at X + 37, step 1 at X +
                    ' 67.
                    CellF.Y = X + 7 + 30 * (i + 1)
                    CellF.Width = 110
                    CellF.X = Pleft + 90
                    ev.Graphics.DrawString(.Rows(i)(0).ToString, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, CellF, strF)
                    CellF.Width = 75
                    CellF.X = Pleft + 90 + 110
                    ev.Graphics.DrawString(.Rows(i)(1).ToString, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, CellF, strF)
                    CellF.Width = 70
                    CellF.X = Pleft + 90 + 110 + 75
                    ' Columns 2, 3 and 4 are read as booleans and shown as yes/no or and/or text.
                    ev.Graphics.DrawString(IIf(.Rows(i)(2), "√是", "×否"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, CellF, strF)
                    CellF.Width = 80
                    CellF.X = Pleft + 90 + 110 + 75 + 70
                    ev.Graphics.DrawString(IIf(.Rows(i)(3), "√是", "×否"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, CellF, strF)
                    CellF.Width = 80
                    CellF.X = Pleft + 90 + 110 + 75 + 70 + 80
                    ev.Graphics.DrawString(IIf(.Rows(i)(4), "并且", "或者"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, CellF, strF)
                    CellF.Width = -505 + Pwidth - Pleft - Pright
                    CellF.X = Pleft + 90 + 110 + 75 + 70 + 80 + 80
                    ev.Graphics.DrawString(.Rows(i)(5).ToString, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, CellF, strF)
                Next i
                ' After the loop, i equals Rows.Count, so the end marker takes the slot just below
                ' the last step. With no steps it lands at X + 37.
                CellF.Y = X + 7 + 30 * (i + 1)
                CellF.Width = -90 + Pwidth - Pleft - Pright
                CellF.X = Pleft + 90
                ev.Graphics.DrawString("------以下无审批过程-----", New Font("宋体", 10, FontStyle.Regular), Brushes.Black, CellF, strF)
            End With
            strF.LineAlignment = StringAlignment.Near
            ' The border is drawn after the rows. Up to 12 steps plus the end marker fit inside
            ' 450; more rows extend past its bottom edge.
            CellF.Height = 450
            CellF.Width = -90 + Pwidth - Pleft - Pright
            CellF.X = Pleft + 90
            CellF.Y = X
            X += 450
            ev.Graphics.DrawRectangle(MyPen, CellF)

            ' 打印4个结果行
            strF.LineAlignment = StringAlignment.Center
            strF.Alignment = StringAlignment.Near
            CellF.Height = 40
            CellF.Width = 90
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("结论描述:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)
            CellF.Width = -90 + Pwidth - Pleft - Pright
            CellF.X = Pleft + 90
            CellF.Y = X
            X += 40
            ' An empty conclusion text means the approval is not finished.
            ev.Graphics.DrawString(If(dt.Rows(0)(4).ToString = "", " 未审批结束，未有结论", " " & dt.Rows(0)(4).ToString), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)

            strF.Alignment = StringAlignment.Near
            CellF.Height = 40
            CellF.Width = 90
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("审批结果:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)
            CellF.Width = -90 + Pwidth - Pleft - Pright
            CellF.X = Pleft + 90
            CellF.Y = X
            X += 40
            ' The result is keyed on the conclusion text being empty, not on the passed flag.
            ' Column 5 decides pass or fail only once a conclusion exists.
            ev.Graphics.DrawString(If(dt.Rows(0)(4).ToString = "", " 未审批结束，尚未有结果", If(CBool(dt.Rows(0)(5)), " 审批通过", " 审批未通过")), New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)

            strF.Alignment = StringAlignment.Near
            CellF.Height = 40
            CellF.Width = 90
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("经手人：", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)
            CellF.Width = (Pwidth - Pleft - Pright - 90 - 90) / 2
            CellF.X = Pleft + 90
            CellF.Y = X
            ' Drawn empty, leaving a bordered blank cell.
            ev.Graphics.DrawString("", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF) ' 空
            ev.Graphics.DrawRectangle(MyPen, CellF)
            CellF.Width = 90
            CellF.X = Pleft + 90 + CInt((Pwidth - Pleft - Pright - 90 - 90) / 2)
            CellF.Y = X
            ev.Graphics.DrawString("审核人:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)
            ' Same split as the amount row, so the last cell absorbs the rounding remainder.
            CellF.Width = Pwidth - Pleft - Pright - 90 - CInt((Pwidth - Pleft - Pright - 90 - 90) / 2) - 90
            CellF.X = Pleft + 90 + CInt((Pwidth - Pleft - Pright - 90 - 90) / 2) + 90
            CellF.Y = X
            X += 40
            ev.Graphics.DrawString("", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF) ' 空
            ev.Graphics.DrawRectangle(MyPen, CellF)

            ' 打印会签栏
            strF.Alignment = StringAlignment.Near
            strF.LineAlignment = StringAlignment.Near
            ' The box stretches down to 30 above the bottom margin, which leaves a 30-tall gap
            ' before the footer.
            CellF.Height = Pheigh - X - Pbottom - 30
            CellF.Width = Pwidth - Pleft - Pright
            CellF.X = Pleft
            CellF.Y = X
            ev.Graphics.DrawString("会签栏:", New Font("宋体", 12, FontStyle.Regular), Brushes.Black, CellF, strF)
            ev.Graphics.DrawRectangle(MyPen, CellF)

            ' 打印页尾
            strF.Alignment = StringAlignment.Far
            strF.LineAlignment = StringAlignment.Center
            CellF.Height = 30
            CellF.Width = Pwidth - Pleft - Pright
            CellF.X = Pleft
            ' The footer sits just inside the bottom margin, right-aligned.
            CellF.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:support@mail.example;QQ:10000000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, CellF, strF)


        Catch ex As Exception
            ' Shows the full exception text. HasMorePages is never set, so the document is always
            ' a single page.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub
End Class
End Namespace
