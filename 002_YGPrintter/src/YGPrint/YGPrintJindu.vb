Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports BarcodeLib
Imports YGAppSettingClass
Imports YGCoUserClass
Imports YGData
Imports YGPrintSettings
Imports YGSetPrinter


Namespace YGPrint
Public Class YGPrintJindu
    Implements IDisposable

    ''' <summary>
    ''' Page geometry shared by each print method and its PrintPage handler. The public print
    ''' methods set these just before opening the preview, and the handlers read them on every
    ''' rendering, so a handler always works from the values of the most recent print call. Pleft
    ''' and Ptop are where drawing starts. Pright and Pbottom are subtracted from Pwidth and Pheigh
    ''' to find where it ends, so the usable width is Pwidth - Pleft - Pright throughout.
    ''' </summary>
    Dim Pleft As Integer
    Dim Ptop As Integer
    Dim Pright As Integer
    Dim Pbottom As Integer
    ''' <summary>
    ''' Pwidth and Pheigh are the drawing width and height after the landscape swap. They are in the
    ''' same unit as the PrintableArea values they are compared with, and every fixed cell size in
    ''' the handlers (90, 130, 380 and so on) is measured in that unit too.
    ''' </summary>
    Dim Pwidth As Integer
    Dim Pheigh As Integer

    ''' <summary>
    ''' Set from the ShowErWeiMa argument of PrintShenpibiao and read by PrintShenpibiao_PrintPage.
    ''' When True, the barcode block goes in the top right corner and the two title lines are
    ''' narrowed and shrunk. It keeps its value until the next PrintShenpibiao call.
    ''' </summary>
    Dim _ShowErWeiMa As Boolean

    ''' <summary>
    ''' Holds the figures confirmed in the dialog. The page handlers read amounts from here, not
    ''' from the database rows, so edits made in the dialog are what print.
    ''' </summary>
    Private Structure GcDblValue
        ''' <summary>
        ''' Both totals are kept side by side. isJieSuan decides which one the application form
        ''' prints as 合同总额 and which one is the base of its 占合同总额 ratio. The approval form prints
        ''' HeTongZonngE always, and adds JieSuanZongeE only when isJieSuan is True.
        ''' </summary>
        Dim HeTongZonngE As Double
        Dim isJieSuan As Boolean
        Dim JieSuanZongeE As Double
        Dim WangGongChanZhi As Double

        ''' <summary>
        ''' YingFuZongE and YifuZongE are drawn only by the approval-form handler. YiPiZongE is
        ''' drawn only by the application-form handler, where it is added to BenQiPikuan for the 含本期
        ''' total. BenQiPikuan appears on both forms.
        ''' </summary>
        Dim YingFuZongE As Double
        Dim YiPiZongE As Double
        Dim YifuZongE As Double
        Dim BenQiPikuan As Double

        ''' <summary>
        ''' strTag is drawn in the remarks box of both application-form handlers. shtType chooses
        ''' the title and the tick marks: 0 and 1 each have their own wording, and every other value
        ''' takes the third wording.
        ''' </summary>
        Dim strTag As String
        Dim shtType As Short
    End Structure

    ''' <summary>
    ''' One instance is reused across calls. Each print method overwrites the fields it uses before
    ''' the preview opens.
    ''' </summary>
    Dim GcValue As New GcDblValue With {.HeTongZonngE = 0, .isJieSuan = False, .JieSuanZongeE = 0, .WangGongChanZhi = 0, .YingFuZongE = 0, .YiPiZongE = 0, .YifuZongE = 0, .BenQiPikuan = 0, .strTag = "", .shtType = 0}

    ''' <summary>
    ''' Rows loaded by the two database-driven print methods and read again later by their PrintPage
    ''' handlers. The handlers index Rows(0) directly, so each of these tables must hold at least
    ''' one row whenever a page renders. Otherwise the handler's Catch shows a message and the page
    ''' stops partway.
    ''' </summary>
    Dim dtWorkPikuan As DataTable
    ''' <summary>
    ''' Filled only by PrintShenpibiao, for the supplier name, contact and phone. Both
    ''' application-form handlers declare a local with the same name, which hides this field inside
    ''' them.
    ''' </summary>
    Dim dtDanweiku As DataTable
    Dim dtWkjindu As DataTable
    Dim dtWork As DataTable
    Dim dtProject As DataTable

    ''' <summary>
    ''' jdid holds the progress entry id passed to PrintShenqingbiao. jdIndex is the 1-based
    ''' application count that both database-driven print methods compute and the handlers print in
    ''' the header line.
    ''' </summary>
    Dim jdid As Integer
    Dim jdIndex As Integer


    ''' <summary>
    ''' Created by the PrintSet setter and shared by PrintShenqingbiao, PrintShenpibiao and
    ''' PrintZidingyiShenpibiao. Each attaches its own PrintPage handler for one preview and
    ''' detaches it afterwards. Until PrintSet has been assigned this is Nothing, and AddHandler on
    ''' it throws, which those methods report through their Catch.
    ''' </summary>
    Dim PrintDoc As PrintDocument

    Dim _PrintSet As PrintSettings

    ''' <summary>
    ''' gApp is passed to every MyData instance that runs a query here. gUser supplies GCoID, which
    ''' restricts the entry and payment-record lookups to the current company, and GCoText, which
    ''' heads the stored-record approval form.
    ''' </summary>
    Dim gApp As YGAppSettingClass.YGAppSetting
    Dim gUser As YGCoUserClass.YGCoUser

    ''' <summary>
    ''' Paper settings used only by PrintZijinjihua, which builds its own document from them. They
    ''' do not depend on PrintSet and do not affect it.
    ''' </summary>
    Dim pA4hx As PrintSettings

    ''' <summary>
    ''' The constructor only stores the three references and copies the format flag. No printer or
    ''' document is set up here, so PrintSet must still be assigned before any method that prints
    ''' through PrintDoc.
    ''' </summary>
    Public Sub New(_gApp As YGAppSettingClass.YGAppSetting, _gUser As YGCoUserClass.YGCoUser, _pA4hx As PrintSettings)
        gApp = _gApp
        gUser = _gUser
        pA4hx = _pA4hx

        ' SMprint.Geshihua is taken once, at construction, from the shared YGCoUser value.
        SMprint.Geshihua = YGCoUserClass.YGCoUser.GeShiHua
    End Sub

    Public Property PrintSet As PrintSettings
        Get
            Return _PrintSet
        End Get
        Set(ByVal value As PrintSettings)
            _PrintSet = value

            ' Every assignment builds a fresh PrintDocument. The print methods that use PrintDoc
            ' must therefore run after PrintSet is set. Handlers added before a reassignment stay
            ' on the old document.
            PrintDoc = New PrintDocument
            PrintDoc.DocumentName = "工程款审批表"

            ' Drawing coordinates are not shifted by the margins. Every handler positions itself
            ' from Pleft, Ptop, Pright and Pbottom instead.
            PrintDoc.OriginAtMargins = False

            ' A new PrinterSettings starts on the system default printer. Assigning PrinterName
            ' switches it to the configured printer, so the DefaultPageSettings read next, and the
            ' PaperSizes list, belong to that printer.
            Dim ppts As New Printing.PrinterSettings

            ppts.PrinterName = _PrintSet.PrintName

            ' pgss collects the paper size, margins and orientation, and is then handed to
            ' PrintDoc.DefaultPageSettings. The print methods read the same settings back later to
            ' get PrintableArea.
            Dim pgss As PageSettings = ppts.DefaultPageSettings

            Dim isExist As Boolean = False
            Dim indx As Integer = 0
            Dim pazize As System.Drawing.Printing.PaperSize
            ' The printer's paper list is copied into an array and searched for the first entry
            ' whose name equals PName. A printer that reports no papers gives a zero-length array,
            ' so the loop does not run and the custom size below is used.
            Dim pzs(ppts.PaperSizes.Count - 1) As Drawing.Printing.PaperSize
            ppts.PaperSizes.CopyTo(pzs, 0)
            With ppts
                For i As Integer = 0 To pzs.Count - 1
                    pazize = pzs(i)
                    If pazize.PaperName = _PrintSet.PName Then
                        indx = i
                        isExist = True
                        Exit For
                    End If
                Next
                If isExist Then
                    pgss.PaperSize = ppts.PaperSizes(indx)
                Else
                    ' If the printer has no paper with the configured name, a custom size is
                    ' created. PaperSize takes hundredths of an inch, so CInch must yield that
                    ' unit for PWidth and PHeight.
                    pgss.PaperSize = New Drawing.Printing.PaperSize(_PrintSet.PName, SMprint.CInch(_PrintSet.PWidth, False), SMprint.CInch(_PrintSet.PHeight, False))
                End If

                ' The copy count from the print settings is stored on ppts, which becomes
                ' PrintDoc.PrinterSettings below, so it is carried by the document itself.
                .Copies = _PrintSet.Copys
            End With

            ' Debug.Print output appears only in debug builds. The width it reports is in
            ' hundredths of an inch, as PaperSize uses.
            Debug.Print("指定纸型后纸张宽度" & pgss.PaperSize.Width)

            With pgss
                ' Margins are in hundredths of an inch, so this is 0.1 inch on each side. The
                ' Pleft, Ptop, Pright and Pbottom calculations add these values to the
                ' printable-area offsets.
                .Margins = New Drawing.Printing.Margins(10, 10, 10, 10)
                ' PXY True selects landscape. The print methods make the matching swap of PWidth
                ' and PHeight when they compute Pwidth and Pheigh.
                .Landscape = _PrintSet.PXY
            End With

            ' Both objects are assigned only after they are fully set up. The print methods then
            ' read DefaultPageSettings back from PrintDoc to get the printable area of the chosen
            ' paper.
            PrintDoc.PrinterSettings = ppts
            PrintDoc.DefaultPageSettings = pgss

            Debug.Print("赋值给文档后纸张宽度" & PrintDoc.DefaultPageSettings.PaperSize.Width)

        End Set
    End Property

    ''' <summary>
    ''' Set by PrintZijinjihua and read by PrintZijinjihua_PrintPage, which paints this chart into
    ''' the page. It must therefore still refer to a live chart while the preview renders.
    ''' </summary>
    Dim _Chart1 As DataVisualization.Charting.Chart
    Public Property Chart1 As DataVisualization.Charting.Chart
        Get
            Return _Chart1
        End Get
        Set(ByVal value As DataVisualization.Charting.Chart)
            _Chart1 = value
        End Set
    End Property

    ''' <summary>
    ''' Prints the payment application form for progress entry _jdid. A positive _dblShenpiJine
    ''' overrides the proposed amount. _boolPrinData False prints a blank form and skips the dialog.
    ''' The call returns silently if the entry is not found for the current company or the dialog is
    ''' cancelled.
    ''' </summary>
    Public Sub PrintShenqingbiao(_jdid As Integer, Optional _dblShenpiJine As Double = -1, Optional _boolPrinData As Boolean = True)

        Try


            ' The id is kept in the field, but the handlers work from the rows loaded with it, not
            ' from jdid itself.
            jdid = _jdid

            ' The entry is looked up by id and by the current company's GCoID together. Every
            ' later use reads Rows(0), so only the first matching row counts.
            Dim sqlStr As String = "select wkid, pjid, wjine, jjine, ddate, yfjine, jyjine, type, " &
                                   "累计审批额, 已批额满, 累计付款额, 无效, 申报金额, tag " &
                                   "from wkjindu where coid = " & gUser.GCoID & " and id = " & jdid

            dtWkjindu = New MyData(gApp).GetSqlDataByQuick(sqlStr)


            ' A missing entry ends the call without any message.
            If dtWkjindu.Rows.Count > 0 Then
            Else
                Exit Sub
            End If

            ' The sequence number is the count of entries for the same wkid that are not marked 无效
            ' and have an earlier ddate, plus one. For example, three earlier valid entries give
            ' 4. Entries that share the same ddate do not count against each other, so they get
            ' the same number. Whether the current entry itself is 无效 does not change the result.
            jdIndex = New MyData(gApp).GetSqlDataByQuick("select count(id) from wkjindu where 无效=0 and wkid = " & dtWkjindu.Rows(0)("wkid") & " and ddate < '" & dtWkjindu.Rows(0)("ddate") & "'").Rows(0)(0) + 1

            ' 合同金额 is 预结算额 when that is above 0.01, otherwise 合同总额 when that is above 0.01,
            ' otherwise 立项金额. Example: 预结算额 0 and 合同总额 1,200,000 give 1,200,000.
            sqlStr = "select id, code, name, yfid, 已结算, 结算总额, iif(预结算额 > 0.01, 预结算额, iif(合同总额 > 0.01, 合同总额, 立项金额)) as 合同金额, 完工产值, 应付进度款, 批款金额, 付款总额 from work where id = " & dtWkjindu.Rows(0)("wkid")


            ' dtWork must hold the work row. The dialog and both handlers read Rows(0) from it,
            ' and if it is empty the first such read throws into the Catch, so no preview opens.
            dtWork = New MyData(gApp).GetSqlDataByQuick(sqlStr)


            ' dtProject supplies the project name for the 所属项目 cell. It is read as Rows(0) in both
            ' handlers.
            sqlStr = "select name from project where id = " & dtWkjindu.Rows(0)("pjid")


            dtProject = New MyData(gApp).GetSqlDataByQuick(sqlStr)

            ' The dialog is the only place where the figures can be adjusted before printing. Its
            ' boxes are pre-filled from dtWork and dtWkjindu and read back into GcValue after OK.
            Dim frmPinput As 工程款支付审批表Dialog10

            If _boolPrinData Then
                frmPinput = New 工程款支付审批表Dialog10
                frmPinput.Text = "确认工程款情况"
                ' The paid-total box and its label are hidden on this path, although
                ' tbxLeijiYifukuan is still filled further down. The application form never prints
                ' that figure.
                frmPinput.tbxLeijiYifukuan.Visible = False
                frmPinput.Label13.Visible = False

                ' Whatever text MyFormat produces here is parsed back with CDbl after OK. The
                ' round trip is what lets the dialog edits, rather than the database values, reach
                ' the page.
                frmPinput.tbxHeTongZongE.Text = SMprint.MyFormat(dtWork.Rows(0)("合同金额"), 2)

                ' 已结算 picks the radio button. The settled-total box is filled only for a settled
                ' work. Otherwise tbxJieSuanJine keeps the dialog's own initial text, and that
                ' text is what CDbl reads after OK.
                If Not CBool(dtWork.Rows(0)("已结算")) Then
                    frmPinput.rbtNoJiesuan.Checked = True
                Else
                    frmPinput.rbtIsJiesuan.Checked = True
                    frmPinput.tbxJieSuanJine.Text = SMprint.MyFormat(dtWork.Rows(0)("结算总额"), 2)
                End If

                frmPinput.tbxWanGongChanzhi.Text = SMprint.MyFormat(dtWork.Rows(0)("完工产值"), 2)

                ' Label7 and, further down, Label9 get wording specific to this form.
                ' PrintShenpibiao uses the same dialog without changing them.
                frmPinput.Label7.Text = "累计完工产值"


                ' 应付进度款 is shown for reference only. The application-form handler does not print
                ' YingFuZongE.
                frmPinput.tbxLeijiYingfuKuan.Text = SMprint.MyFormat(dtWork.Rows(0)("应付进度款"), 2)


                ' The approved-so-far figure is the larger of the paid total and the approved
                ' total. A work paid 120,000 against 100,000 approved shows 120,000.
                If dtWork.Rows(0)("付款总额") > dtWork.Rows(0)("批款金额") Then
                    frmPinput.tbxLeijiPiKuan.Text = SMprint.MyFormat(dtWork.Rows(0)("付款总额"), 2)
                Else
                    frmPinput.tbxLeijiPiKuan.Text = SMprint.MyFormat(dtWork.Rows(0)("批款金额"), 2)
                End If

                If _dblShenpiJine > 0 Then
                    frmPinput.tbxBenCiPikuan.Text = SMprint.MyFormat(_dblShenpiJine, 2)
                Else
                    ' This branch runs when no amount is passed in: the default is -1, and zero
                    ' also lands here. The proposed amount is then jyjine minus the cumulative
                    ' approved amount. Example: 500,000 - 300,000 = 200,000.
                    frmPinput.tbxBenCiPikuan.Text = SMprint.MyFormat((dtWkjindu.Rows(0)("jyjine") - dtWkjindu.Rows(0)("累计审批额")), 2)

                End If

                frmPinput.Label9.Text = "本次申请额"

                frmPinput.tbxBenCiPikuan.Font = New Font("微软雅黑", 16, Drawing.FontStyle.Bold)

                ' tag is assigned straight from the row to the box, so a DBNull tag fails the
                ' conversion to String and ends in the Catch before the dialog appears.
                frmPinput.tbxTag.Text = dtWkjindu.Rows(0)("tag")

                frmPinput.tbxLeijiYifukuan.Text = SMprint.MyFormat(dtWork.Rows(0)("付款总额"), 2)

                ' The remark comes from the stored tag and cannot be edited here.
                frmPinput.tbxTag.ReadOnly = True


                ' A cancelled dialog is disposed and the call returns before GcValue or PrintDoc
                ' is touched. No handler is attached and nothing prints.
                If frmPinput.ShowDialog <> DialogResult.OK Then
                    frmPinput.Dispose()
                    Exit Sub
                End If

                ' CDbl throws on text that is not a number, such as an emptied box. The outer
                ' Catch then shows the message and no preview opens. GcValue keeps whatever fields
                ' were assigned before the failing line.
                GcValue.HeTongZonngE = CDbl(frmPinput.tbxHeTongZongE.Text)
                GcValue.isJieSuan = frmPinput.rbtIsJiesuan.Checked
                GcValue.JieSuanZongeE = CDbl(frmPinput.tbxJieSuanJine.Text)
                GcValue.WangGongChanZhi = CDbl(frmPinput.tbxWanGongChanzhi.Text)
                GcValue.YingFuZongE = CDbl(frmPinput.tbxLeijiYingfuKuan.Text)
                GcValue.YiPiZongE = CDbl(frmPinput.tbxLeijiPiKuan.Text)
                GcValue.BenQiPikuan = CDbl(frmPinput.tbxBenCiPikuan.Text)

                GcValue.strTag = frmPinput.tbxTag.Text
                frmPinput.Dispose()
                ' shtType comes from the entry's type column, not from the dialog. It decides the
                ' title and tick marks on the page.
                GcValue.shtType = dtWkjindu.Rows(0)("type")
            Else
                ' A blank form zeroes every figure, including shtType. It is therefore always
                ' titled and ticked as 进度款, whatever the record's own type is. The rows loaded
                ' above are still needed for the header fields.
                GcValue.HeTongZonngE = 0
                GcValue.isJieSuan = False
                GcValue.JieSuanZongeE = 0
                GcValue.WangGongChanZhi = 0
                GcValue.YingFuZongE = 0
                GcValue.YiPiZongE = 0
                GcValue.BenQiPikuan = 0

                GcValue.strTag = ""
                GcValue.shtType = 0
            End If

            If _boolPrinData Then
                ' PrintDoc exists only after PrintSet has been assigned. The handler added here
                ' is removed once the preview is closed.
                AddHandler PrintDoc.PrintPage, AddressOf Me.PrintShenqingbiaoWithData_PrintPage
            Else
                ' The blank-form handler still reads dtWkjindu, dtWork and dtProject, which is why
                ' the loading above runs on both paths.
                AddHandler PrintDoc.PrintPage, AddressOf Me.PrintShenqingbiaoNoData_PrintPage
            End If

            ' These page settings were built by the PrintSet setter. PrintableArea reflects the
            ' chosen printer and paper and is in hundredths of an inch.
            Dim pgss As PageSettings = PrintDoc.DefaultPageSettings

            If _PrintSet.PXY Then
                ' In landscape, the configured paper height becomes the drawing width and the
                ' configured width becomes the drawing height.
                Pwidth = SMprint.CInch(_PrintSet.PHeight, False)
                Pheigh = SMprint.CInch(_PrintSet.PWidth, False)
            Else
                Pwidth = SMprint.CInch(_PrintSet.PWidth, False)
                Pheigh = SMprint.CInch(_PrintSet.PHeight, False)
            End If


            If _PrintSet.PIsCut Then
                ' With PIsCut, PLeftRight is added to both the left and the right margin. The
                ' drawable width therefore shrinks by twice that amount and stays centred. Each
                ' margin is the larger of two values: the configured one, and the printer's
                ' printable-area offset plus the 10-unit page margin. This keeps drawing out of
                ' the strip the printer cannot reach.
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), pgss.PrintableArea.Left + pgss.Margins.Left)
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), pgss.PrintableArea.Top + pgss.Margins.Top)
                ' The right margin is measured from the paper's right edge. Pwidth minus
                ' PrintableArea.Right is the unprintable strip, and the page margin is added to
                ' it. Example: Pwidth 827 and PrintableArea.Right 809 give 18 + 10 = 28, so any
                ' configured right margin below 28 is raised to 28.
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - pgss.PrintableArea.Right + pgss.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - pgss.PrintableArea.Bottom + pgss.Margins.Bottom)
            Else
                ' Without PIsCut, each margin is the larger of the configured value and the
                ' unreachable strip plus 10. Example: a configured left margin converting to 50
                ' with PrintableArea.Left 17 gives Max(50, 27) = 50, and a configured 0 gives 27.
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft, False), pgss.PrintableArea.Left + pgss.Margins.Left)
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), pgss.PrintableArea.Top + pgss.Margins.Top)
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - pgss.PrintableArea.Right + pgss.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - pgss.PrintableArea.Bottom + pgss.Margins.Bottom)
            End If

            ' The preview form gets the same print settings as the document. It triggers the
            ' PrintPage handler attached above each time it renders the page.
            Dim frmPreview As New MyPrinter With {.AutoSizeMode = AutoSizeMode.GrowOnly, .WindowState = FormWindowState.Maximized, .ptSet = _PrintSet}

            frmPreview.LoadDoc(PrintDoc)

            ' The page picker offers only page 1. The handlers never set HasMorePages, so each
            ' form prints as a single page.
            frmPreview.Tsb3.Text = frmPreview.PrintPreviewControl1.StartPage + 1
            For i As Integer = 1 To 1
                frmPreview.Tsb3.Items.Add(i)
            Next

            ' ShowDialog blocks until the preview closes. The handlers are detached only after
            ' that, so every rendering in the preview, and any printing started from it, uses the
            ' handler attached above.
            frmPreview.ShowDialog()
            frmPreview.Dispose()
            ' Both handlers are removed whichever one was added, because removing a handler that
            ' is not attached has no effect. Without the removal, a later call on the same
            ' PrintDoc would attach a second handler, and each page would be drawn twice.
            RemoveHandler PrintDoc.PrintPage, AddressOf Me.PrintShenqingbiaoWithData_PrintPage
            RemoveHandler PrintDoc.PrintPage, AddressOf Me.PrintShenqingbiaoNoData_PrintPage

        Catch ex As Exception
            ' Any failure while loading data or building the dialog ends here with the full
            ' exception text, and the preview is not shown.
            MsgBox(ex.ToString, , "温馨提示")

        End Try

    End Sub
    ''' <summary>
    ''' Draws the filled application form from GcValue and the tables loaded by PrintShenqingbiao.
    ''' It runs for every rendering of the page, in the preview and again when printing, so the
    ''' lookups here repeat each time.
    ''' </summary>
    Private Sub PrintShenqingbiaoWithData_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try

            ' Ptopnow is the running y position. Each row sets r1.Y from it and then moves it down
            ' by the row height, so rows stack from Ptop with no gaps or overlaps.
            Dim Ptopnow As Integer = Ptop

            ' One StringFormat is reused for every cell, so Alignment and LineAlignment are set
            ' again wherever a cell differs from the previous one. LineLimit lays out only whole
            ' lines, so text too tall for a cell loses its last lines instead of being cut
            ' through.
            Dim sf As New Drawing.StringFormat
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim r1 As New Rectangle
            Dim r2 As New Rectangle
            Dim r3 As New Rectangle


            ' pen1 draws the normal cell borders. pen2, twice as wide, is used only for the three
            ' cells of the requested-amount row.
            Dim pen1 As New Pen(Brushes.Black, 1)
            Dim pen2 As New Pen(Brushes.Black, 2)
            Dim strText As String

            ' The project row is queried again on each rendering to get 甲方ID for the owner
            ' heading. This local dtDanweiku hides the class field of the same name.
            Dim dtDanweiku As DataTable = New MyData(gApp).GetSqlDataByQuick("select name,甲方ID from project where id = " & dtWkjindu.Rows(0)("pjid"))

            If dtDanweiku.Rows.Count > 0 Then

            Else
                ' A missing project row is replaced by one with an empty name and 甲方ID 0. The next
                ' query and the DrawString below then still find a row 0.
                With dtDanweiku.Rows.Add
                    .Item(0) = ""
                    .Item(1) = 0
                End With
            End If

            ' The fallback row's 甲方ID of 0 is still used in a query. An id with no danweiku row
            ' then takes the empty-name fallback below.
            Dim dtJiafang As DataTable = New MyData(gApp).GetSqlDataByQuick("select name from danweiku where id = " & dtDanweiku.Rows(0)("甲方ID"))

            If dtJiafang.Rows.Count > 0 Then

            Else
                ' An empty owner name leaves the heading line blank, rather than failing on
                ' Rows(0).
                With dtJiafang.Rows.Add
                    .Item(0) = ""
                End With
            End If


            ' The owner name is centred in a 30-high band starting 25 below Ptop. Ptopnow then
            ' moves 55, which is that 25 gap plus the 30 band.
            sf.Alignment = StringAlignment.Center
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 30
            r1.X = Pleft
            r1.Y = Ptopnow + 25
            ev.Graphics.DrawString(dtJiafang.Rows(0)(0), New Font("黑体", 16, FontStyle.Bold), Brushes.Black, r1, sf)
            Ptopnow = Ptopnow + 55


            sf.Alignment = StringAlignment.Center
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 60
            r1.X = Pleft
            r1.Y = Ptopnow
            ' The title and the tick marks below use the same three-way split on shtType: 0, 1,
            ' and everything else. The title band is 60 high, and Ptopnow advances by the same 60.
            If GcValue.shtType = 0 Then
                strText = "(进度款)支付申请表"
            ElseIf GcValue.shtType = 1 Then
                strText = "(结算款)支付申请表"
            Else
                strText = "(质保金)支付申请表"
            End If
            ev.Graphics.DrawString(strText, New Font("黑体", 28, FontStyle.Bold), Brushes.Black, r1, sf)
            Ptopnow = Ptopnow + 60

            ' The ID cell is a fixed 380 wide whatever the paper width, so on narrow paper the
            ' right-hand date cell gets only what remains.
            sf.Alignment = StringAlignment.Near
            r1.Width = 380
            r1.Height = 30
            r1.X = Pleft
            r1.Y = Ptopnow

            If GcValue.shtType = 0 Then
                ' Right keeps the last seven characters of the id. Shorter ids print unchanged.
                ev.Graphics.DrawString("工程ID号:" & Microsoft.VisualBasic.Right(dtWork.Rows(0)("id"), 7) & "  √进度款  ×结算款  ×质保金", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)

            ElseIf GcValue.shtType = 1 Then
                ev.Graphics.DrawString("工程ID号:" & Microsoft.VisualBasic.Right(dtWork.Rows(0)("id"), 7) & "  ×进度款  √结算款  ×质保金", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            Else
                ev.Graphics.DrawString("工程ID号:" & Microsoft.VisualBasic.Right(dtWork.Rows(0)("id"), 7) & "  ×进度款  ×结算款  √质保金", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)

            End If

            sf.Alignment = StringAlignment.Far
            ' 380 is the width of the left-hand ID cell. This cell starts where that one ends and
            ' takes the rest of the line.
            r1.Width = -380 + Pwidth - Pleft - Pright
            r1.Height = 30
            r1.X = Pleft + 380
            r1.Y = Ptopnow
            ' CDate turns ddate into a date, and the format prints year and month, with MM giving
            ' a two-digit month. jdIndex is the count computed in PrintShenqingbiao.
            ev.Graphics.DrawString("第 " & jdIndex & " 次申请批款 月份:" & CDate(dtWkjindu.Rows(0)("ddate")).ToString("yyyy年MM月份"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)


            Ptopnow = Ptopnow + 30

            ' Each table row is 50 high, with label cells 90 wide and value cells 130 wide or the
            ' remainder. Text is drawn first and the border is drawn over the same rectangle, so
            ' neighbouring cells share edges.
            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("合同编号:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            ev.Graphics.DrawString(dtWork.Rows(0)("code"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            r1.Width = 90
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            ev.Graphics.DrawString("所属项目:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            ' 310 is the width of the three cells to the left (90 + 130 + 90). The project name
            ' cell fills the remainder.
            r1.Width = -310 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130 + 90
            r1.Y = Ptopnow
            ev.Graphics.DrawString(dtProject.Rows(0)("name"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("工程名称:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)
            r1.Width = -90 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90
            r1.Y = Ptopnow

            ' r1 already holds this row's Y, so advancing Ptopnow before the draw calls does not
            ' move them.
            Ptopnow = Ptopnow + 50

            ev.Graphics.DrawString(dtWork.Rows(0)("name"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("承 包 方:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            ' The contractor name is looked up in danweiku by the work's yfid, again on each
            ' rendering.
            Dim dt2 As DataTable = New MyData(gApp).GetSqlDataByQuick("select name from danweiku where id = " & dtWork.Rows(0)("yfid"))

            ' The query result may be Nothing as well as empty. Both cases end with one row whose
            ' name is empty, so Rows(0)(0) below is always present.
            If dt2 Is Nothing Then
                dt2 = New DataTable
                dt2.Columns.Add("name")
                Dim dr4 As DataRow = dt2.Rows.Add
                dr4.Item("name") = ""
            Else
                If dt2.Rows.Count > 0 Then
                Else
                    With dt2.Rows.Add
                        .Item(0) = ""
                    End With
                End If
            End If

            r1.Width = -90 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90
            r1.Y = Ptopnow

            ev.Graphics.DrawString(dt2.Rows(0)(0), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("合同总额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            ' The figure printed as 合同总额 follows the radio choice made in the dialog. Example:
            ' settled at 980,000 against a contract of 1,000,000, with the settled option chosen,
            ' prints 980,000.
            Dim dblHeTongEr As Double
            If GcValue.isJieSuan Then
                dblHeTongEr = GcValue.JieSuanZongeE
            Else
                dblHeTongEr = GcValue.HeTongZonngE
            End If

            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawString("￥" & SMprint.MyFormat(dblHeTongEr, 2), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow

            sf.Alignment = StringAlignment.Near
            ' The 大写 text is built from the same two-decimal string shown in the amount cell, so
            ' both cells agree on rounding.
            ev.Graphics.DrawString("大写:" & SMprint.DxNumber((SMprint.MyFormat(dblHeTongEr, 2))), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow

            ' vbCrLf splits the label over two lines inside the 50-high cell. LineAlignment Center
            ' keeps the pair centred vertically.
            ev.Graphics.DrawString("累    计" & vbCrLf & "完工产值:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawString("￥" & SMprint.MyFormat(GcValue.WangGongChanZhi, 2), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            ' 140 is reserved at the right end of this row for the percentage cell drawn next.
            ' That cell starts where this one ends.
            r1.Width = -220 + Pwidth - Pleft - Pright - 140
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            ev.Graphics.DrawString("大写:" & SMprint.DxNumber((SMprint.MyFormat(GcValue.WangGongChanZhi, 2))), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 140
            ' X is the sum of the widths to its left, 90 + 130 + the 大写 cell width, which works
            ' out to Pwidth - Pright - 140. The 140-wide cell therefore ends exactly at the right
            ' margin.
            r1.X = Pleft + 90 + 130 + (-220 + Pwidth - Pleft - Pright - 140)
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            If GcValue.isJieSuan Then
                ' Values within 0.009 of zero count as zero, and the ratio prints as 100% instead
                ' of dividing. When the work is settled the base is the settled total, otherwise
                ' the contract total. Example: 完工产值 300,000 over a base of 1,000,000 prints 30.0%.
                If Math.Abs(GcValue.JieSuanZongeE) > 0.009 Then
                    ' FormatPercent multiplies by 100 and keeps one decimal, using the current
                    ' culture's percent format.
                    ev.Graphics.DrawString("占合同总额(" & FormatPercent(GcValue.WangGongChanZhi / GcValue.JieSuanZongeE, 1) & ")", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
                Else
                    ev.Graphics.DrawString("占合同总额(100%)", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
                End If
            Else
                If Math.Abs(GcValue.HeTongZonngE) > 0.009 Then
                    ev.Graphics.DrawString("占合同总额(" & FormatPercent(GcValue.WangGongChanZhi / GcValue.HeTongZonngE, 1) & ")", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
                Else
                    ev.Graphics.DrawString("占合同总额(100%)", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)

                End If

            End If

            ev.Graphics.DrawRectangle(pen1, r1)


            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow

            ev.Graphics.DrawString("累    计" & vbCrLf & "已批款额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawString("￥" & SMprint.MyFormat(GcValue.YiPiZongE, 2), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            ' This row has no percentage cell, so the 大写 cell runs all the way to the right
            ' margin.
            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            ev.Graphics.DrawString("大写:" & SMprint.DxNumber((SMprint.MyFormat(GcValue.YiPiZongE, 2))), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            r1.Height = 60
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ' This row is 60 high and uses the 2-width pen to set the requested amount apart.
            ' Ptopnow advances by 60 to match.
            ev.Graphics.DrawString("本期申请" & vbCrLf & "批款金额:", New Font("微软雅黑", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen2, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            Dim ftStr As Font = Nothing
            ' The amount font shrinks as the amount grows so the figure fits the 130-wide cell.
            ' Sizes are 13.6 below 100,000, 12.6 up to 1,000,000, 12 up to 10,000,000, and 11
            ' above that. Negative amounts take the 13.6 branch.
            If GcValue.BenQiPikuan >= 10000000 Then
                ftStr = New Font("微软雅黑", 11, FontStyle.Bold)
            ElseIf GcValue.BenQiPikuan >= 1000000 And GcValue.BenQiPikuan < 10000000 Then
                ftStr = New Font("微软雅黑", 12, FontStyle.Bold)
            ElseIf GcValue.BenQiPikuan >= 100000 And GcValue.BenQiPikuan < 1000000 Then
                ftStr = New Font("微软雅黑", 12.6, FontStyle.Bold)
            ElseIf GcValue.BenQiPikuan < 100000 Then
                ftStr = New Font("微软雅黑", 13.6, FontStyle.Bold)
            End If
            ' The bold font picked above sizes only the figure. The 大写 text beside it keeps a
            ' fixed 11-point bold.
            ev.Graphics.DrawString("￥" & SMprint.MyFormat(GcValue.BenQiPikuan, 2), ftStr, Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen2, r1)


            sf.Alignment = StringAlignment.Near
            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            ev.Graphics.DrawString("大写:" & SMprint.DxNumber((SMprint.MyFormat(GcValue.BenQiPikuan, 2))), New Font("微软雅黑", 11, FontStyle.Bold), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawRectangle(pen2, r1)


            Ptopnow = Ptopnow + 60

            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("累计批款:" & vbCrLf & "(含本期)", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ' The total including this period is the sum of the two dialog values. Example:
            ' BenQiPikuan 200,000 plus YiPiZongE 300,000 prints 500,000.
            ev.Graphics.DrawString("￥" & SMprint.MyFormat(GcValue.BenQiPikuan + GcValue.YiPiZongE, 2), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Width = -220 + Pwidth - Pleft - Pright - 140
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            ev.Graphics.DrawString("大写:" & SMprint.DxNumber((SMprint.MyFormat(GcValue.BenQiPikuan + GcValue.YiPiZongE, 2))), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 140
            r1.X = Pleft + 90 + 130 + (-220 + Pwidth - Pleft - Pright - 140)
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ' The cumulative approval, including this period, is divided by completed output, with
            ' the same zero guard. Example: (200,000 + 300,000) / 1,000,000 prints 50.0%.
            If Math.Abs(GcValue.WangGongChanZhi) > 0.009 Then
                ev.Graphics.DrawString("占完工产值(" & FormatPercent((GcValue.BenQiPikuan + GcValue.YiPiZongE) / GcValue.WangGongChanZhi, 1) & ")", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            Else
                ev.Graphics.DrawString("占完工产值(100%)", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)

            End If
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            ' The remarks section is 240 high. Its heading is drawn 10 below the top in a 230-high
            ' rectangle, and the border is drawn last with the full 240.
            r1.Height = 240
            r1.Width = Pwidth - Pleft - Pright
            r1.X = Pleft
            r1.Y = Ptopnow + 10
            r1.Height = 230
            ev.Graphics.DrawString("本期工程进度、质量评定及备注:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Height = 205
            ' The heading sits at the top of the 240-high box. The stored tag text starts 25 lower
            ' and is clipped to 205, so it stays inside the border drawn next.
            r1.Y = Ptopnow + 35

            ev.Graphics.DrawString(GcValue.strTag, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, r1, sf)
            r1.Height = 240
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 240

            ' The signature grid reads ry(0) through ry(6), so the returned list must have at
            ' least seven entries. An empty entry leaves its cell blank, without the 日期 line.
            Dim ry = SMprint.读取审批人(0, 7, gApp, gUser)

            ' The Integer assignment rounds the quarter width. Example: 767 / 4 = 191.75 becomes
            ' 192. The fourth cell takes 767 - 576 = 191, so the row always ends exactly at the
            ' right margin.
            Dim widthSJ As Integer = (Pwidth - Pleft - Pright) / 4

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            r1.Height = 100
            r1.Width = widthSJ
            r1.X = Pleft
            ' Names start 8 below the cell top so they clear the border. The border itself is then
            ' drawn from Ptopnow at the full 100 height.
            r1.Y = Ptopnow + 8

            ' IIf evaluates both branches before choosing, so the concatenation runs even for an
            ' empty entry. A non-empty name prints as the name, two blank lines, then 日期, leaving
            ' room for a signature between them.
            ev.Graphics.DrawString(IIf(Len(ry(0)) > 0, ry(0) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)


            r1.Width = widthSJ
            r1.X = Pleft + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(1)) > 0, ry(1) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = widthSJ
            r1.X = Pleft + widthSJ + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(2)) > 0, ry(2) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = Pwidth - Pleft - Pright - (widthSJ * 3)
            r1.X = Pleft + (widthSJ * 3)
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(3)) > 0, ry(3) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            ' The second row has three signers, and its fourth quarter gets no box.
            Ptopnow = Ptopnow + 100
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            r1.Height = 100
            r1.Width = widthSJ
            r1.X = Pleft
            r1.Y = Ptopnow + 8

            ' The second row reuses widthSJ, so its three cells line up under the first three
            ' cells of the row above.
            ev.Graphics.DrawString(IIf(Len(ry(4)) > 0, ry(4) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)


            r1.Width = widthSJ
            r1.X = Pleft + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(5)) > 0, ry(5) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = widthSJ
            r1.X = Pleft + widthSJ + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(6)) > 0, ry(6) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)
            Ptopnow = Ptopnow + 100
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            r1.Height = 18
            r1.Width = Pwidth - Pleft - Pright
            r1.X = Pleft
            ' The footnote is one 18-high line placed 7 below the signature grid. It states the
            ' rule used for the 合同总额 cell.
            r1.Y = Ptopnow + 7
            ev.Graphics.DrawString("  ※备注：合同总额为如工程已结算按结算金额,否则为主合同金额 + 补充协议金额 + 签证金额", New Font("宋体", 9, FontStyle.Regular), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            sf.LineAlignment = StringAlignment.Center
            r1.Height = 30
            r1.Width = Pwidth - Pleft - Pright
            r1.X = Pleft
            ' The footer's top edge is the bottom margin line, so its box extends into the bottom
            ' margin.
            r1.Y = Pheigh - Pbottom
            ' The credit line is pinned to the bottom margin rather than following Ptopnow, so it
            ' stays in the same place however tall the table is.
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:author@mail.example;QQ:10000000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, r1, sf)

        Catch ex As Exception
            ' A failure stops drawing partway through the page. The message can appear once per
            ' rendering.
            MsgBox(ex.ToString, , "温馨提示")

        End Try

    End Sub


    ''' <summary>
    ''' Same layout as the filled form, but the amount cells are left empty for handwriting. Header
    ''' data still come from dtWkjindu, dtWork and dtProject, so PrintShenqingbiao must have loaded
    ''' them first.
    ''' </summary>
    Private Sub PrintShenqingbiaoNoData_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try

            ' The layout follows the filled form row for row, with three differences. The title
            ' font is 24 instead of 28, the requested-amount row is 50 high instead of 60, and the
            ' amount cells draw empty strings so that only their borders remain.
            Dim Ptopnow As Integer = Ptop

            Dim sf As New Drawing.StringFormat
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim r1 As New Rectangle
            Dim r2 As New Rectangle
            Dim r3 As New Rectangle


            Dim pen1 As New Pen(Brushes.Black, 1)
            Dim pen2 As New Pen(Brushes.Black, 2)
            Dim strText As String

            ' As in the filled form, the owner name is found through the project's 甲方ID, with
            ' empty-row fallbacks, so a missing record prints a blank heading rather than failing.
            Dim dtDanweiku As DataTable = New MyData(gApp).GetSqlDataByQuick("select name,甲方ID from project where id = " & dtWkjindu.Rows(0)("pjid"))

            If dtDanweiku.Rows.Count > 0 Then

            Else
                With dtDanweiku.Rows.Add
                    .Item(0) = ""
                    .Item(1) = 0
                End With
            End If

            Dim dtJiafang As DataTable = New MyData(gApp).GetSqlDataByQuick("select name from danweiku where id = " & dtDanweiku.Rows(0)("甲方ID"))

            If dtJiafang.Rows.Count > 0 Then

            Else
                With dtJiafang.Rows.Add
                    .Item(0) = ""
                End With
            End If

            sf.Alignment = StringAlignment.Center
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 30
            r1.X = Pleft
            r1.Y = Ptopnow + 25
            ' Ptopnow moves before the draw call, but r1.Y is already set, so the heading lands at
            ' the same place as on the filled form.
            Ptopnow = Ptopnow + 55
            ev.Graphics.DrawString(dtJiafang.Rows(0)(0), New Font("黑体", 16, FontStyle.Bold), Brushes.Black, r1, sf)


            sf.Alignment = StringAlignment.Center
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 60
            r1.X = Pleft
            r1.Y = Ptopnow
            If GcValue.shtType = 0 Then
                strText = "(进度款)支付申请表"
            ElseIf GcValue.shtType = 1 Then
                strText = "(结算款)支付申请表"
            Else
                strText = "(质保金)支付申请表"
            End If
            ev.Graphics.DrawString(strText, New Font("黑体", 24, FontStyle.Bold), Brushes.Black, r1, sf)
            Ptopnow = Ptopnow + 60

            sf.Alignment = StringAlignment.Near
            r1.Width = 380
            r1.Height = 30
            r1.X = Pleft
            r1.Y = Ptopnow

            If GcValue.shtType = 0 Then
                ev.Graphics.DrawString("工程ID号:" & Microsoft.VisualBasic.Right(dtWork.Rows(0)("id"), 7) & "  √进度款  ×结算款  ×质保金", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)

            ElseIf GcValue.shtType = 1 Then
                ev.Graphics.DrawString("工程ID号:" & Microsoft.VisualBasic.Right(dtWork.Rows(0)("id"), 7) & "  ×进度款  √结算款  ×质保金", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            Else
                ev.Graphics.DrawString("工程ID号:" & Microsoft.VisualBasic.Right(dtWork.Rows(0)("id"), 7) & "  ×进度款  ×结算款  √质保金", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)

            End If
            sf.Alignment = StringAlignment.Far
            r1.Width = -380 + Pwidth - Pleft - Pright
            r1.Height = 30
            r1.X = Pleft + 380
            r1.Y = Ptopnow
            ' jdIndex and ddate still come from the loaded entry, so the blank form carries the
            ' real application number and month.
            ev.Graphics.DrawString("第 " & jdIndex & " 次申请批款 月份:" & CDate(dtWkjindu.Rows(0)("ddate")).ToString("yyyy年MM月份"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)

            Ptopnow = Ptopnow + 30

            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("合同编号:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            ev.Graphics.DrawString(dtWork.Rows(0)("code"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 90
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            ev.Graphics.DrawString("所属项目:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = -310 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130 + 90
            r1.Y = Ptopnow


            Ptopnow = Ptopnow + 50

            ev.Graphics.DrawString(dtProject.Rows(0)("name"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("工程名称:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)
            r1.Width = -90 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90
            r1.Y = Ptopnow

            Ptopnow = Ptopnow + 50

            ev.Graphics.DrawString(dtWork.Rows(0)("name"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("承 包 方:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            Dim dt2 As DataTable = New MyData(gApp).GetSqlDataByQuick("select name from danweiku where id = " & dtWork.Rows(0)("yfid"))

            If dt2 Is Nothing Then
                dt2 = New DataTable
                dt2.Columns.Add("name")
                Dim dr4 As DataRow = dt2.Rows.Add
                dr4.Item("name") = ""
            Else
                If dt2.Rows.Count > 0 Then
                Else
                    With dt2.Rows.Add
                        .Item(0) = ""
                    End With
                End If

            End If

            r1.Width = -90 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90
            r1.Y = Ptopnow

            Ptopnow = Ptopnow + 50

            ev.Graphics.DrawString(dt2.Rows(0)(0), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)



            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("合同总额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            Dim dblHeTongEr As Double
            If GcValue.isJieSuan Then
                dblHeTongEr = GcValue.JieSuanZongeE
            Else
                dblHeTongEr = GcValue.HeTongZonngE
            End If

            sf.Alignment = StringAlignment.Far
            ' Drawing an empty string puts nothing on the page. The border drawn next is what
            ' leaves the space for a handwritten figure.
            ev.Graphics.DrawString("", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow

            Ptopnow = Ptopnow + 50


            sf.Alignment = StringAlignment.Near
            ev.Graphics.DrawString("大写:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow

            ev.Graphics.DrawString("累    计" & vbCrLf & "完工产值:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawString("", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            Ptopnow = Ptopnow + 50

            ev.Graphics.DrawString("大写:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            ' The 大写 label and the percentage placeholder share one rectangle: one is near-aligned
            ' and the other far-aligned.
            ev.Graphics.DrawString("占合同总额(      %)", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow

            ev.Graphics.DrawString("累    计" & vbCrLf & "已批款额:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawString("", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            Ptopnow = Ptopnow + 50

            ' The 已批款额 row has no percentage placeholder, matching the filled form, where that row
            ' has no ratio either.
            ev.Graphics.DrawString("大写:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("本期申请" & vbCrLf & "批款金额:", New Font("微软雅黑", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen2, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ' The empty string draws nothing, whatever its font. Only the 2-width border marks the
            ' amount cell.
            ev.Graphics.DrawString("", New Font("微软雅黑", 14, FontStyle.Bold), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen2, r1)


            sf.Alignment = StringAlignment.Near
            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            Ptopnow = Ptopnow + 50

            ev.Graphics.DrawString("大写:", New Font("微软雅黑", 11, FontStyle.Bold), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawRectangle(pen2, r1)


            sf.Alignment = StringAlignment.Near
            r1.Height = 50
            r1.Width = 90
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("累计批款:" & vbCrLf & "(含本期)", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 130
            r1.X = Pleft + 90
            r1.Y = Ptopnow
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawString("", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            r1.Width = -220 + Pwidth - Pleft - Pright
            r1.X = Pleft + 90 + 130
            r1.Y = Ptopnow
            Ptopnow = Ptopnow + 50

            ev.Graphics.DrawString("大写:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            ev.Graphics.DrawString("占完工产值(       %)", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            r1.Height = 240
            r1.Width = Pwidth - Pleft - Pright
            r1.X = Pleft
            r1.Y = Ptopnow + 10
            r1.Height = 230
            ev.Graphics.DrawString("本期工程进度、质量评定及备注:", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Height = 205
            r1.Y = Ptopnow + 35
            ' strTag is empty on the blank path, so the remarks box shows only its heading.
            ev.Graphics.DrawString(GcValue.strTag, New Font("微软雅黑", 12, FontStyle.Bold), Brushes.Black, r1, sf)
            r1.Height = 240
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 240

            ' The signer names are read here as well, so the blank form comes with them
            ' pre-printed even though it has no amounts.
            Dim ry = SMprint.读取审批人(0, 7, gApp, gUser)

            Dim widthSJ As Integer = (Pwidth - Pleft - Pright) / 4

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            r1.Height = 100
            r1.Width = widthSJ
            r1.X = Pleft
            r1.Y = Ptopnow + 8

            ev.Graphics.DrawString(IIf(Len(ry(0)) > 0, ry(0) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)


            r1.Width = widthSJ
            r1.X = Pleft + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(1)) > 0, ry(1) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = widthSJ
            r1.X = Pleft + widthSJ + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(2)) > 0, ry(2) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = Pwidth - Pleft - Pright - (widthSJ * 3)
            r1.X = Pleft + (widthSJ * 3)
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(3)) > 0, ry(3) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 100
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            r1.Height = 100
            r1.Width = widthSJ
            r1.X = Pleft
            r1.Y = Ptopnow + 8

            ev.Graphics.DrawString(IIf(Len(ry(4)) > 0, ry(4) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)


            r1.Width = widthSJ
            r1.X = Pleft + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(5)) > 0, ry(5) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = widthSJ
            r1.X = Pleft + widthSJ + widthSJ
            r1.Y = Ptopnow + 8
            ev.Graphics.DrawString(IIf(Len(ry(6)) > 0, ry(6) & vbCrLf & vbCrLf & vbCrLf & "日期", ""), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 100
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            r1.Height = 18
            r1.Width = Pwidth - Pleft - Pright
            r1.X = Pleft
            r1.Y = Ptopnow + 7
            ev.Graphics.DrawString("  ※备注：合同总额为如工程已结算按结算金额,否则为主合同金额 + 补充协议金额 + 签证金额", New Font("宋体", 9, FontStyle.Regular), Brushes.Black, r1, sf)
            sf.Alignment = StringAlignment.Far
            sf.LineAlignment = StringAlignment.Center
            r1.Height = 30
            r1.Width = Pwidth - Pleft - Pright
            r1.X = Pleft
            ' The footer sits on the same bottom-margin line as on the filled form.
            r1.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:author@mail.example;QQ:10000000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, r1, sf)

        Catch ex As Exception
            MsgBox(ex.ToString, , "温馨提示")

        End Try

    End Sub


    ''' <summary>
    ''' Prints the approval form for one stored payment record in 工程款批款. It returns silently if the
    ''' record or its progress entry is not found, or if the dialog is cancelled.
    ''' </summary>
    Public Sub PrintShenpibiao(pkid As Integer, Optional ShowErWeiMa As Boolean = True)

        Try

            ' _ShowErWeiMa is stored before any lookup, so it changes even when the method returns
            ' early below.
            _ShowErWeiMa = ShowErWeiMa

            ' The payment record is restricted to the current company. Its jdid links to the
            ' progress entry, and its jine is the amount of this payment.
            dtWorkPikuan = New MyData(gApp).GetSqlDataByQuick("select id, jdid, wkid, jine, crdate " &
                                                              "from 工程款批款 where coid = " & gUser.GCoID & " and id = " & pkid)

            If dtWorkPikuan.Rows.Count > 0 Then
            Else
                Exit Sub
            End If

            ' The progress entry is looked up by the record's jdid alone. Only the payment-record
            ' query carries the company filter.
            Dim sqlStr As String = "select wkid, pjid, wjine, jjine, ddate, yfjine, jyjine, type, " &
                                   "累计审批额, 已批额满, 累计付款额, 无效, 申报金额, tag " &
                                   "from wkjindu where id = " & dtWorkPikuan.Rows(0)("jdid")


            dtWkjindu = New MyData(gApp).GetSqlDataByQuick(sqlStr)


            If dtWkjindu.Rows.Count > 0 Then
            Else
                Exit Sub
            End If

            ' The same sequence rule as in PrintShenqingbiao applies: valid entries of the same
            ' work with an earlier ddate, plus one.
            jdIndex = New MyData(gApp).GetSqlDataByQuick("select count(id) from wkjindu where 无效=0 and wkid = " & dtWkjindu.Rows(0)("wkid") & " and ddate < '" & dtWkjindu.Rows(0)("ddate") & "'").Rows(0)(0) + 1

            ' This query adds 质保金 to the columns the application form uses. Its only use is the
            ' dialog's tbxZhibaojin box.
            sqlStr = "select id, code, name, yfid, 已结算, 结算总额, iif(预结算额 > 0.01, 预结算额, iif(合同总额 > 0.01, 合同总额, 立项金额)) as 合同金额, 完工产值, 应付进度款, 批款金额, 付款总额, 质保金 from work where id = " & dtWkjindu.Rows(0)("wkid")


            dtWork = New MyData(gApp).GetSqlDataByQuick(sqlStr)


            sqlStr = "select name from project where id = " & dtWkjindu.Rows(0)("pjid")


            dtProject = New MyData(gApp).GetSqlDataByQuick(sqlStr)

            ' This lookup has no empty-row fallback. The danweiku row for the work's yfid must
            ' exist for the header to print.
            dtDanweiku = New MyData(gApp).GetSqlDataByQuick("select id, name, text, tel from danweiku where id = " & dtWork.Rows(0)("yfid"))

            Dim frmPinput As New 工程款支付审批表Dialog10

            ' The amount of this payment comes from the stored record and cannot be changed in the
            ' dialog.
            frmPinput.tbxBenCiPikuan.Text = dtWorkPikuan.Rows(0)("jine")

            ' The box holds jine unformatted, and since it is disabled, the CDbl below reads
            ' exactly the stored value.
            frmPinput.tbxBenCiPikuan.Enabled = False

            frmPinput.tbxHeTongZongE.Text = SMprint.MyFormat(dtWork.Rows(0)("合同金额"), 2)

            ' 已结算 is used directly as the If condition, so VB converts it to Boolean here, as
            ' CBool does explicitly in PrintShenqingbiao.
            If dtWork.Rows(0)("已结算") Then
                frmPinput.rbtIsJiesuan.Checked = True
                frmPinput.tbxJieSuanJine.Text = SMprint.MyFormat(dtWork.Rows(0)("结算总额"), 2)
            Else
                frmPinput.rbtNoJiesuan.Checked = True
                ' Set explicitly so the CDbl below converts "0.00" rather than whatever the box
                ' held.
                frmPinput.tbxJieSuanJine.Text = "0.00"
            End If

            frmPinput.tbxWanGongChanzhi.Text = SMprint.MyFormat(CDbl(dtWork.Rows(0)("完工产值")), 2)
            frmPinput.tbxLeijiYingfuKuan.Text = SMprint.MyFormat(dtWork.Rows(0)("应付进度款"), 2)

            ' Unlike the application form, the approved total here is 批款金额 alone, not the larger
            ' of 批款金额 and 付款总额.
            frmPinput.tbxLeijiPiKuan.Text = SMprint.MyFormat(dtWork.Rows(0)("批款金额"), 2)
            frmPinput.tbxLeijiYifukuan.Text = SMprint.MyFormat(dtWork.Rows(0)("付款总额"), 2)

            ' 质保金 is shown in the dialog but not read back into GcValue, so it does not reach the
            ' printed page.
            frmPinput.tbxZhibaojin.Text = SMprint.MyFormat(dtWork.Rows(0)("质保金"), 2)


            ' Cancelling leaves GcValue holding the previous call's figures, but no handler is
            ' added and nothing prints.
            If frmPinput.ShowDialog <> DialogResult.OK Then
                frmPinput.Dispose()
                Exit Sub
            End If

            GcValue.HeTongZonngE = CDbl(frmPinput.tbxHeTongZongE.Text)
            GcValue.isJieSuan = frmPinput.rbtIsJiesuan.Checked
            GcValue.JieSuanZongeE = CDbl(frmPinput.tbxJieSuanJine.Text)
            GcValue.WangGongChanZhi = CDbl(frmPinput.tbxWanGongChanzhi.Text)
            GcValue.YingFuZongE = CDbl(frmPinput.tbxLeijiYingfuKuan.Text)
            GcValue.YiPiZongE = CDbl(frmPinput.tbxLeijiPiKuan.Text)
            GcValue.BenQiPikuan = CDbl(frmPinput.tbxBenCiPikuan.Text)

            ' strTag is read from the dialog, but the approval page draws no remark text from
            ' GcValue.
            GcValue.strTag = frmPinput.tbxTag.Text

            ' YifuZongE is set only on this path; the application form never reads it.
            GcValue.shtType = dtWkjindu.Rows(0)("type")

            GcValue.YifuZongE = CDbl(frmPinput.tbxLeijiYifukuan.Text)
            frmPinput.Dispose()

            ' The handler stays attached only while the preview dialog is open. It is removed
            ' after ShowDialog returns.
            AddHandler PrintDoc.PrintPage, AddressOf Me.PrintShenpibiao_PrintPage

            ' The margin rules below are the same as in PrintShenqingbiao, so both forms keep to
            ' the same printable area for a given PrintSet.
            Dim pgss As PageSettings = PrintDoc.DefaultPageSettings

            ' Pwidth, Pheigh and the margins are recomputed on each call from the current
            ' _PrintSet. Values that PrintZijinjihua wrote from pA4hx in between are therefore
            ' replaced before this form renders.
            If _PrintSet.PXY Then
                Pwidth = SMprint.CInch(_PrintSet.PHeight, False)
                Pheigh = SMprint.CInch(_PrintSet.PWidth, False)
            Else
                Pwidth = SMprint.CInch(_PrintSet.PWidth, False)
                Pheigh = SMprint.CInch(_PrintSet.PHeight, False)
            End If


            If _PrintSet.PIsCut Then
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), pgss.PrintableArea.Left + pgss.Margins.Left)
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), pgss.PrintableArea.Top + pgss.Margins.Top)
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - pgss.PrintableArea.Right + pgss.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - pgss.PrintableArea.Bottom + pgss.Margins.Bottom)
            Else
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft, False), pgss.PrintableArea.Left + pgss.Margins.Left)
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), pgss.PrintableArea.Top + pgss.Margins.Top)
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - pgss.PrintableArea.Right + pgss.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - pgss.PrintableArea.Bottom + pgss.Margins.Bottom)
            End If

            ' As in the other methods, the preview is given the shared PrintDoc and _PrintSet, and
            ' the page picker lists page 1 only.
            Dim frmPreview As New MyPrinter With {.AutoSizeMode = AutoSizeMode.GrowOnly, .WindowState = FormWindowState.Maximized, .ptSet = _PrintSet}

            frmPreview.LoadDoc(PrintDoc)

            frmPreview.Tsb3.Text = frmPreview.PrintPreviewControl1.StartPage + 1
            For i As Integer = 1 To 1
                frmPreview.Tsb3.Items.Add(i)
            Next

            frmPreview.ShowDialog()
            frmPreview.Dispose()
            RemoveHandler PrintDoc.PrintPage, AddressOf Me.PrintShenpibiao_PrintPage
        Catch ex As Exception
            MsgBox(ex.ToString, , "温馨提示")
        End Try
    End Sub

    Private Sub PrintShenpibiao_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try

            ' The page is cleared to white first, so the barcode image and text are drawn on a
            ' known background.
            ev.Graphics.Clear(Color.White)

            Dim Ptopnow As Integer = Ptop

            Dim sf As New Drawing.StringFormat
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim r1 As New Rectangle

            Dim pen1 = New Pen(Brushes.Black, 1)
            Dim strText As String
            ' With the barcode, the company and title lines use 18 and 26 point at heights 35 and
            ' 50, ending 85 below Ptop. Without it, they use 20 and 28 point at heights 40 and 55,
            ' ending 95 below Ptop.
            If _ShowErWeiMa Then

                sf.Alignment = StringAlignment.Center
                r1.Width = 210
                r1.Height = 45
                ' The barcode box is 210 by 45, right-aligned to the right margin and 12 below
                ' Ptop. With the 22-high text line under it, the block ends at Ptop + 79, above
                ' the header line at Ptop + 85.
                r1.X = Pwidth - Pright - 210
                r1.Y = Ptop + 12

                ' img2 starts as Nothing and is filled by GetBarCode at the box size. DrawImage
                ' then scales the image to the same 210 by 45 box.
                Dim img2 As System.Drawing.Image = Nothing
                ' The barcode encodes "FK." followed by the progress id and the payment id, e.g.
                ' FK.12.345. The same text is printed under it, so the form can be matched by eye
                ' as well.
                SMprint.GetBarCode(r1.Width, r1.Height, CType(28, BarcodeLib.TYPE), "FK." & dtWorkPikuan.Rows(0)("jdid") & "." & dtWorkPikuan.Rows(0)("id"), img2)

                ' The image is drawn at r1's position before r1 is reused for the text line under
                ' it.
                ev.Graphics.DrawImage(img2, r1.X, r1.Y, r1.Width, r1.Height)


                sf.Alignment = StringAlignment.Center
                r1.Width = 210
                r1.Height = 22
                r1.X = Pwidth - Pright - 210
                r1.Y = Ptop + 12 + 45
                ev.Graphics.DrawString("FK." & dtWorkPikuan.Rows(0)("jdid") & "." & dtWorkPikuan.Rows(0)("id"), New Font("宋体", 10, FontStyle.Regular), Brushes.Black, r1, sf)

                sf.Alignment = StringAlignment.Center
                ' With the barcode in the top right corner, the titles are narrowed by 70 to stay
                ' clear of it.
                r1.Width = Pwidth - Pleft - Pright - 70
                r1.Height = 35
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString(gUser.GCoText, New Font("宋体", 18, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 35

                sf.Alignment = StringAlignment.Center
                r1.Width = Pwidth - Pleft - Pright - 70
                r1.Height = 50
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString("工程款支付审批表", New Font("宋体", 26, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 50
            Else

                sf.Alignment = StringAlignment.Center
                r1.Width = Pwidth - Pleft - Pright
                r1.Height = 40
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString(gUser.GCoText, New Font("宋体", 20, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 40

                sf.Alignment = StringAlignment.Center
                r1.Width = Pwidth - Pleft - Pright

                r1.Height = 55
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString("工程款支付审批表", New Font("宋体", 28, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 55
            End If

            sf.Alignment = StringAlignment.Near
            ' The header line splits 40/60: type and date on the left, document numbers
            ' right-aligned on the right. The Double results are rounded into the Integer
            ' rectangle fields.
            r1.Width = (Pwidth - Pleft - Pright) * 0.4
            r1.Height = 32
            r1.X = Pleft
            r1.Y = Ptopnow

            ' The type label uses the same 0, 1, other split on shtType as the application form.
            strText = "类型:√"
            Select Case GcValue.shtType
                Case 0
                    strText = strText & "进度款"
                Case 1
                    strText = strText & "结算款"
                Case Else
                    strText = strText & "质保金"
            End Select

            ' crdate is the payment record's date, formatted with the current culture's short date
            ' pattern.
            strText = strText & ", 批款日期:" & CDate(dtWorkPikuan.Rows(0)("crdate")).ToShortDateString



            ev.Graphics.DrawString(strText, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, r1, sf)

            sf.Alignment = StringAlignment.Far

            ' The right part starts at 40% of the usable width and spans the remaining 60%.
            ' Example: a usable width of 767 gives 306.8 and 460.2, which are stored as 307 and
            ' 460.
            r1.Width = (Pwidth - Pleft - Pright) * 0.6
            r1.X = Pleft + (Pwidth - Pleft - Pright) * 0.4

            ' jdIndex here is the same date-ordered count of valid progress entries for the work,
            ' computed in PrintShenpibiao.
            strText = "审核单据号:" & dtWorkPikuan.Rows(0)("jdid") & ", 该单号第" & jdIndex & "次批款, 本次批款单号:" & dtWorkPikuan.Rows(0)("id")
            ev.Graphics.DrawString(strText, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, r1, sf)

            Ptopnow = Ptopnow + 32

            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 50
            r1.X = Pleft
            r1.Y = Ptopnow
            ' The label and value share one rectangle. The 75-wide box drawn next makes the label
            ' column.
            ev.Graphics.DrawString("所属项目  " & dtProject.Rows(0)("name"), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            ' Redrawing the first 75 units of the row draws the divider between the label column
            ' and the value.
            r1.Width = 75
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 50
            r1.X = Pleft
            r1.Y = Ptopnow
            ' Strings.Trim strips leading and trailing spaces from the stored name, and likewise
            ' from the code and the danweiku fields below, before they are printed.
            ev.Graphics.DrawString("工程名称  " & Strings.Trim(dtWork.Rows(0)("name")), New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 75
            ev.Graphics.DrawRectangle(pen1, r1)


            Ptopnow = Ptopnow + 50
            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 80
            r1.X = Pleft
            r1.Y = Ptopnow
            Ptopnow = Ptopnow + 80
            ' The contact name, phone and supplier name all come from the danweiku row for the
            ' work's yfid.
            strText = "合同编号  " & Strings.Trim(dtWork.Rows(0)("code")) & "                 联系人 " & Strings.Trim(dtDanweiku.Rows(0)("text")) & " " & Strings.Trim(dtDanweiku.Rows(0)("tel")) & vbCrLf & vbCrLf & "供 应 商  " & Strings.Trim(dtDanweiku.Rows(0)("name"))

            ' This row is 80 high so that its two text lines, separated by a blank line, fit under
            ' LineAlignment Center.
            ev.Graphics.DrawString(strText, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)
            r1.Width = 75
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 215
            r1.X = Pleft
            r1.Y = Ptopnow

            ' One character per line makes the label read vertically in the 75-wide column.
            ev.Graphics.DrawString("成" & vbCrLf & "本" & vbCrLf & "控" & vbCrLf & "制" & vbCrLf & "中" & vbCrLf & "心", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near

            ' The content cell sits to the right of the 75-wide label column and shares its 215
            ' height. LineAlignment Near makes the multi-line text start at the top.
            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75
            ' Starting the text with vbCrLf leaves one blank line above the first figure.
            strText = vbCrLf

            strText = strText & "合同金额: ￥" & SMprint.MyFormat(GcValue.HeTongZonngE, 2) & "元      "
            ' IIf formats JieSuanZongeE in both cases, but only a settled work shows it. Otherwise
            ' the cell reads (未结算) followed by 元.
            strText = strText & "结算金额: ￥" & IIf(GcValue.isJieSuan, SMprint.MyFormat(GcValue.JieSuanZongeE, 2), "(未结算)") & "元" & vbCrLf & vbCrLf

            ' This form passes the rounded Double to DxNumber, whereas the application form passes
            ' the formatted string.
            strText = strText & "累计完工产值(含本期): ￥" & SMprint.MyFormat(GcValue.WangGongChanZhi, 2) & "元" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(GcValue.WangGongChanZhi, 2)) & vbCrLf & vbCrLf

            ' Three line breaks after 累计应付款 leave space above the signature line at the bottom of
            ' the section.
            strText = strText & "累计应付款(含本期): ￥" & SMprint.MyFormat(GcValue.YingFuZongE, 2) & "元" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(GcValue.YingFuZongE, 2)) & vbCrLf & vbCrLf & vbCrLf

            ' The run of spaces separates the two signature labels on one line. The space after
            ' each colon is left blank.
            strText = strText & "成本管理员:                              成本部经理:     "

            ev.Graphics.DrawString(strText, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            ' Ptopnow advances by the same 215 used for both cells of this section, so the label
            ' column and the content column stay aligned.
            Ptopnow = Ptopnow + 215

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 198
            r1.X = Pleft
            r1.Y = Ptopnow
            ' The finance section is 198 high, and Ptopnow advances by the same 198 after both of
            ' its cells are drawn.
            ev.Graphics.DrawString("财" & vbCrLf & "务" & vbCrLf & "中" & vbCrLf & "心", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75


            strText = vbCrLf
            strText = strText & "累计已付款: ￥" & SMprint.MyFormat(GcValue.YifuZongE, 2) & "元(不含已送财务但未付的批款)" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(GcValue.YifuZongE, 2)) & vbCrLf

            If Math.Abs(GcValue.WangGongChanZhi) > 0.009 Then
                ' Payment ratio = paid total / completed output, to two decimals. Example: 450,000
                ' / 600,000 prints 75.00%. With 150,000 proposed, the total ratio including this
                ' period prints 100.00%.
                strText = strText & "   累计付款比率: " & FormatPercent(GcValue.YifuZongE / GcValue.WangGongChanZhi, 2) & vbCrLf & vbCrLf

            Else
                strText = strText & "   累计付款比率: " & FormatPercent(1, 2) & vbCrLf & vbCrLf

            End If

            strText = strText & "本期建议付款: ￥" & SMprint.MyFormat(GcValue.BenQiPikuan, 2) & "元" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(GcValue.BenQiPikuan, 2)) & vbCrLf

            If Math.Abs(GcValue.WangGongChanZhi) > 0.009 Then
                ' The total ratio adds this period's proposed amount to the paid total before
                ' dividing. When 完工产值 is within 0.009 of zero, the 100% branch is used and adds
                ' one more blank line.
                strText = strText & "   总付款比率(含本期):" & FormatPercent((GcValue.BenQiPikuan + GcValue.YifuZongE) / GcValue.WangGongChanZhi, 2) & vbCrLf & vbCrLf
            Else
                strText = strText & "   总付款比率(含本期):" & FormatPercent(1, 2) & vbCrLf & vbCrLf & vbCrLf
            End If

            strText = strText & "会计:                                    财务负责人:     "

            ev.Graphics.DrawString(strText, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, r1, sf)

            ev.Graphics.DrawRectangle(pen1, r1)

            ' Below the two sections come two 65-high rows and a 55-high remarks row. Each has a
            ' label cell and an empty cell for handwriting.
            Ptopnow = Ptopnow + 198
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 65
            r1.X = Pleft
            r1.Y = Ptopnow

            ev.Graphics.DrawString("成本" & vbCrLf & "总监", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75


            ev.Graphics.DrawRectangle(pen1, r1)


            Ptopnow = Ptopnow + 65

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 65
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("总" & vbCrLf & "经" & vbCrLf & "理", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 65

            sf.Alignment = StringAlignment.Center

            r1.Width = 75
            r1.Height = 55
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("备" & vbCrLf & "注", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75

            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 55

            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 30
            r1.X = Pleft
            r1.Y = Ptopnow
            ' The note line sits right under the table at Ptopnow, while the credit line below is
            ' pinned to the bottom margin.
            ev.Graphics.DrawString("  第一联财务入账， 第二联财务留存， 第三联开发中心备查 ", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, r1, sf)
            Ptopnow = Ptopnow + 30

            sf.Alignment = StringAlignment.Far
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 20
            r1.X = Pleft
            r1.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:author@mail.example;QQ:10000000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, r1, sf)

        Catch ex As Exception

            MsgBox(ex.ToString, , "温馨提示")

        End Try

    End Sub


    ''' <summary>
    ''' Prints the chart on the paper set passed to the constructor (pA4hx), using its own
    ''' PrintDocument. PrintSet and PrintDoc are neither needed nor changed. Nothing here catches
    ''' exceptions, so a failure during setup reaches the caller.
    ''' </summary>
    Public Sub PrintZijinjihua(Chat As DataVisualization.Charting.Chart)

        ' Chart1 is set first, because the page handler paints from it during the preview opened
        ' at the end of this method.
        Chart1 = Chat

        ' The printer and paper setup repeats the PrintSet setter's steps, but uses pA4hx and a
        ' local document, so PrintDoc and its handlers are left alone.
        Dim ppts As New Printing.PrinterSettings

        ppts.PrinterName = pA4hx.PrintName

        Dim pgss As PageSettings = ppts.DefaultPageSettings

        Dim isExist As Boolean = False
        Dim indx As Integer = 0
        Dim pazize As System.Drawing.Printing.PaperSize
        Dim pzs(ppts.PaperSizes.Count - 1) As Drawing.Printing.PaperSize
        ppts.PaperSizes.CopyTo(pzs, 0)
        With ppts
            For i As Integer = 0 To pzs.Count - 1
                pazize = pzs(i)
                If pazize.PaperName = pA4hx.PName Then
                    indx = i
                    isExist = True
                    Exit For
                End If
            Next
            If isExist Then
                pgss.PaperSize = ppts.PaperSizes(indx)
            Else
                pgss.PaperSize = New Drawing.Printing.PaperSize(pA4hx.PName, SMprint.CInch(pA4hx.PWidth, False), SMprint.CInch(pA4hx.PHeight, False))
            End If

            .Copies = pA4hx.Copys
        End With

        With pgss
            .Margins = New Drawing.Printing.Margins(10, 10, 10, 10)
            .Landscape = pA4hx.PXY
        End With

        ' A new document is built on every call. The handler attached to it is never removed and
        ' stays only with this document.
        Dim PrintDoc2 As New PrintDocument
        PrintDoc2.DocumentName = "资金计划统计表"
        PrintDoc2.OriginAtMargins = False
        PrintDoc2.PrinterSettings = ppts
        PrintDoc2.DefaultPageSettings = pgss

        AddHandler PrintDoc2.PrintPage, AddressOf PrintZijinjihua_PrintPage

        ' pages are the settings just assigned to PrintDoc2. Their printable area is what the
        ' margin rules below compare against.
        Dim pages As PageSettings = PrintDoc2.DefaultPageSettings
        If pA4hx.PXY Then
            Pwidth = SMprint.CInch(pA4hx.PHeight, False)
            Pheigh = SMprint.CInch(pA4hx.PWidth, False)

            ' In landscape the printable-area bounds are read on the portrait axes. The left
            ' margin comes from Top, the top from the right-side strip, the right from the bottom
            ' strip, and the bottom from Left. PIsCut and PLeftRight play no part in this chart
            ' report.
            Pleft = Math.Max(SMprint.CInch(pA4hx.PLeft, False), pages.PrintableArea.Top + pages.Margins.Top)

            Ptop = Math.Max(SMprint.CInch(pA4hx.PTop, False), Pheigh - pages.PrintableArea.Right + pages.Margins.Right)
            Pright = Math.Max(SMprint.CInch(pA4hx.PRight, False), Pwidth - pages.PrintableArea.Bottom + pages.Margins.Bottom)
            Pbottom = Math.Max(SMprint.CInch(pA4hx.PBottom, False), pages.PrintableArea.Left + pages.Margins.Left)
        Else
            ' In portrait, the margins follow the same Max rule as the other forms, without the
            ' PIsCut widening.
            Pwidth = SMprint.CInch(pA4hx.PWidth, False)
            Pheigh = SMprint.CInch(pA4hx.PHeight, False)
            Pleft = Math.Max(SMprint.CInch(pA4hx.PLeft, False), pages.PrintableArea.Left + pages.Margins.Left)
            Ptop = Math.Max(SMprint.CInch(pA4hx.PTop, False), pages.PrintableArea.Top + pages.Margins.Top)
            Pright = Math.Max(SMprint.CInch(pA4hx.PRight, False), Pwidth - pages.PrintableArea.Right + pages.Margins.Right)
            Pbottom = Math.Max(SMprint.CInch(pA4hx.PBottom, False), Pheigh - pages.PrintableArea.Bottom + pages.Margins.Bottom)
        End If


        ' The preview receives pA4hx as its settings, matching the paper this document was built
        ' for.
        Dim frmPreview As New MyPrinter With {.AutoSizeMode = AutoSizeMode.GrowOnly, .WindowState = FormWindowState.Maximized, .ptSet = pA4hx}
        frmPreview.LoadDoc(PrintDoc2)
        frmPreview.Tsb3.Text = frmPreview.PrintPreviewControl1.StartPage + 1
        For i As Integer = 1 To 1
            frmPreview.Tsb3.Items.Add(i)
        Next

        frmPreview.ShowDialog()
        frmPreview.Dispose()

    End Sub

    Private Sub PrintZijinjihua_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try


            Dim Ptopnow As Integer = Ptop

            Dim sf As New Drawing.StringFormat
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim r1 As New Rectangle

            Dim pen1 = New Pen(Brushes.Black, 1)

            sf.Alignment = StringAlignment.Center
            ' The report title is centred in a 60-high band 30 below Ptop. Ptopnow then moves 90
            ' to the top of the chart frame.
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 60
            r1.X = Pleft
            r1.Y = Ptopnow + 30

            ev.Graphics.DrawString("资金计划报表", New Font("宋体", 24, FontStyle.Bold), Brushes.Black, r1, sf)
            Ptopnow = Ptopnow + 90

            ' The chart frame spans the usable width at a fixed 500 height, whatever the paper
            ' height, starting at Ptop + 90.
            r1.Height = 500
            r1.Y = Ptopnow
            ev.Graphics.DrawRectangle(pen1, r1)
            ' The chart paints itself into the same 500-high rectangle whose border was just
            ' drawn.
            Chart1.Printing.PrintPaint(ev.Graphics, r1)

            Ptopnow = Ptopnow + 500


            sf.Alignment = StringAlignment.Far
            sf.LineAlignment = StringAlignment.Center
            r1.Height = 30
            r1.Width = Pwidth - Pleft - Pright
            r1.X = Pleft
            ' As on the forms, the credit line is pinned to the bottom margin.
            r1.Y = Pheigh - Pbottom
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:author@mail.example;QQ:10000000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, r1, sf)

        Catch ex As Exception
            MsgBox(ex.ToString, , "温馨提示")

        End Try

    End Sub


#Region "自定义版（用于微信版本打印）"
    ''' <summary>
    ''' All figures arrive as strings and are converted only when the page is drawn. A non-numeric
    ''' value therefore surfaces as a message box during preview, not here. The fields are assigned
    ''' first because the handler reads them while the preview renders.
    ''' </summary>
    Public Sub PrintZidingyiShenpibiao(jiafang As String, yifang As String, pjid As String, wkid As String, hetongCode As String, lianxiren As String, shenpidanhao As String, pikuandanhao As String, fukuanleixing As String, riqi As String, HTzonge As String, yijiesuan As Boolean, jiesuanjine As String, wangongchanzhi As String, leijiyingfukuan As String, leijiyifukuan As String, bencipifukuan As String, beizhu As String, dijicipikuan As String, WithErweima As Boolean)
        _jiafang = jiafang
        _yifang = yifang
        _pjid = pjid
        _wkid = wkid
        _hetongCode = hetongCode
        _lianxiren = lianxiren
        _shenpidanhao = shenpidanhao
        _pikuandanhao = pikuandanhao
        _fukuanleixing = fukuanleixing
        _riqi = riqi
        _HTzonge = HTzonge
        ' _yijiesuan is the only form value passed as a Boolean. The handler uses it to choose
        ' between the formatted settlement amount and (未结算).
        _yijiesuan = yijiesuan
        _jiesuanjine = jiesuanjine
        _wangongchanzhi = wangongchanzhi
        _leijiyingfukuan = leijiyingfukuan
        _leijiyifukuan = leijiyifukuan
        _bencipifukuan = bencipifukuan
        _beizhu = beizhu
        _dijicipikuan = dijicipikuan
        _WithErweima = WithErweima

        Try
            ' No table is loaded on this path. The handler draws only from the fields assigned
            ' above and from the page geometry computed next.
            AddHandler PrintDoc.PrintPage, AddressOf Me.PrintZidingyiShenpibiao_PrintPage

            Dim pgss As PageSettings = PrintDoc.DefaultPageSettings

            If _PrintSet.PXY Then
                Pwidth = SMprint.CInch(_PrintSet.PHeight, False)
                Pheigh = SMprint.CInch(_PrintSet.PWidth, False)
            Else
                Pwidth = SMprint.CInch(_PrintSet.PWidth, False)
                Pheigh = SMprint.CInch(_PrintSet.PHeight, False)
            End If


            If _PrintSet.PIsCut Then
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft + _PrintSet.PLeftRight, False), pgss.PrintableArea.Left + pgss.Margins.Left)
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), pgss.PrintableArea.Top + pgss.Margins.Top)
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight + _PrintSet.PLeftRight, False), Pwidth - pgss.PrintableArea.Right + pgss.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - pgss.PrintableArea.Bottom + pgss.Margins.Bottom)
            Else
                Pleft = Math.Max(SMprint.CInch(_PrintSet.PLeft, False), pgss.PrintableArea.Left + pgss.Margins.Left)
                Ptop = Math.Max(SMprint.CInch(_PrintSet.PTop, False), pgss.PrintableArea.Top + pgss.Margins.Top)
                Pright = Math.Max(SMprint.CInch(_PrintSet.PRight, False), Pwidth - pgss.PrintableArea.Right + pgss.Margins.Right)
                Pbottom = Math.Max(SMprint.CInch(_PrintSet.PBottom, False), Pheigh - pgss.PrintableArea.Bottom + pgss.Margins.Bottom)
            End If

            Dim frmPreview As New MyPrinter With {.AutoSizeMode = AutoSizeMode.GrowOnly, .WindowState = FormWindowState.Maximized, .ptSet = _PrintSet}

            frmPreview.LoadDoc(PrintDoc)

            frmPreview.Tsb3.Text = frmPreview.PrintPreviewControl1.StartPage + 1
            For i As Integer = 1 To 1
                frmPreview.Tsb3.Items.Add(i)
            Next

            frmPreview.ShowDialog()
            frmPreview.Dispose()
            ' The handler is detached once the preview closes. The _ fields keep their values
            ' until the next call overwrites them.
            RemoveHandler PrintDoc.PrintPage, AddressOf Me.PrintZidingyiShenpibiao_PrintPage
        Catch ex As Exception
            MsgBox(ex.ToString, , "温馨提示")
        End Try
    End Sub

    Private Sub PrintZidingyiShenpibiao_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try

            ev.Graphics.Clear(Color.White)

            Dim Ptopnow As Integer = Ptop

            Dim sf As New Drawing.StringFormat
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.LineLimit
            Dim r1 As New Rectangle

            Dim pen1 = New Pen(Brushes.Black, 1)
            Dim strText As String
            ' The layout matches PrintShenpibiao_PrintPage section for section. _jiafang replaces
            ' gUser.GCoText, the caller's strings replace table columns, and the remarks row
            ' carries _beizhu.
            If _WithErweima Then

                sf.Alignment = StringAlignment.Center
                r1.Width = 210
                r1.Height = 45
                r1.X = Pwidth - Pright - 210
                r1.Y = Ptop + 12

                ' As in the stored-record form, img2 starts as Nothing and is filled by GetBarCode
                ' at 210 by 45. CInt on a non-numeric number string throws, and the Catch reports
                ' it.
                Dim img2 As System.Drawing.Image = Nothing
                ' CInt converts the two numbers given as strings. The barcode text has the same
                ' FK.<approval>.<payment> form as the stored-record version.
                SMprint.GetBarCode(r1.Width, r1.Height, CType(28, BarcodeLib.TYPE), "FK." & CInt(_shenpidanhao) & "." & CInt(_pikuandanhao), img2)

                ev.Graphics.DrawImage(img2, r1.X, r1.Y, r1.Width, r1.Height)


                sf.Alignment = StringAlignment.Center
                r1.Width = 210
                r1.Height = 22
                r1.X = Pwidth - Pright - 210
                r1.Y = Ptop + 12 + 45
                ev.Graphics.DrawString("FK." & CInt(_shenpidanhao) & "." & CInt(_pikuandanhao), New Font("宋体", 10, FontStyle.Regular), Brushes.Black, r1, sf)

                sf.Alignment = StringAlignment.Center
                r1.Width = Pwidth - Pleft - Pright - 70
                r1.Height = 35
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString(_jiafang, New Font("宋体", 18, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 35

                sf.Alignment = StringAlignment.Center
                r1.Width = Pwidth - Pleft - Pright - 70
                r1.Height = 50
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString("工程款支付审批表", New Font("宋体", 26, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 50
            Else

                sf.Alignment = StringAlignment.Center
                r1.Width = Pwidth - Pleft - Pright
                r1.Height = 40
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString(_jiafang, New Font("宋体", 20, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 40

                sf.Alignment = StringAlignment.Center
                r1.Width = Pwidth - Pleft - Pright

                r1.Height = 55
                r1.X = Pleft
                r1.Y = Ptopnow
                ev.Graphics.DrawString("工程款支付审批表", New Font("宋体", 28, FontStyle.Bold), Brushes.Black, r1, sf)
                Ptopnow = Ptopnow + 55
            End If

            sf.Alignment = StringAlignment.Near
            r1.Width = (Pwidth - Pleft - Pright) * 0.4
            r1.Height = 32
            r1.X = Pleft
            r1.Y = Ptopnow

            ' _fukuanleixing and _riqi are printed exactly as given, so the caller decides both
            ' the type wording and the date format.
            strText = "类型:√" & _fukuanleixing & ", 批款日期:" & _riqi

            ev.Graphics.DrawString(strText, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, r1, sf)

            sf.Alignment = StringAlignment.Far

            r1.Width = (Pwidth - Pleft - Pright) * 0.6
            r1.X = Pleft + (Pwidth - Pleft - Pright) * 0.4

            ' _dijicipikuan is printed as given. Nothing here computes the sequence number the way
            ' jdIndex is computed for the stored-record form.
            strText = "审核单据号:" & _shenpidanhao & ", 该单号第" & _dijicipikuan & "次批款, 本次批款单号:" & _pikuandanhao
            ev.Graphics.DrawString(strText, New Font("宋体", 10, FontStyle.Regular), Brushes.Black, r1, sf)

            Ptopnow = Ptopnow + 32

            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 50
            r1.X = Pleft
            r1.Y = Ptopnow
            ' _pjid and _wkid are printed verbatim after the project and work labels, so callers
            ' pass the text to show.
            ev.Graphics.DrawString("所属项目  " & _pjid, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            r1.Width = 75
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 50

            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 50
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("工程名称  " & _wkid, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = 75
            ev.Graphics.DrawRectangle(pen1, r1)


            Ptopnow = Ptopnow + 50
            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 80
            r1.X = Pleft
            r1.Y = Ptopnow
            Ptopnow = Ptopnow + 80
            ' No phone number follows the contact here, whereas the stored-record form appends the
            ' danweiku tel.
            strText = "合同编号  " & _hetongCode & "                 联系人 " & _lianxiren & vbCrLf & vbCrLf & "供 应 商  " & _yifang

            ev.Graphics.DrawString(strText, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)
            r1.Width = 75
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 215
            r1.X = Pleft
            r1.Y = Ptopnow

            ev.Graphics.DrawString("成" & vbCrLf & "本" & vbCrLf & "控" & vbCrLf & "制" & vbCrLf & "中" & vbCrLf & "心", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)


            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near

            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75
            strText = vbCrLf

            ' Each amount string passes through CDbl while the page is drawn, so text that is not
            ' a number, including an empty string, raises and the Catch shows the message for that
            ' rendering.
            strText = strText & "合同金额: ￥" & SMprint.MyFormat(CDbl(_HTzonge), 2) & "元      "
            strText = strText & "结算金额: ￥" & IIf(_yijiesuan, SMprint.MyFormat(CDbl(_jiesuanjine), 2), "(未结算)") & "元" & vbCrLf & vbCrLf

            ' The completed-output figure is the only one here formatted with a third MyFormat
            ' argument, True.
            strText = strText & "累计完工产值(含本期): ￥" & SMprint.MyFormat(CDbl(_wangongchanzhi), 2, True) & "元" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(CDbl(_wangongchanzhi), 2)) & vbCrLf & vbCrLf

            strText = strText & "累计应付款(含本期): ￥" & SMprint.MyFormat(CDbl(_leijiyingfukuan), 2) & "元" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(CDbl(_leijiyingfukuan), 2)) & vbCrLf & vbCrLf & vbCrLf

            strText = strText & "成本管理员:                              成本部经理:     "

            ev.Graphics.DrawString(strText, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 215

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 198
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("财" & vbCrLf & "务" & vbCrLf & "中" & vbCrLf & "心", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75


            strText = vbCrLf
            strText = strText & "累计已付款: ￥" & SMprint.MyFormat(CDbl(_leijiyifukuan), 2) & "元(不含已送财务但未付的批款)" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(CDbl(_leijiyifukuan), 2)) & vbCrLf

            ' The ratio rules match the stored-record form: paid over completed output, with 100%
            ' printed when 完工产值 is within 0.009 of zero. Example: 450,000 / 600,000 prints 75.00%.
            If Math.Abs(CDbl(_wangongchanzhi)) > 0.009 Then
                strText = strText & "   累计付款比率: " & FormatPercent(CDbl(_leijiyifukuan) / CDbl(_wangongchanzhi), 2) & vbCrLf & vbCrLf

            Else
                strText = strText & "   累计付款比率: " & FormatPercent(1, 2) & vbCrLf & vbCrLf

            End If

            strText = strText & "本期建议付款: ￥" & SMprint.MyFormat(CDbl(_bencipifukuan), 2) & "元" & vbCrLf & "   大写:" & SMprint.DxNumber(Math.Round(CDbl(_bencipifukuan), 2)) & vbCrLf

            If Math.Abs(CDbl(_wangongchanzhi)) > 0.009 Then
                strText = strText & "   总付款比率(含本期):" & FormatPercent((CDbl(_bencipifukuan) + CDbl(_leijiyifukuan)) / CDbl(_wangongchanzhi), 2) & vbCrLf & vbCrLf
            Else
                strText = strText & "   总付款比率(含本期):" & FormatPercent(1, 2) & vbCrLf & vbCrLf & vbCrLf
            End If

            strText = strText & "会计:                                    财务负责人:     "

            ev.Graphics.DrawString(strText, New Font("宋体", 12, FontStyle.Regular), Brushes.Black, r1, sf)

            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 198
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 65
            r1.X = Pleft
            r1.Y = Ptopnow

            ev.Graphics.DrawString("成本" & vbCrLf & "总监", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75


            ev.Graphics.DrawRectangle(pen1, r1)


            Ptopnow = Ptopnow + 65

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            r1.Width = 75
            r1.Height = 65
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("总" & vbCrLf & "经" & vbCrLf & "理", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 65

            sf.Alignment = StringAlignment.Center

            r1.Width = 75
            r1.Height = 55
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("备" & vbCrLf & "注", New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ev.Graphics.DrawRectangle(pen1, r1)

            sf.Alignment = StringAlignment.Near

            r1.Width = Pwidth - Pleft - Pright - 75
            r1.X = Pleft + 75
            ' Unlike the stored-record form, this one fills the remarks row with the supplied
            ' text.
            ev.Graphics.DrawString(_beizhu, New Font("宋体", 11, FontStyle.Regular), Brushes.Black, r1, sf)
            ' The border goes over the remarks text, in the same 55-high cell as the label beside
            ' it.
            ev.Graphics.DrawRectangle(pen1, r1)

            Ptopnow = Ptopnow + 55

            sf.Alignment = StringAlignment.Near
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 30
            r1.X = Pleft
            r1.Y = Ptopnow
            ev.Graphics.DrawString("  第一联财务入账， 第二联财务留存， 第三联开发中心备查 ", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, r1, sf)
            Ptopnow = Ptopnow + 30

            sf.Alignment = StringAlignment.Far
            r1.Width = Pwidth - Pleft - Pright
            r1.Height = 20
            r1.X = Pleft
            r1.Y = Pheigh - Pbottom
            ' The credit line is again pinned to the bottom margin, below the note line drawn at
            ' Ptopnow.
            ev.Graphics.DrawString("by: 阳光·工程成本与造价管理系统 Email:author@mail.example;QQ:10000000", New Font("宋体", 8, FontStyle.Regular), Brushes.Black, r1, sf)

        Catch ex As Exception

            MsgBox(ex.ToString, , "温馨提示")

        End Try

    End Sub

    ''' <summary>
    ''' Form values copied in by PrintZidingyiShenpibiao and read by its handler on every rendering.
    ''' They keep the last call's values until the next call assigns them again.
    ''' </summary>
    Dim _jiafang As String
    Dim _yifang As String
    Dim _pjid As String
    Dim _wkid As String
    Dim _hetongCode As String
    Dim _lianxiren As String
    Dim _shenpidanhao As String
    Dim _pikuandanhao As String
    Dim _fukuanleixing As String
    Dim _riqi As String
    Dim _HTzonge As String
    Dim _yijiesuan As Boolean
    Dim _jiesuanjine As String
    Dim _wangongchanzhi As String
    Dim _leijiyingfukuan As String
    Dim _leijiyifukuan As String
    Dim _bencipifukuan As String
    Dim _beizhu As String
    Dim _dijicipikuan As String

    ''' <summary>
    ''' Chooses between the barcode layout and the plain title layout in
    ''' PrintZidingyiShenpibiao_PrintPage.
    ''' </summary>
    Dim _WithErweima As Boolean
#End Region

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Nothing is held that needs releasing. The method only records that disposal has
        ' happened.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' The flag is set on every call, so after the first Dispose the If block is skipped.
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
    End Sub

    ''' <summary>
    ''' Starts False, and only Dispose(Boolean) sets it.
    ''' </summary>
    Private disposedValue As Boolean '要检测冗余调用
End Class
End Namespace
