Imports System.Drawing.Printing
Imports FenbeVex
Imports MeldelixAddProject
Imports YGData
Imports YGSubs

''' <summary>
''' 每种打印表单经主窗口的菜单,以测试插入的记录画出
''' </summary>
Public Class PrintFormTests
    ''' <summary>
    ''' Database connection made once by FreshDatabase and shared by every test in the class; the
    ''' rows inserted here stay for all tests, including the contracts that
    ''' MoreThanSixContractsGetListPages adds.
    ''' </summary>
    Private data As MyData
    ''' <summary>
    ''' Main window shown once for the whole class; each test drives its forms menu, so the window
    ''' and the database it reads are shared state across tests.
    ''' </summary>
    Private main As ygslgjMain
    ''' <summary>
    ''' Maps each short key to the id of the row inserted under it, so later rows and the test cases
    ''' refer to rows by key; reusing a key overwrites the earlier id.
    ''' </summary>
    Private ids As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Records the new id under key before returning it, so a row that is used as a foreign key
    ''' must be inserted first, as "level" is before "user".
    ''' </summary>
    Private Function Insert(key As String, table As String, fields As String, ParamArray values() As Object) As Integer
        ids(key) = Ui.Insert(data, table, fields, values)
        Return ids(key)
    End Function

    ''' <summary>
    ''' Builds one linked record set for company 7: a user level, a user, two parties of type 1 and
    ''' 2, a project, a work item, and then one or more rows for each form the menu prints, each
    ''' pointing back through ids. The main window is opened on this data only at the end.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Records()
        data = FreshDatabase()
        Insert("level", "UserLevel", "text", "经理")
        Insert("user", "userx", "text,Lid,coid,cotext,coids", "张三", ids("level"), 7, "一公司", "7")
        Insert("jia", "danweiku", "coID,type,name,text,tel", 7, 1, "甲方地产", "赵六", "13700000000")
        Insert("yi", "danweiku", "coID,type,name,text,tel", 7, 2, "乙方建筑", "李四", "13800000000")
        Insert("pj", "project", "coid,name,甲方ID", 7, "阳光花园", ids("jia"))
        Insert("wk", "work", "coid,pjid,code,name,yfid,合同总额,立项金额,已结算,结算总额,完工产值,应付进度款,批款金额,付款总额,质保金,已竣工,竣工日期,保修终止期",
               7, ids("pj"), "W-01", "一号楼土建", ids("yi"), 1000000, 900000, 1, 980000, 800000, 600000, 500000, 450000, 30000, 1, "2026-06-30", "2028-06-30")
        ' One approver row for each of the types 0, 1 and 5, all at order 1 for the same user;
        ' ApproversArePaddedToTheCountAsked reads type 5 and expects only this user.
        For Each type In {0, 1, 5}
            Insert("spr", "审批人", "coid,type,次序,userid", 7, type, 1, ids("user"))
        Next
        Insert("lx", "工程立项", "pjID,coid,name,text,jine,jine2,指标", ids("pj"), 7, "立项名称甲", "立项说明乙", 500000, 480000, "指标内容丙")
        Insert("bx", "work保修管理记录", "wkid,userid,tag", ids("wk"), ids("user"), "保修记录一")
        Insert("ys", "工程验收", "wkid,是竣工,name,text,isOK", ids("wk"), 1, "竣工验收记录", "验收意见文字", 1)
        ' The fid points at the acceptance row "ys"; the 质量验收 case expects this opinion and the
        ' user's name on that form.
        Insert("qm", "签名", "tbid,fid,userid,意见,同意", 19, ids("ys"), ids("user"), "同意验收", 1)
        Insert("js", "jiesuanlist", "wkid,pjid,userid,text,jine,tag,tag2", ids("wk"), ids("pj"), ids("user"), "结算名称丁", 980000, "结算说明戊", "补充条款己")
        Insert("ht", "Contract", "jsID,type,code,name", ids("js"), 1, "HT-01", "主合同")
        ' The expected "占完工产值(87.5%)" in the 进度款申请表 case matches 累计审批额 700,000 over the work's
        ' 完工产值 800,000.
        Insert("jd", "wkjindu", "coid,wkid,pjid,wjine,jjine,yfjine,jyjine,累计审批额,申报金额,tag", 7, ids("wk"), ids("pj"), 100, 200, 300, 700000, 500000, 200000, "进度说明庚")
        Insert("pk", "工程款批款", "coid,jdid,wkid,jine", 7, ids("jd"), ids("wk"), 150000)
        Insert("kk", "零星扣款单", "code,text,yfid,jine,pjid,wkid,userid,tag", "KK-001", "扣款事由辛", ids("yi"), 1234.5, ids("pj"), ids("wk"), ids("user"), "扣款说明壬")
        Insert("qz", "签证申报", "htid,wkID,pjid,coID,yfID,userid,name,jine,原因,依据,备注,jine2,签证日期", ids("ht"), ids("wk"), ids("pj"), 7, ids("yi"), ids("user"), "签证名称癸", 8800, "设计变更", "施工图纸", "备注文字", 8000, "2026-05-01")
        Insert("splx", "sp流程类型", "type,name", 3, "付款审批流程")
        Insert("sp", "sp审批", "type,pjid,name,事项,结论描述,审批通过,jine2", 3, ids("pj"), "审批名称子", "事项说明丑", "结论寅", 1, 5000)
        Insert("spmx", "sp流程明细", "spid,审批人,次序,已审批,审批通过,tag", ids("sp"), ids("user"), 1, 1, 1, "同意卯")
        ' The 流程审批单 case still expects no messages, so the form has to print with this dangling
        ' approver.
        Insert("spmx2", "sp流程明细", "spid,审批人,次序", ids("sp"), 9999, 2) ' 审批人已不在 userx
        Insert("wx", "weixiumulu", "code,text,bjine,tag,yfid", "WX-01", "维修名称辰", 3000, "维修说明巳", ids("yi"))
        Insert("wxmx", "weixiu", "pid,fanghao,wenti", ids("wx"), "1-101", "卫生间漏水")
        Insert("wz", "weixiuZhifu", "wxid,jine,name,tag,crdate1,crdate2", ids("wx"), 2500, "支付名称午", "支付说明未", "2026-05-02", "2026-05-03")
        Insert("ts", "售后维修", "userid,手机号,姓名,地址,规格型号,投诉问题,已受理,受理日期,已核实,核实日期,核实结果,完结,完结日期", ids("user"), "13900000000", "王五", "一栋二单元", "A型窗", "门窗变形", 1, "2026-05-04", 1, "2026-05-05", "属实", 1, "2026-05-06")
        Insert("yusuan", "yusuanList", "pjid,text,jine,tag", ids("pj"), "预算名称申", 123456, "预算说明酉")
        Insert("tb", "wkToubiao", "name,jine,招标人,CoName", "投标项目戌", 654321, "招标单位亥", "投标公司")
        ' Drawn.Texts is what Previewed reads and clears later; Watch is called before any form
        ' exists.
        Drawn.Watch()
        File.Delete(PrintSetXml()) ' 程序首次启动时的页面设置
        main = New ygslgjMain
        main.Show()
    End Sub

    <OneTimeTearDown>
    Public Sub CloseMain()
        main.Dispose()
    End Sub

    ''' <summary>点菜单项,输入id</summary>
    Private Function PrintThroughMenu(item As String, id As Integer) As (Pages As PreviewPageInfo(), Texts As List(Of (Text As String, Box As RectangleF)), Messages As List(Of String))
        ' First throws when no dropdown item has exactly this text, so a renamed menu item fails
        ' the test here rather than printing nothing.
        Dim menu = main.tsbForms.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = item)
        Return Previewed(Sub() menu.PerformClick(), id)
    End Function

    ''' <summary>运行 action,答复其对话框(输入 id);所开的预览关闭前再画一次,返回预览的各页、画出的文字与弹出的消息</summary>
    Private Function Previewed(action As Action, Optional id As Integer = 0) As (Pages As PreviewPageInfo(), Texts As List(Of (Text As String, Box As RectangleF)), Messages As List(Of String))
        ' Starts empty, so a run that never opens a preview returns zero pages; the
        ' missing-settlement check relies on this.
        Dim pages As PreviewPageInfo() = {}
        Dim texts As New List(Of (Text As String, Box As RectangleF))
        Dim printed As New List(Of String)
        ' The callback handles the three windows a menu item can open: the id prompt, the preview
        ' window and the payment dialog.
        Dim messages = Answering(action,
            Sub(d)
                If TypeOf d Is TxtDialogOne Then
                    DirectCast(d, TxtDialogOne).tbxText.Text = id
                    DirectCast(d, TxtDialogOne).OK_Button.PerformClick()
                ElseIf TypeOf d Is MyPrinter Then
                    Dim doc = DirectCast(d, MyPrinter).PrintPreviewControl1.Document
                    ' With a PreviewPrintController, Print renders the pages into memory instead
                    ' of sending them to a printer, and GetPreviewPageInfo then returns one entry
                    ' per page.
                    Dim preview As New PreviewPrintController
                    doc.PrintController = preview
                    ' Cleared just before printing so the texts come only from this print run and
                    ' not from the preview control's own first render.
                    Drawn.Texts.Clear()
                    ' Printing may show message boxes of its own; the nested Answering is the
                    ' innermost level, so it answers them while the outer timer stays idle.
                    printed = Answering(Sub() doc.Print())
                    pages = preview.GetPreviewPageInfo()
                    texts = Drawn.Texts.ToList()
                    ' Closing the preview ends its modal loop, so the menu action can return.
                    d.Close()
                ElseIf TypeOf d Is YGPrintter.工程款支付审批表Dialog10 Then
                    ' The payment dialog is accepted with the values it already holds.
                    DirectCast(d, YGPrintter.工程款支付审批表Dialog10).OK_Button.PerformClick()
                End If
            End Sub)
        ' Messages raised while printing are appended after those raised by the menu action
        ' itself.
        messages.AddRange(printed)
        Return (pages, texts, messages)
    End Function

    ''' <summary>
    ''' Each case gives the menu text, the key of the record whose id is typed, and the strings that
    ''' must appear; for example 立项申请 expects jine 500000 as ￥500,000.00元 and in capitals as 伍拾万元整.
    ''' </summary>
    <TestCase("立项申请", "lx", "立项名称甲", "立项说明乙", "￥500,000.00元", "伍拾万元整", "480,000.00", "指标内容丙")>
    <TestCase("保修合格证明", "wk", "工程保修合格证明", "W-01", "一号楼土建", "阳光花园", "保修记录一")>
    <TestCase("保修管理报告", "wk", "工程保修管理报告", "W-01", "保修记录一")>
    <TestCase("竣工质量验收", "wk", "工程竣工质量验收表", "一号楼土建", "竣工验收记录")>
    <TestCase("质量验收", "ys", "工程质量验收表", "竣工验收记录", "验收意见文字", "同意验收", "张三")>
    <TestCase("结算审批表", "js", "工程结算审核结果审批表", "980,000.00", "玖拾捌万元整", "450,000.00", "30,000.00", "结算说明戊", "乙方建筑", "甲方地产")>
    <TestCase("结算审批表(内容)", "js", "工程结算内容列表附表", "HT-01", "主合同")>
    <TestCase("结算审批表(简表)", "js", "工程结算审核结果审批表", "980,000.00", "主合同", "结算说明戊")>
    <TestCase("结算书", "js", "建 设 工 程 结 算 书", "￥980,000", "补充条款己", "主合同")>
    <TestCase("进度款申请表", "jd", "(进度款)支付申请表", "￥200,000", "贰拾万元整", "进度说明庚", "占完工产值(87.5%)")>
    <TestCase("工程款支付审批表", "pk", "工程款支付审批表", "￥150,000元", "壹拾伍万元整", "乙方建筑")>
    <TestCase("资金计划", "wk", "资金计划报表", "1,000,000", "合同总额", "800,000", "完工产值", "600,000", "应付进度款", "500,000", "批款金额", "450,000", "付款总额")>
    <TestCase("扣款通知单", "kk", "KK-001", "1,234.50", "壹仟贰佰叁拾肆元伍角整", "扣款说明壬", "乙方建筑")>
    <TestCase("签证申请单", "qz", "工程签证申请单", "签证名称癸", "￥8,800.00元", "设计变更", "施工图纸", "HT-01   主合同")>
    <TestCase("签证审批单", "qz", "工程签证审批单", "签证名称癸", "设计变更")>
    <TestCase("流程审批单", "sp", "审批名称子", "￥5,000.00元", "事项说明丑", "付款审批流程", "同意卯", "经理", "结论寅", " 审批通过")>
    <TestCase("维修申请表", "wx", "物业维修申请审批表", "维修名称辰", "1-101:卫生间漏水", "3,000.00", "叁仟元整")>
    <TestCase("维修支付申请表", "wz", "维修款支付申请审批表", "支付名称午", "维修名称辰")>
    <TestCase("保修申请表", "ts", "保修申请表", "王五", "门窗变形", "13900000000")>
    <TestCase("投诉处置表", "ts", "客户投诉处置表", "王五", "已受理:是", "已核实:是", "核实内容:属实", "已办结:是")>
    <TestCase("预算书封面", "yusuan", "工程预算书", "预算名称申", "123,456(大写:壹拾贰万叁仟肆佰伍拾陆元整)")>
    <TestCase("报价书封面", "tb", "工程报价书", "投标项目戌", "招标单位亥", "654,321")>
    Public Sub MenuItemDrawsTheRecord(item As String, key As String, ParamArray expected() As String)
        Dim r = PrintThroughMenu(item, ids(key))
        ' Every form must print without any message box and on exactly one page.
        Assert.That(r.Messages, [Is].Empty)
        Assert.That(r.Pages.Length, [Is].EqualTo(1))
        ' The page is the rectangle from the origin with the preview page's physical size; each
        ' expected string must occur in at least one drawn text whose box starts inside it and has
        ' a width of zero or more.
        Dim page As New RectangleF(PointF.Empty, r.Pages(0).PhysicalSize)
        For Each want In expected
            Dim drawn = r.Texts.Where(Function(t) t.Text.Contains(want)).ToList()
            Assert.That(drawn, [Is].Not.Empty, want)
            Assert.That(drawn.Any(Function(t) page.Contains(t.Box.Location) AndAlso t.Box.Width >= 0), [Is].True, $"{want} inside the page {page.Size}")
        Next
    End Sub

    <TestCase("报价书封面", "tb", "投标人（盖章）")>
    <TestCase("投诉处置表", "ts", "门窗变形")>
    Public Sub TextEndsAboveWhatFollows(item As String, key As String, text As String)
        Dim r = PrintThroughMenu(item, ids(key))
        ' Finds the first drawn text containing the string, then requires its box to end at or
        ' above the top of the text drawn right after it, so the two do not overlap.
        Dim i = r.Texts.FindIndex(Function(t) t.Text.Contains(text))
        Assert.That(r.Texts(i).Box.Bottom, [Is].LessThanOrEqualTo(r.Texts(i + 1).Box.Top), r.Texts(i + 1).Text)
    End Sub

    <Test>
    Public Sub OneObjectPrintsEachFormAlone()
        ' A single YGPrintBaoxiuqi object prints two forms in turn; the second preview must hold
        ' only the second form's title, so nothing from the first run may carry over.
        Dim baoxiu As New YGPrintter.YGPrint.YGPrintBaoxiuqi(main.gApp, main.gUser) With {.PrintSet = PrintModule.pA4sx}
        ' The result of the first print is discarded; it only runs to leave whatever state it
        ' leaves on the object.
        Previewed(Sub() baoxiu.PrintBaoxiuHegeshu(ids("wk")))
        Dim texts = Previewed(Sub() baoxiu.PrintBaoxiuGuanliBaogao(ids("wk"))).Texts.Select(Function(t) t.Text)
        Assert.That(texts, Has.Some.Contains("工程保修管理报告"))
        Assert.That(texts, Has.None.Contains("工程保修合格证明"))
    End Sub

    <Test>
    Public Sub MoreThanSixContractsGetListPages()
        ' A separate settlement with seven contracts coded HT-61 to HT-67; with seven, the simple
        ' form spills onto a second page and the seventh code is drawn.
        Dim js = Insert("js7", "jiesuanlist", "wkid,pjid,userid,text,jine", ids("wk"), ids("pj"), ids("user"), "七合同结算", 1)
        For i = 1 To 7
            Insert("ht" & i, "Contract", "jsID,type,code,name", js, 1, "HT-6" & i, "合同" & i)
        Next
        Dim r = PrintThroughMenu("结算审批表(简表)", js)
        Assert.That(r.Pages.Length, [Is].EqualTo(2))
        Assert.That(r.Texts.Select(Function(t) t.Text), Has.Some.Contains("HT-67"))
        ' Contracts 8 to 130 are added, giving 130 in all, coded HT-68 up to HT-6130.
        For i = 8 To 130
            Insert("ht" & i, "Contract", "jsID,type,code,name", js, 1, "HT-6" & i, "合同" & i)
        Next
        For Each item In {"结算审批表(内容)", "结算审批表(简表)", "结算书"}
            r = PrintThroughMenu(item, js)
            ' With 130 contracts the content form takes 5 pages and the other two forms take 6.
            Assert.That(r.Pages.Length, [Is].EqualTo(If(item = "结算审批表(内容)", 5, 6)), item)
            Dim lists = r.Texts.Where(Function(t) t.Text.StartsWith("本结算包含")).ToList()
            ' Each code is searched with its parentheses, so "(HT-61)" is not matched by
            ' "(HT-610)"; every one of the 130 must appear in some list text that starts with
            ' 本结算包含.
            Assert.That(Enumerable.Range(1, 130).Where(Function(i) Not lists.Any(Function(l) l.Text.Contains("(HT-6" & i & ")"))), [Is].Empty, item)
            Assert.That(lists.Last().Text, Does.EndWith("（以下无结算内容）"), item)
            ' Each list text is measured in 12 pt 宋体 on a 1×1 bitmap whose units are hundredths of
            ' an inch, wrapped at the box width truncated to an integer; the measured height must
            ' fit within the box, so no line is cut off.
            Using g = Graphics.FromImage(New Bitmap(1, 1)), font As New Font("宋体", 12)
                g.PageUnit = GraphicsUnit.Inch
                g.PageScale = 0.01
                For Each list In lists
                    Assert.That(g.MeasureString(list.Text, font, CInt(list.Box.Width)).Height, [Is].LessThanOrEqualTo(list.Box.Height), item & " fits its box")
                Next
            End Using
        Next
        ' Id -1 matches no settlement: no preview opens and no message appears.
        Dim missing = PrintThroughMenu("结算审批表", -1)
        Assert.That(missing.Pages, [Is].Empty, "no such settlement: no preview and no message")
        Assert.That(missing.Messages, [Is].Empty)
    End Sub

    <Test>
    Public Sub ApproversArePaddedToTheCountAsked()
        ' Type 5 has one approver, so asking for six names gives 张三 followed by five empty
        ' strings; type 9 has no approvers, so asking for two gives two empty strings.
        Dim names = SMprint.读取审批人(5, 6, main.gApp, main.gUser)
        Assert.That(names, [Is].EqualTo({"张三", "", "", "", "", ""}))
        Assert.That(SMprint.读取审批人(9, 2, main.gApp, main.gUser), [Is].EqualTo({"", ""}))
    End Sub

    <Test>
    Public Sub PaymentDialogChecksEveryAmount()
        ' The dialog is shown on its own: a non-numeric amount yields exactly one message, and
        ' after setting "0" the same OK click sets DialogResult to OK.
        Using dlg As New YGPrintter.工程款支付审批表Dialog10
            dlg.Show()
            dlg.tbxLeijiYifukuan.Text = "已付"
            Assert.That(Answering(Sub() dlg.OK_Button.PerformClick()), [Is].EqualTo({"已付款金额必须为数值"}))
            dlg.tbxLeijiYifukuan.Text = "0"
            dlg.OK_Button.PerformClick()
            Assert.That(dlg.DialogResult, [Is].EqualTo(DialogResult.OK))
        End Using
    End Sub

    <Test>
    Public Sub StartOrderAndOwnFormsPrint()
        Dim asked As New List(Of String)
        Dim texts As New List(Of String)
        ' 开工令 asks four prompts, each answered with its label text plus "X"; the expected order is
        ' 乙方, 开工令内容, 编号, 甲方, and the answer to the second prompt must reach the printed page.
        Answering(Sub() main.tsbForms.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "开工令").PerformClick(),
            Sub(d)
                If TypeOf d Is TxtDialogOne Then
                    Dim ask = DirectCast(d, TxtDialogOne)
                    asked.Add(ask.lbl.Text)
                    ask.tbxText.Text = ask.lbl.Text & "X"
                    ask.OK_Button.PerformClick()
                ElseIf TypeOf d Is MyPrinter Then
                    Dim doc = DirectCast(d, MyPrinter).PrintPreviewControl1.Document
                    Drawn.Texts.Clear()
                    doc.PrintController = New PreviewPrintController
                    doc.Print()
                    texts = Drawn.Texts.Select(Function(t) t.Text).ToList()
                    d.Close()
                End If
            End Sub)
        Assert.That(asked, [Is].EqualTo({"乙方", "开工令内容", "编号", "甲方"}))
        Assert.That(texts, Has.Some.Contains("开工令内容X"))
        ' Opened without an answer callback, this form stays open after the click; Single fails if
        ' none or more than one such form is open.
        Answering(Sub() main.tsbForms.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "自定义工程款支付审批表").PerformClick())
        Dim own = Application.OpenForms.OfType(Of YGPrintter.打印自定义工程款支付审批表).Single()
        ' All six amount boxes get "1" and the number box gets eleven digits, which must print as
        ' 审核单据号:12345678901 with no message.
        For Each box In {own.tbxHTJine, own.tbxBenCiPikuan, own.tbxWanGongChanzhi, own.tbxLeijiYingfuKuan, own.tbxLeijiYifukuan, own.tbxPikuanCode}
            box.Text = "1"
        Next
        own.tbxshenpidanCode.Text = "12345678901"
        Dim r = Previewed(Sub() own.Button1.PerformClick())
        Assert.That(r.Messages, [Is].Empty)
        Assert.That(r.Texts.Select(Function(t) t.Text), Has.Some.Contains("审核单据号:12345678901"))
        ' Closed here because it was opened outside Previewed, which only closes preview windows.
        own.Close()
    End Sub
End Class
