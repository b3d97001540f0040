Imports AdvancedDataGridView
Imports MeldelixAddProject
Imports YGData
Imports YGSubs

''' <summary>
''' YGSub 经程序建立的 gApp 与 gUser,连到 PostgreSQL 上载入的表结构与测试插入的行
''' </summary>
Public Class YGSubTests
    Private gApp As YGAppSettingClass.YGAppSetting
    Private gUser As YGCoUserClass.YGCoUser
    Private data As MyData
    Private ygs As YGSub
    Private form As Form
    ''' <summary>
    ''' Four projects: A is top-level in company 7 with child B; C is in company 8 and flagged 群共享;
    ''' D is in company 8 without it.
    ''' </summary>
    Private pjA, pjB, pjC, pjD As Integer

    Private Function Insert(table As String, fields As String, ParamArray values() As Object) As Integer
        Return Ui.Insert(data, table, fields, values)
    End Function

    <OneTimeSetUp>
    Public Sub LoadSchemaAndRows()
        gApp = ygslgjMain.AppSetting()
        data = FreshDatabase()
        ' Darea 120 and Jarea 80 come back as the tag "120.00 80.00 7", and 展开节点 1 leaves the node
        ' expanded.
        pjA = Insert("project", "pid,coid,name,imgid,展开节点,Layer,No,指定部门,Darea,Jarea", 0, 7, "一标段", 1, 1, 1, 1, "3", 120, 80)
        ' isclear 1 gives this node image index 2 in ProjectTrees.
        pjB = Insert("project", "pid,coid,name,isclear,是工程,移交物业,Layer,No,指定部门", pjA, 7, "一号楼", 1, 1, 1, 2, 1, "3")
        pjC = Insert("project", "pid,coid,name,imgid,群共享,是工程,Layer,No", 0, 8, "二公司项目", 4, 1, 1, 1, 2)
        pjD = Insert("project", "pid,coid,name,Layer,No", 0, 8, "不共享", 1, 3)
        ' The user belongs to companies "7,8", has closeqx 0, has A and B in pjidsme and A, B and
        ' C in pjidsall.
        Dim userId = Insert("userx", "text,Lid,coid,cotext,coids,closeqx,pjidsme,pjidsall", "张三", 3, 7, "一公司", "7,8", 0, pjA & "," & pjB, pjA & "," & pjB & "," & pjC)
        ' The right's text contains a single quote, and IsQX must still find it.
        Insert("userPW", "userid,PWID", userId, Insert("pw", "text", "打印'表"))
        gUser = SignInUser(gApp, userId)
        ' One YGSub built from the program's gApp and the signed-in user serves every test.
        ygs = New YGSub(gApp, gUser)
    End Sub

    <SetUp>
    Public Sub ShowForm()
        ' Each test gets a new visible form to host its controls through Add; it is disposed after
        ' the test.
        form = New Form
        form.Show()
    End Sub

    <TearDown>
    Public Sub CloseForm()
        form.Dispose()
    End Sub

    Private Function Add(Of T As Control)(c As T) As T
        form.Controls.Add(c)
        Return c
    End Function

    ''' <summary>
    ''' Renders a tree as "parent(child,child),next" recursively, for example "一标段(一号楼)".
    ''' </summary>
    Private Shared Function Texts(nodes As TreeNodeCollection) As String
        Return String.Join(",", nodes.Cast(Of TreeNode).Select(Function(n) n.Text & If(n.Nodes.Count > 0, "(" & Texts(n.Nodes) & ")", "")))
    End Function

    <Test>
    Public Sub SignInFillsTheUser()
        ' Signs in again and checks the parsed fields: company 7, the list {7, 8} from "7,8", and
        ' closeqx 0 read as False.
        Dim gUser = SignInUser(gApp, Me.gUser.GUserID)
        Assert.That(gUser.GCoID, [Is].EqualTo(7))
        Assert.That(gUser.GCoIDs, [Is].EqualTo({7, 8}))
        Assert.That(gUser.GCoText, [Is].EqualTo("一公司"))
        Assert.That(gUser.GCoCloseQX, [Is].False)
    End Sub

    <Test>
    Public Sub ProjectTrees()
        Dim tree = Add(New TreeView)
        ' Only company 7 appears, with B nested under A.
        ygs.FillTreeBySQLofXM(tree)
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一标段(一号楼)"))
        Assert.That(tree.Nodes(0).Tag, [Is].EqualTo("120.00 80.00 7"))
        Assert.That(tree.Nodes(0).IsExpanded, [Is].True)
        Assert.That(tree.Nodes(0).Nodes(0).ImageIndex, [Is].EqualTo(2), "cleared project")
        ' With True as the third argument only 一号楼 is left, the one company-7 row with 是工程 = 1.
        ygs.FillTreeBySQLofXM(tree, "", True)
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一号楼"))
        ' Runs twice to show that refilling replaces the nodes rather than appending; C, which is
        ' shared, joins while D does not.
        For Each time In {"first", "again"}
            ygs.FillTreeBySQLofXMandAll(tree)
            Assert.That(Texts(tree.Nodes), [Is].EqualTo("一标段(一号楼),二公司项目"), time)
        Next
        ' The byQX fills limit the tree to the user's pjidsme projects A and B.
        ygs.FillTreeBySQLofXMbyQX(tree, "", True)
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一标段(一号楼)"))
        ygs.FillTreeBySQLofXMbyQX(tree)
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一号楼"), "projects only")
        ygs.FillTreeBySQLofXMbyQXandALL(tree, "", True)
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一标段(一号楼),二公司项目"))
        ygs.FillTreeBySQLofXMofNode(tree)
        Assert.That(tree.Nodes(0).Tag, [Is].EqualTo("120.00 80.00"))
        ygs.FillTreeBySQLofXMbyBuMen(tree)
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一标段(一号楼)"))
        ' A query's imgid becomes the node's image index, so C shows image 4.
        ygs.FillTreeBySQL(tree, "select id, pid, name, imgid from project where coid = 8 order by id")
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("二公司项目,不共享"))
        Assert.That(tree.Nodes(0).ImageIndex, [Is].EqualTo(4))
        ' A query without an imgid column must still fill the tree without any message.
        Assert.That(Answering(Sub() ygs.FillTreeNoImg(tree, "select id, pid, name from project where coid = 7 order by id")), [Is].Empty)
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一标段(一号楼)"))
        ' Rows where isapply is true are drawn black and rows where it is false are drawn red, so
        ' C is black and D is red.
        Assert.That(Answering(Sub() ygs.FillTreeBySQLforColor(tree, "select id, pid, name, imgid, 是工程 = 1 as isapply from project where coid = 8 order by id")), [Is].Empty)
        Assert.That(tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.ForeColor), [Is].EqualTo({Color.Black, Color.Red}))
        ' The code column becomes the node's Tag, and isapply 'yes' with fangxiang 1 makes the
        ' node blue.
        ygs.FillTreeBySQLofTagID(tree, "select id, pid, name, imgid, 'C1' as code, 'yes' as isapply, 1 as fangxiang from project where id = " & pjA)
        Assert.That(tree.Nodes(0).Tag, [Is].EqualTo("C1"))
        Assert.That(tree.Nodes(0).ForeColor, [Is].EqualTo(Color.Blue))
        ygs.FillTreeByDatatable(tree, data.GetSqlDataByQuick("select id, pid, name, imgid from project where coid = 7 order by id"))
        Assert.That(Texts(tree.Nodes), [Is].EqualTo("一标段(一号楼)"))
        ' Without a name column the nodes show their ids.
        ygs.DtFillTree(tree, "select id, pid from project where coid = 7 order by id")
        Assert.That(Texts(tree.Nodes), [Is].EqualTo(pjA & "(" & pjB & ")"))
        ' An empty result leaves the tree with no nodes.
        ygs.FillTreeBySQLofXM(tree, "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid, 群共享 from project where id < 0")
        Assert.That(tree.Nodes.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub GridsAndCombos()
        Dim sql = "select name, Darea, 指定部门 from project where coid = 7 order by id"
        Dim g = Add(New DataGridView With {.ColumnCount = 2, .AllowUserToAddRows = False})
        ' Darea keeps its decimal value 120, and the second row is read-only.
        ygs.SqlFillGrid(sql, g, True)
        Assert.That(g.Rows.Count, [Is].EqualTo(2))
        Assert.That(g.Rows(0).Cells(1).Value, [Is].EqualTo(120D))
        Assert.That(g.Rows(1).ReadOnly, [Is].True)
        ' SqlAddToGrid appends after the existing rows, so 一号楼 lands at index 3; an empty result
        ' adds nothing.
        ygs.SqlAddToGrid(sql, g)
        Assert.That(g.Rows(3).Cells(0).Value, [Is].EqualTo("一号楼"))
        ygs.SqlAddToGrid(sql & " limit 0", g)
        Assert.That(g.Rows.Count, [Is].EqualTo(4))
        Dim dt = data.GetSqlDataByQuick(sql)
        ' DtFillGrid replaces the rows and shows the decimal as the text "120.00".
        ygs.DtFillGrid(dt, g)
        Assert.That(g.Rows(0).Cells(1).Value, [Is].EqualTo("120.00"))
        ygs.DtFillGrid2(dt, g)
        Assert.That(g.Rows(1).Cells(0).Value, [Is].EqualTo("一号楼"))
        Dim tg = Add(New TreeGridView With {.ColumnCount = 2})
        ' All four projects are loaded; root nodes are level 1, so B under A is at level 2, and
        ' the first cell holds the id.
        Assert.That(Answering(Sub() ygs.DtFillTreeGrid(data.GetSqlDataByQuick("select id, pid from project order by id"), tg)), [Is].Empty)
        Assert.That(tg.Rows.Count, [Is].EqualTo(4))
        Assert.That(tg.GetNodeForRow(1).Level, [Is].EqualTo(2))
        Assert.That(tg.GetNodeForRow(1).Cells(0).Value, [Is].EqualTo(pjB))
        Dim box = Add(New ComboBox)
        ' Each item joins the first column and the second with "-".
        ygs.SqlFillCombobox("select 指定部门, name from project where coid = 7 order by id", box)
        Assert.That(box.Items.Cast(Of String), [Is].EqualTo({"3-一标段", "3-一号楼"}))
        ' An invalid query leaves the grid empty.
        ygs.SqlFillGrid("select nothing from nowhere", g)
        Assert.That(g.Rows.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub DataCacheFollowsTheServerVersion()
        ' AppPath is moved to a new temporary folder with a bin subfolder, so no local cache file
        ' exists at the start.
        gApp.AppPath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(gApp.AppPath & "bin")
        ' With no version row the server version is -1; the first cache read creates the row at 0
        ' and returns Nothing.
        Assert.That(ygs.GetServerDataVersion(0), [Is].EqualTo(-1))
        Assert.That(ygs.GetLoalCacheDate(0), [Is].Null, "no version row: one is made at 0")
        Assert.That(ygs.GetServerDataVersion(0), [Is].EqualTo(0))
        Dim temporary = Insert("project", "coid,name", 7, "临时")
        ygs.UpdateServerDataVersion(0, 2)
        Assert.That(ygs.GetServerDataVersion(0), [Is].EqualTo(2))
        ' After the version is raised, the cache is reloaded from the server: 3 rows, including
        ' the temporary project.
        Assert.That(ygs.GetLoalCacheDate(0).Rows.Count, [Is].EqualTo(3))
        data.RunSQL("delete from project where id = " & temporary)
        Assert.That(ygs.GetLoalCacheDate(0).Rows.Count, [Is].EqualTo(3), "unchanged version: from the local file")
        ygs.UpdateServerDataVersion(0, 3)
        ' Raising the version again reloads from the server, so the deleted row is gone.
        Assert.That(ygs.GetLoalCacheDate(0).Rows.Count, [Is].EqualTo(2))
        Assert.That(ygs.GetLoalCacheDate(5), [Is].Null, "no query for that table")
    End Sub

    <Test>
    Public Sub ServerTimeAndRights()
        Assert.That(ygs.GetServerTime(), [Is].EqualTo(Now).Within(TimeSpan.FromMinutes(1)))
        Assert.That(ygs.IsQX("打印'表"), [Is].True)
        Assert.That(ygs.IsQX("删除"), [Is].False)
        Dim closed As New YGSub(gApp, New YGCoUserClass.YGCoUser With {.GCoCloseQX = True})
        Assert.That(closed.IsQX("删除"), [Is].True)
    End Sub

    <Test>
    Public Sub FilesAreUploadedOnceByTheirMd5()
        ' Rows a and b share one md5 and one real file; row c has a path that does not exist. A
        ' single message covers the failure, the file is stored once under its md5, a and b are
        ' marked √, and c keeps its path and turns red.
        Dim file1 = Path.GetTempFileName()
        File.WriteAllText(file1, "图纸")
        Dim md5 = New WelteTor.ShareSub().GetMD5(file1)
        Dim g = Add(New DataGridView With {.ColumnCount = 5, .AllowUserToAddRows = False})
        g.Rows.Add("a.dwg", "", md5, "", file1)
        g.Rows.Add("b.dwg", "", md5, "", file1)
        g.Rows.Add("c.dwg", "", "x", "", "no")
        For Each r As DataGridViewRow In g.Rows
            r.Cells(3).Tag = 6
        Next
        Assert.That(Answering(Sub() ygs.ShangChuanWenjian(g)), [Is].EqualTo({"红色文件未能成功上传,可能该文件已经被打开,请关闭该文件后再试."}))
        Assert.That(File.ReadAllText(Path.Combine(gApp.GFileStore, md5)), [Is].EqualTo("图纸"))
        Assert.That(g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(4).Value), [Is].EqualTo({"√", "√", "no"}))
        Assert.That(g.Rows(2).DefaultCellStyle.ForeColor, [Is].EqualTo(Color.Red))
        Assert.That(data.GetSqlDataByQuick("select md5 from fielsData").Rows.Count, [Is].EqualTo(1))
        ' 发送失败的文件,重试时照样发送;散列写不进表的,算作失败
        Dim file2 = Path.GetTempFileName()
        File.WriteAllText(file2, "变更")
        Dim md5b = New WelteTor.ShareSub().GetMD5(file2)
        g.Rows.Clear()
        g.Rows.Add("d.dwg", "", md5b, "", file2)
        g.Rows.Add("e.dwg", "", New String("f"c, 40), "", file2)
        For Each r As DataGridViewRow In g.Rows
            r.Cells(3).Tag = 6
        Next
        Dim store = gApp.GFileStore
        ' Pointing the store at a file makes every store attempt fail; after the store is
        ' restored, d succeeds and e still fails and keeps its path in cell 4. Each run gives
        ' exactly one message.
        gApp.GFileStore = file2
        Assert.That(Answering(Sub() ygs.ShangChuanWenjian(g)), [Is].EqualTo({"红色文件未能成功上传,可能该文件已经被打开,请关闭该文件后再试."}))
        gApp.GFileStore = store
        Assert.That(Answering(Sub() ygs.ShangChuanWenjian(g)), [Is].EqualTo({"红色文件未能成功上传,可能该文件已经被打开,请关闭该文件后再试."}))
        Assert.That(File.ReadAllText(Path.Combine(store, md5b)), [Is].EqualTo("变更"))
        Assert.That(g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(4).Value), [Is].EqualTo({"√", file2}))
        Dim files(,) As String = {{"a.dwg", md5, "6"}}
        ' The attachment is recorded under tbid 3 and fid 42 with the user's company 7; a Nothing
        ' array returns False.
        Assert.That(ygs.UpFuJian(3, 42, files), [Is].True)
        Assert.That(data.GetSqlDataByQuick("select filename, coid from fiels where tbid = 3 and fid = 42").Rows(0).ItemArray, [Is].EqualTo({"a.dwg", 7}))
        Assert.That(ygs.UpFuJian(3, 42, Nothing), [Is].False)
    End Sub

    <Test>
    Public Sub DialogsAndMonths()
        Dim typed = ""
        ' Cancelling returns the default "1"; confirming returns the typed "25", and the prompt
        ' shows the label passed in.
        Answering(Sub() typed = ygs.InputText("1", "编号"), Sub(d) DirectCast(d, TxtDialogOne).Cancel_Button.PerformClick())
        Assert.That(typed, [Is].EqualTo("1"), "cancelled")
        Answering(Sub() typed = ygs.InputText("1", "编号"),
                  Sub(d)
                      Dim dlg = DirectCast(d, TxtDialogOne)
                      Assert.That(dlg.lbl.Text, [Is].EqualTo("编号"))
                      dlg.tbxText.Text = "25"
                      dlg.OK_Button.PerformClick()
                  End Sub)
        Assert.That(typed, [Is].EqualTo("25"))
        Dim height = 0
        ' Non-numeric input gives a message and keeps 30; confirming without typing also keeps 30.
        Assert.That(Answering(Sub() height = ygs.SetPrintRowHeight(30),
                  Sub(d)
                      DirectCast(d, TxtDialogOne).tbxText.Text = "高"
                      DirectCast(d, TxtDialogOne).OK_Button.PerformClick()
                  End Sub), [Is].EqualTo({"必须输入数值,调整失败"}))
        Assert.That(height, [Is].EqualTo(30))
        Answering(Sub() height = ygs.SetPrintRowHeight(30), Sub(d) DirectCast(d, TxtDialogOne).OK_Button.PerformClick())
        Assert.That(height, [Is].EqualTo(30))
        ' The tip is added as a formTips owned by the given form, with the text as its label.
        ygs.WxTips(form, "已保存")
        Assert.That(form.OwnedForms.OfType(Of formTips).Single().Lbl.Text, [Is].EqualTo("已保存"))
        Assert.That(Answering(Sub() ygs.xMsgBox("断网")), [Is].EqualTo({"提交失败！原因：断网"}))
        Assert.That(Answering(Sub() ygs.iMsgBox("好")), [Is].EqualTo({"好"}))
        ' With myNow on the last day of a month, GetMonths(0, 1) gives that day and the previous
        ' month's last day, clamped to the shorter month; GetMonths(2, 1) returns Nothing.
        ygs.myNow = #3/31/2026#
        Assert.That(ygs.GetMonths(0, 1), [Is].EqualTo({#3/31/2026#, #2/28/2026#}))
        Assert.That(ygs.GetMonths(2, 1), [Is].Null)
    End Sub
End Class
