' Fills WinForms tree views, grids and combo boxes from SQL query results or DataTables, and adds
' helpers for data versions, signatures, permissions, file uploads and small dialogs. Every tree
' filler follows one pattern: it clears the control, walks the rows in order, keys each node as
' "n" plus the row's id, and hangs it under the node keyed "n" plus the parent id, or at the root
' when there is no such node. Server access goes through YGData.MyData, built from the shared app
' settings. Queries are scoped by the current company and user held in the YGCoUser passed to the
' constructor. GetLoalCacheDate combines GetServerDataVersion with a local cache, so a table is
' read from the server only when the server's version number is ahead of the local one.
Imports System.Drawing
Imports System.Windows.Forms
Imports YGData.MyData
Imports YGCoUserClass
Imports YGAppSettingClass
Imports YGFiles.Ygfile
Imports AdvancedDataGridView

''' <summary>
''' Instance helper that a form builds with the app settings and the logged-in user. Most members
''' read gUser for the company id, the user id and the permission lists.
''' </summary>
Public Class YGSub
    ''' <summary>
    ''' Set once, when the instance is built, by the property initializer. GetMonths counts back
    ''' from this moment, not from the time of each call.
    ''' </summary>
    Public Property myNow As Date = Now

    Private gApp As YGAppSetting
    Private gUser As YGCoUser
    ''' <summary>
    ''' Supplies FindNode, SetGridColumnsWidth and FileIsReady to the methods below. This single
    ''' instance is shared by all of them.
    ''' </summary>
    Private ygSSub As WelteTor.ShareSub = New WelteTor.ShareSub
    ''' <summary>
    ''' One data object kept for the life of the instance. The version, cache and upload methods use
    ''' it, while the fill methods create a fresh MyData for each query.
    ''' </summary>
    Private sqlData As YGData.MyData

    ''' <summary>
    ''' Both settings objects must be ready before construction, because sqlData is built from gApp
    ''' here and later queries read gUser's ids.
    ''' </summary>
    Sub New(_gApp As YGAppSetting, _gUser As YGCoUser)
        gApp = _gApp
        gUser = _gUser
        sqlData = New YGData.MyData(gApp)
    End Sub

    '根据SQL语句,填充Treeview
    Public Sub FillTreeBySQL(ByVal iTreeView As TreeView, ByVal SQL As String, Optional NodeText As String = "name", Optional NodeImgID As String = "imgID")
        ' Builds a tree from any query that returns ID, PID, an image-index column and a text
        ' column. The names of the last two are passed in. Rows must come with each parent before
        ' its children; a child whose parent has not yet been added is put at the root. Any
        ' exception stops the fill without a message, and the nodes added so far are kept.
        Try
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String
            Dim dt As DataTable

            nodeLabel = ""
            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            ' The query runs on a new MyData rather than on sqlData. The result table is local and
            ' is dropped after the loop.
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            iRows = dt.Rows.Count

            ' Clearing first keeps node keys unique, so a second call rebuilds the tree instead of
            ' adding to it.
            iTreeView.Nodes.Clear()

            Dim iRow As DataRow
            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                nodeLabel = Trim(iRow(NodeText))
                ' Example: rows (ID 1, PID 0) then (ID 5, PID 1). When no node keyed "n0" exists,
                ' row 1 becomes a root keyed "n1". Row 5 then finds "n1" and is added beneath it
                ' as "n5".
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("PID"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("ID"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("ID"), nodeLabel)
                End If
                ' The same index is used for the normal and the selected image, so the icon does
                ' not change when the node is clicked.
                node.ImageIndex = iRow(NodeImgID)
                node.SelectedImageIndex = iRow(NodeImgID)
            Next i1
        Catch ex As Exception
        End Try

    End Sub

    '根据SQL语句,填充Treeview
    Public Sub FillTreeBySQLofTagID(ByVal iTreeView As TreeView, ByVal SQL As String, Optional NodeText As String = "name", Optional NodeImgID As String = "imgID")
        ' Same tree build as FillTreeBySQL. The query must also return code, isapply and
        ' fangxiang, because each node records them. Errors are shown in a message box here rather
        ' than dropped.
        Try
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String

            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            Dim dt As DataTable
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            iRows = dt.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow
            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                nodeLabel = Trim(iRow(NodeText))
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("PID"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("ID"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("ID"), nodeLabel)
                End If
                ' The node keeps code in Tag and isapply as its tooltip text, so a handler can
                ' read both from the node without another query.
                node.Tag = iRow("code")
                node.ToolTipText = iRow("isapply")
                node.ImageIndex = iRow(NodeImgID)
                node.SelectedImageIndex = iRow(NodeImgID)
                ' fangxiang is read as a Boolean: true draws the node blue, false draws it green.
                If iRow("fangxiang") Then
                    node.ForeColor = Color.Blue
                Else
                    node.ForeColor = Color.Green
                End If
            Next i1
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

    '根据SQL语句(从服务器上取数),填充Treeview,按照就绪未就绪区分颜色——用于申请书目录使用
    Public Sub FillTreeBySQLforColor(ByVal iTreeView As TreeView, ByVal SQL As String, Optional NodeText As String = "name", Optional NodeImgID As String = "imgID")
        ' isapply true draws the node black, false red.
        Try
            ' Same parent-first build as the other fillers, with a colour taken from isapply.
            ' Unlike FillTreeBySQLofTagID, no Tag or tooltip is set.
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String

            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            Dim dt As DataTable
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            iRows = dt.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow
            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                nodeLabel = Trim(iRow(NodeText))
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("PID"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("ID"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("ID"), nodeLabel)
                End If

                If iRow("isapply") Then
                    node.ForeColor = Color.Black
                Else
                    node.ForeColor = Color.Red
                End If

                node.ImageIndex = iRow(NodeImgID)
                node.SelectedImageIndex = iRow(NodeImgID)
            Next i1
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

    '更新服务器端数据表的版本号
    Public Sub UpdateServerDataVersion(TableID As Integer, Version As Integer)
        ' This only updates an existing row for this company and table. When no row exists,
        ' nothing changes. GetLoalCacheDate creates the row when it finds none, so it must have
        ' run once for this table first.
        Try
            sqlData.RunSQL("update ServerDateVersion set version = " & Version & " where coid = " & gUser.GCoID & " and TableID = " & TableID)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")

        End Try
    End Sub

    '读取服务器端数据表的版本号
    Public Function GetServerDataVersion(TableID As Integer) As Integer
        ' Reads the version row for the current company and this table id. Only the first column
        ' of the first row is returned.
        Dim dt As DataTable = sqlData.GetSqlDataByQuick("select version from ServerDateVersion where coid = " & gUser.GCoID & " and TableID = " & TableID)
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)(0)
        Else
            ' -1 means no version row exists. GetLoalCacheDate checks for this value and then
            ' creates the row.
            Return -1
        End If
    End Function

    '根据服务器端和本地端的数据版本号,有选择的读取本地,服务器端的数据表
    Public Function GetLoalCacheDate(TableID As Integer) As DataTable
        ' Returns a DataTable for TableID, taken either from the server or from the local cache
        ' under gApp.AppPath. The choice is made by comparing the two version numbers.
        Dim intS As Integer = GetServerDataVersion(TableID)
        Dim intL As Integer
        Dim iLocalCache As LocalCacheDateVersion.LocalCache
        Dim iDt As DataTable

        '数据库 没有版本记录,强制为0
        If intS < 0 Then
            Try
                ' Inserts a coid/TableID row so that later reads find it, and then treats the
                ' server version as 0. If the insert throws, intS stays at -1 and the comparison
                ' below goes to the cache branch.
                sqlData.DataToSQLForID(New String() {gUser.GCoID, TableID}, New String() {"coid", "TableID"}, "ServerDateVersion")
                intS = 0
            Catch ex As Exception

            End Try
        End If

        ' The local cache object stores one version number and one saved table per TableID.
        iLocalCache = New LocalCacheDateVersion.LocalCache(gApp.AppPath)
        intL = iLocalCache.GetLocalCacheDateVersionValue(TableID)

        iDt = New DataTable(TableID)
        ' Example: server version 3 and local version 2 means the table is fetched again and both
        ' are saved as version 3. Local version 3 or higher means the saved copy is read instead.
        If intL < intS Then
            '比较本地版本小于服务器版本,更新本地缓存

            '更新SQL语句
            Dim sql As String = ""
            ' Only TableID 0 (project) and 1 (work) have a query. For every other id sql stays
            ' empty, so a stale cache returns Nothing and the local version is not moved forward.
            Select Case TableID
                Case 0 '项目_工程
                    sql = "select * from project where coid = " & gUser.GCoID
                Case 1 '工作
                    sql = "select * from work where coid = " & gUser.GCoID
                Case 2 '目录

                Case 3 '目录管理

                Case 4 '申请书

                Case 5 '申请书纸张

                Case 6 '合同

                Case 7 '合同明细

                Case 8 '印章

                Case 9 '印章管理 

                Case 10 '项目成员

                Case 11 '对账单

                Case 12 '服务器端缓存表

                Case 13 '客户

                Case 14 '供应商

                Case 15 '操作记录

                Case 16 '供应商_项目_目录

                Case 17 '供应商_项目_目录_文件

                Case 18 '客户_项目_目录

                Case 19 '客户_项目_目录_文件 

                Case 20 '供应商管理_资质

                Case 21 '供应商管理_资质文件

                Case 22 '供应商管理_合格

                Case 23 '供应商管理_合格文件

                Case 24 '供应商情况调查

                Case 25 '供应商_付款 

                Case 26 '卡片管理

                Case 27 '卡片管理文件

                Case 28 '周计划

                Case 29 '周计划文件

                Case 30 '用户数据表

            End Select
            ' When no query is defined, neither the cache version nor the cached data is written,
            ' so the next call reaches this same branch again.
            If sql = "" Then
                iDt = Nothing
            Else
                iDt = sqlData.GetSqlDataByQuick(sql)
                ' 缓存文件以TableID为表名,读回时才对得上
                iDt.TableName = TableID
                ' The version is written with the server's number before the table is saved, so
                ' both describe the same fetch.
                iLocalCache.SaveLocalCacheDateVersionValue(TableID, intS)
                iLocalCache.SaveLocalCacheDate(TableID, iDt)
            End If
        Else

            ' Taken when the local version is equal to or newer than the server's, including the
            ' case where the server row could not be created.
            iDt = iLocalCache.ReadLocalCacheDate(TableID)
        End If

        Return iDt

    End Function


    '根据SQL语句填充树形目录
    Public Sub FillTreeBySQLofXM(ByVal iTreeView As TreeView, Optional SQL As String = "", Optional 已移交物业 As Boolean = False)
        ' Builds the project tree for the current company. An empty SQL selects the default query;
        ' with 已移交物业 the query keeps only projects that have been handed over. The rows are
        ' ordered by Layer and then No, and parents must come before children for the node lookup
        ' to succeed.
        Try
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String

            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            ' A caller's own SQL must return the same columns, because the loop reads 群共享,
            ' isclear, imgid, Darea, Jarea, coid and 展开节点 by name.
            If SQL = "" Then
                If 已移交物业 Then
                    SQL = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid, 群共享 from project where coid = " & gUser.GCoID & " and 移交物业 = 1 ORDER BY Layer, No"
                Else
                    SQL = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid, 群共享 from project where coid = " & gUser.GCoID & " ORDER BY Layer, No"
                End If
            End If
            Dim dt As DataTable
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            ' A missing result table ends the method before the tree is cleared, so the old nodes
            ' stay on screen.
            If dt Is Nothing Then Exit Sub
            iRows = dt.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow

            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                ' Shared projects get the "(已共享)" prefix in front of the trimmed name.
                If iRow("群共享") Then
                    nodeLabel = "(已共享)" & Trim(iRow("name"))
                Else
                    nodeLabel = Trim(iRow("name"))
                End If
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("pid"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("id"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("id"), nodeLabel)
                End If

                ' isclear overrides the row's own image and forces image index 2 for both states.
                If iRow("isclear") Then
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                Else
                    node.ImageIndex = iRow("imgid")
                    node.SelectedImageIndex = iRow("imgid")
                End If
                ' Tag holds Darea, Jarea and coid joined by single spaces, for example "120 80 7".
                node.Tag = iRow("Darea") & " " & iRow("Jarea") & " " & iRow("coid")
            Next i1

            ' Expand and collapse are applied in a second pass, after every node exists. A node
            ' expanded in the first pass would not yet have the children that are added to it
            ' later.
            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                If iRow("展开节点") Then
                    ygSSub.FindNode(iTreeView, "n" & iRow("id")).Expand()
                Else
                    ygSSub.FindNode(iTreeView, "n" & iRow("id")).Collapse()
                End If
            Next i1
            ' Scrolls the tree back to its first root after the expand and collapse pass.
            If iTreeView.Nodes.Count > 0 Then
                iTreeView.TopNode = iTreeView.Nodes(0)
            End If
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

    '根据SQL语句填充树形目录
    Public Sub FillTreeBySQLofXMandAll(ByVal iTreeView As TreeView, Optional SQL As String = "", Optional 已移交物业 As Boolean = False)
        ' Same build as FillTreeBySQLofXM, but the default query can include shared projects from
        ' the user's other companies. Names get no shared prefix here, and the 已移交物业 flag is not
        ' used in building the query.
        Try
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String

            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            If SQL = "" Then
                ' All of the current company's projects are shown; other companies' projects
                ' appear only when 群共享 = 1. With one company there is nothing shared to add. The
                ' current company is left out of a copy of GCoIDs, so it appears only in the first
                ' condition and the user's own list stays as it is.
                If gUser.GCoIDs.Count > 1 Then
                    Dim others = gUser.GCoIDs.ToList()
                    For i1 = 0 To gUser.GCoIDs.Count - 1
                        If gUser.GCoIDs(i1) = gUser.GCoID Then
                            ' The index found in GCoIDs is also valid in the copy, because the
                            ' copy keeps the same order. Only the first match is removed.
                            others.RemoveAt(i1)
                            Exit For
                        End If
                    Next

                    ' Example: GCoIDs {3, 7, 9} with GCoID 7 gives others {3, 9}. The filter is
                    ' then "coid = 7 or (coid in (3,9) and 群共享 = 1)".
                    SQL = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid, 群共享 from project where coid = " & gUser.GCoID & " or (coid in (" & String.Join(",", others) & ") and 群共享 = 1) ORDER BY Layer, No"
                Else
                    SQL = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid, 群共享 from project where coid = " & gUser.GCoID & " ORDER BY Layer, No"
                End If
            End If
            Dim dt As DataTable
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            If dt Is Nothing Then Exit Sub
            iRows = dt.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow

            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                nodeLabel = Trim(iRow("name"))

                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("pid"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("id"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("id"), nodeLabel)
                End If

                If iRow("isclear") Then
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                Else
                    node.ImageIndex = iRow("imgid")
                    node.SelectedImageIndex = iRow("imgid")
                End If
                ' Tag again carries coid, so a handler can tell which company a shared project
                ' belongs to.
                node.Tag = iRow("Darea") & " " & iRow("Jarea") & " " & iRow("coid")

            Next i1

            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                If iRow("展开节点") Then
                    ygSSub.FindNode(iTreeView, "n" & iRow("id")).Expand()
                Else
                    ygSSub.FindNode(iTreeView, "n" & iRow("id")).Collapse()
                End If
            Next i1
            If iTreeView.Nodes.Count > 0 Then
                iTreeView.TopNode = iTreeView.Nodes(0)
            End If
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

    '根据权限,读取项目目录
    Public Sub FillTreeBySQLofXMbyQX(ByVal iTreeView As TreeView, Optional ByVal sql As String = "",
                                     Optional ByVal AllShow As Boolean = False,
                                     Optional 移交物业 As Boolean = False)
        ' Builds the project tree with the visible set chosen by permission. The tree is cleared
        ' first, so a failed or empty query leaves it empty.
        Try
            iTreeView.Nodes.Clear()

            ' Three switches choose among eight default queries. AllShow false keeps only rows
            ' with 是工程 = 1. GCoCloseQX true shows the whole company by coid, otherwise only the
            ' ids in GUserPjidsMe. 移交物业 adds the handed-over filter.
            If sql = "" Then
                If AllShow Then
                    If gUser.GCoCloseQX Then
                        If 移交物业 Then
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where coid = " & gUser.GCoID & _
                                " and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where coid = " & gUser.GCoID & _
                                " ORDER BY Layer,No"
                        End If
                    Else
                        If 移交物业 Then
                            ' GUserPjidsMe is put into the IN list exactly as it is held, so it
                            ' must already be a comma-separated id list.
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where id in (" & gUser.GUserPjidsMe & _
                                ") and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where id in (" & gUser.GUserPjidsMe & _
                                ") ORDER BY Layer,No"
                        End If
                    End If
                Else
                    If gUser.GCoCloseQX Then
                        If 移交物业 Then
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where 是工程 = 1 and coid = " & gUser.GCoID & _
                                " and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where 是工程 = 1 and coid = " & gUser.GCoID & _
                                " ORDER BY Layer,No"
                        End If
                    Else
                        If 移交物业 Then
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where 是工程 = 1 and id in (" & gUser.GUserPjidsMe & _
                                ") and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点 from project where 是工程 = 1 and id in (" & gUser.GUserPjidsMe & _
                                ") ORDER BY Layer,No"
                        End If
                    End If
                End If
            End If
            Dim dt As DataTable

            Dim node As TreeNode
            Dim pNode As TreeNode

            dt = New YGData.MyData(gApp).GetSqlDataByQuick(sql)
            If dt Is Nothing Then Exit Sub

            ' pID holds this row's own node key, "n" plus id, even though its name suggests the
            ' parent.
            Dim pID As String = ""
            For i1 As Integer = 0 To dt.Rows.Count - 1
                pNode = ygSSub.FindNode(iTreeView, "n" & dt.Rows(i1)("pid"))
                pID = "n" & dt.Rows(i1)("id")
                If pNode Is Nothing Then
                    ' The name is used without trimming, unlike in the other project fillers. No
                    ' Tag is set, so Darea and Jarea are fetched but not stored on the node.
                    node = iTreeView.Nodes.Add(pID, dt.Rows(i1)("name"))
                Else
                    node = pNode.Nodes.Add(pID, dt.Rows(i1)("name"))
                End If

                If dt.Rows(i1)("isclear") Then
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                Else
                    node.ImageIndex = dt.Rows(i1)("imgid")
                    node.SelectedImageIndex = dt.Rows(i1)("imgid")
                End If

                pNode = Nothing

            Next
            ' The expand and collapse pass runs after the build, as in FillTreeBySQLofXM, so every
            ' key being looked up already exists.
            For i1 As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i1)("展开节点") Then
                    ygSSub.FindNode(iTreeView, "n" & dt.Rows(i1)("id")).Expand()
                Else
                    ygSSub.FindNode(iTreeView, "n" & dt.Rows(i1)("id")).Collapse()
                End If
            Next


            If iTreeView.Nodes.Count > 0 Then
                iTreeView.TopNode = iTreeView.Nodes(0)
            End If
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub
    '根据权限,读取项目目录
    Public Sub FillTreeBySQLofXMbyQXandALL(ByVal iTreeView As TreeView, Optional ByVal sql As String = "",
                                     Optional ByVal AllShow As Boolean = False,
                                 Optional 移交物业 As Boolean = False, Optional ByVal CoCloseQX As Boolean = False)
        ' Same as FillTreeBySQLofXMbyQX, with two differences. The permission switch comes from
        ' the CoCloseQX argument instead of gUser.GCoCloseQX, and the id list comes from
        ' GUserPjidsAll instead of GUserPjidsMe.
        Try
            iTreeView.Nodes.Clear()

            If sql = "" Then
                If AllShow Then
                    ' The default is False, so a caller that omits CoCloseQX gets the id-list
                    ' queries even when the company switch is on.
                    If CoCloseQX Then
                        If 移交物业 Then
                            ' coid is selected, but the loop below never reads it and sets no Tag.
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where coid = " & gUser.GCoID & _
                                " and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where coid = " & gUser.GCoID & _
                                " ORDER BY Layer,No"
                        End If
                    Else
                        If 移交物业 Then
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where id in (" & gUser.GUserPjidsAll & _
                                ") and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where id in (" & gUser.GUserPjidsAll & _
                                ") ORDER BY Layer,No"
                        End If
                    End If
                Else
                    If CoCloseQX Then
                        If 移交物业 Then
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where 是工程 = 1 and coid = " & gUser.GCoID & _
                                " and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where 是工程 = 1 and coid = " & gUser.GCoID & _
                                " ORDER BY Layer,No"
                        End If
                    Else
                        If 移交物业 Then
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where 是工程 = 1 and id in (" & gUser.GUserPjidsAll & _
                                ") and 移交物业 = 1 ORDER BY Layer,No"
                        Else
                            sql = "select id, pid, name, isclear, imgid, Darea, Jarea, 展开节点, coid from project where 是工程 = 1 and id in (" & gUser.GUserPjidsAll & _
                                ") ORDER BY Layer,No"
                        End If
                    End If
                End If
            End If
            Dim dt As DataTable

            Dim node As TreeNode
            Dim pNode As TreeNode

            dt = New YGData.MyData(gApp).GetSqlDataByQuick(sql)
            If dt Is Nothing Then Exit Sub

            Dim pID As String = ""
            For i1 As Integer = 0 To dt.Rows.Count - 1
                pNode = ygSSub.FindNode(iTreeView, "n" & dt.Rows(i1)("pid"))
                pID = "n" & dt.Rows(i1)("id")
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add(pID, dt.Rows(i1)("name"))
                Else
                    node = pNode.Nodes.Add(pID, dt.Rows(i1)("name"))
                End If

                If dt.Rows(i1)("isclear") Then
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                Else
                    node.ImageIndex = dt.Rows(i1)("imgid")
                    node.SelectedImageIndex = dt.Rows(i1)("imgid")
                End If

                pNode = Nothing

            Next
            For i1 As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i1)("展开节点") Then
                    ygSSub.FindNode(iTreeView, "n" & dt.Rows(i1)("id")).Expand()
                Else
                    ygSSub.FindNode(iTreeView, "n" & dt.Rows(i1)("id")).Collapse()
                End If
            Next


            If iTreeView.Nodes.Count > 0 Then
                iTreeView.TopNode = iTreeView.Nodes(0)
            End If
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    Public Sub FillTreeBySQLofXMofNode(ByVal iTreeView As TreeView, Optional SQL As String = "")
        ' Builds the company's project tree from the default query, or from a caller's query with
        ' the same columns. Tag holds only Darea and Jarea, and the tree is not scrolled back to
        ' the top.
        Try
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String

            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            If SQL = "" Then
                SQL = "select id,pid,name,isclear,imgid,Darea,Jarea,展开节点 from project where coid = " & gUser.GCoID & " ORDER BY Layer, No"
            End If
            Dim iDt As DataTable
            iDt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            iRows = iDt.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow
            For i1 = 0 To iRows - 1
                iRow = iDt.Rows(i1)
                nodeLabel = Trim(iRow("name"))
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("pid"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("id"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("id"), nodeLabel)
                End If
                If iRow("isclear") Then
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                Else
                    node.ImageIndex = iRow("imgid")
                    node.SelectedImageIndex = iRow("imgid")
                End If
                ' The column is named in lower case here. DataRow lookup by name finds Jarea
                ' whatever the case.
                node.Tag = iRow("Darea") & " " & iRow("jarea")
            Next i1

            For i1 = 0 To iDt.Rows.Count - 1
                If iDt.Rows(i1)("展开节点") Then
                    ygSSub.FindNode(iTreeView, "n" & iDt.Rows(i1)("id")).Expand()
                Else
                    ygSSub.FindNode(iTreeView, "n" & iDt.Rows(i1)("id")).Collapse()
                End If
            Next i1

        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '利用DataTable填充Treeview
    Public Sub FillTreeByDatatable(ByVal iTreeView As TreeView, ByVal dtProject As DataTable, Optional NodeText As String = "name", Optional NodeImgID As String = "imgID")
        ' Same parent-first build as FillTreeBySQL, but from a table the caller already holds, so
        ' no query is run. The table must contain ID and PID plus the named text and image
        ' columns.
        Try
            Dim i1 As Integer = 0 '行

            Dim nodeLabel As String

            Dim iRows As Integer = 0

            Dim node As TreeNode
            Dim pNode As TreeNode

            iRows = dtProject.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow
            For i1 = 0 To iRows - 1
                iRow = dtProject.Rows(i1)
                nodeLabel = Trim(iRow(NodeText))
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("PID"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("ID"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("ID"), nodeLabel)
                End If
                node.ImageIndex = iRow(NodeImgID)
                node.SelectedImageIndex = iRow(NodeImgID)

            Next i1
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

    '根据SQL语句不带图片填充树形目录
    Public Sub FillTreeNoImg(ByVal iTreeView As TreeView, ByVal SQL As String, Optional NodeText As String = "name")
        ' Same build as FillTreeBySQL without setting images, so every node shows the tree's
        ' default image.
        Try
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String

            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            Dim dt As DataTable
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            iRows = dt.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow
            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                nodeLabel = Trim(iRow(NodeText))
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow("PID"))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow("ID"), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow("ID"), nodeLabel)
                End If
            Next i1
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

    '根据SQL语句不带图片填充树形目录按照部门
    Public Sub FillTreeBySQLofXMbyBuMen(ByVal iTreeView As TreeView, Optional SQL As String = "")
        ' Builds the tree of projects assigned to the user's department. The user's Lid is read
        ' first and then used in the default filter.
        Try
            Dim i1 As Integer = 0 '行
            Dim nodeLabel As String
            Dim groupID As String
            Dim iRows As Integer = 0
            Dim node As TreeNode
            Dim pNode As TreeNode
            Dim dt As DataTable
            dt = New YGData.MyData(gApp).GetSqlDataByQuick("select Lid from userx where id = " & gUser.GUserID)
            ' The first column of the first row is taken as the group id. A user with no userx row
            ' raises an exception here, which the catch reports.
            groupID = dt.Rows(0)(0)
            If SQL = "" Then
                ' 指定部门 is matched with LIKE '%groupID%', so any value that contains the group id
                ' as text matches.
                SQL = "select id,pid,name,isclear,imgid,Darea,Jarea from project where 指定部门 like '%" & groupID & "%' and coid = " & gUser.GCoID & " ORDER BY Layer, No"
            End If
            dt.Clear()
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            iRows = dt.Rows.Count

            iTreeView.Nodes.Clear()
            Dim iRow As DataRow
            For i1 = 0 To iRows - 1
                iRow = dt.Rows(i1)
                ' Columns are read by position: 0 id, 1 pid, 2 name, 3 isclear, 4 imgid, 5 Darea,
                ' 6 Jarea. A caller's SQL must keep this order.
                nodeLabel = Trim(iRow(2))
                pNode = ygSSub.FindNode(iTreeView, "n" & iRow(1))
                If pNode Is Nothing Then
                    node = iTreeView.Nodes.Add("n" & iRow(0), nodeLabel)
                Else
                    node = pNode.Nodes.Add("n" & iRow(0), nodeLabel)
                End If
                If iRow(3) Then
                    node.ImageIndex = 2
                    node.SelectedImageIndex = 2
                Else
                    node.ImageIndex = iRow(4)
                    node.SelectedImageIndex = iRow(4)
                End If

                node.Tag = iRow(5) & " " & iRow(6)
            Next i1
            ' Every node is expanded, unlike the other project fillers, which follow each row's
            ' 展开节点.
            iTreeView.ExpandAll()
            If iTreeView.Nodes.Count > 0 Then
                iTreeView.TopNode = iTreeView.Nodes(0)
            End If
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '利用sql选择填充grid
    Public Sub SqlFillGrid(sql As String, grid As DataGridView, Optional isReadonly As Boolean = False)
        ' Replaces the grid's rows with the query result, copying values by column position into
        ' the grid's existing columns.
        Try
            Dim i, j As Integer
            grid.Rows.Clear()
            Dim iRows, iCols As Integer
            Dim iDataTable As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(sql)
            If iDataTable Is Nothing Then Exit Sub
            iRows = iDataTable.Rows.Count
            ' Only as many columns as both sides have are copied. For example, a 5-column result
            ' into a 3-column grid fills columns 0 to 2.
            iCols = Math.Min(iDataTable.Columns.Count, grid.Columns.Count)
            ' Setting RowCount creates all the rows at once before the cells are filled.
            grid.RowCount = iRows
            ' Read-only mode marks each row read-only. In both modes, database nulls become empty
            ' strings.
            If isReadonly Then
                For j = 0 To iRows - 1
                    grid.Rows(j).ReadOnly = True
                    For i = 0 To iCols - 1
                        If IsDBNull(iDataTable.Rows(j)(i)) Then
                            grid.Rows(j).Cells(i).Value = ""
                        Else
                            grid.Rows(j).Cells(i).Value = iDataTable.Rows(j)(i)
                        End If
                    Next
                Next
            Else
                For j = 0 To iRows - 1
                    For i = 0 To iCols - 1
                        If IsDBNull(iDataTable.Rows(j)(i)) Or IsNothing(iDataTable.Rows(j)(i)) Then
                            grid.Rows(j).Cells(i).Value = ""
                        Else
                            grid.Rows(j).Cells(i).Value = iDataTable.Rows(j)(i)
                        End If
                    Next
                Next
            End If
            ' Column widths are set after the data is in, so they can fit the loaded values.
            ygSSub.SetGridColumnsWidth(grid, 3, Nothing)
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '利用datatable填充grid
    Public Sub DtFillGrid(ByRef dt As DataTable, grid As DataGridView, Optional isReadonly As Boolean = False)
        ' Same as SqlFillGrid, but the source is a DataTable the caller already holds. dt is
        ' passed ByRef, yet it is only read.
        Try
            Dim i, j As Integer
            grid.Rows.Clear()
            Dim iRows, iCols As Integer
            If dt Is Nothing Then Exit Sub
            iRows = dt.Rows.Count
            iCols = Math.Min(dt.Columns.Count, grid.Columns.Count)
            grid.RowCount = iRows
            For j = 0 To iRows - 1
                If isReadonly Then grid.Rows(j).ReadOnly = True
                For i = 0 To iCols - 1
                    If IsDBNull(dt.Rows(j)(i)) Then
                        grid.Rows(j).Cells(i).Value = ""
                    Else
                        ' RTrim makes each value a string and strips trailing blanks, so numbers
                        ' and dates land in the cells as text.
                        grid.Rows(j).Cells(i).Value = RTrim(dt.Rows(j)(i))
                    End If
                Next
            Next

            ygSSub.SetGridColumnsWidth(grid, 3, Nothing)
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '用DataTable填充树形控件
    Sub DtFillTreeGrid(ByRef dt As DataTable, grid As TreeGridView, Optional idCol As Integer = 0,
                       Optional pidCol As Integer = 1, Optional isReadonly As Boolean = False)
        ' Fills a TreeGridView by linking each table row to an earlier grid row whose idCol value
        ' equals this row's pidCol value. Rows whose parent is not found are added at the top
        ' level, so parents must come before their children in dt.
        Try
            Dim i, j As Integer
            Dim parentFound As Boolean = False
            grid.Rows.Clear()
            Dim iRows, iCols As Integer
            If dt Is Nothing Then Exit Sub
            iRows = dt.Rows.Count
            iCols = Math.Min(dt.Columns.Count, grid.Columns.Count)
            Dim Node As TreeGridNode = Nothing
            Dim pNode As TreeGridNode = Nothing
            With grid
                For i = 0 To dt.Rows.Count - 1
                    ' The match is a linear scan of the rows already in the grid, and the first
                    ' match wins.
                    For j = 0 To .Rows.Count - 1
                        If dt.Rows(i)(pidCol) = .Rows(j).Cells(idCol).Value Then
                            parentFound = True
                            pNode = .GetNodeForRow(j)
                            ' The parent's text colour is reset to the default when it gains a
                            ' child.
                            pNode.DefaultCellStyle.ForeColor = Color.Empty
                            Node = pNode.Nodes.Add(New Object() {dt.Rows(i)(idCol)})
                            Node.ImageIndex = 0
                            Node.Height = 32
                            ' A new child keeps the default colour when its Level is 0. At any
                            ' other level it is drawn teal.
                            If Node.Level = 0 Then
                                Node.DefaultCellStyle.ForeColor = Color.Empty
                            Else
                                Node.DefaultCellStyle.ForeColor = Color.Teal
                            End If

                            For c As Integer = 0 To iCols - 1
                                Node.Cells(c).Value = dt.Rows(i)(c)
                            Next
                            Exit For
                        End If
                    Next
                    ' Reached when no earlier row matched this row's parent value.
                    If Not parentFound Then
                        Node = .Nodes.Add(New Object() {dt.Rows(i)(idCol)})
                        Node.ImageIndex = 0
                        Node.Height = 32
                        Node.DefaultCellStyle.ForeColor = Color.Empty
                        For c As Integer = 0 To iCols - 1
                            Node.Cells(c).Value = dt.Rows(i)(c)
                        Next
                    End If
                    ' Reset for the next table row, because parentFound is declared once outside
                    ' the loop.
                    parentFound = False
                Next
            End With
            ' Read-only is applied to the whole grid here, not row by row as in the flat grid
            ' fillers.
            If isReadonly Then grid.ReadOnly = True
            ygSSub.SetGridColumnsWidth(grid, 3, Nothing)
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '利用datatable填充grid
    Public Sub DtFillGrid2(ByRef dt As DataTable, grid As DataGridView, Optional isReadonly As Boolean = False)
        ' Unlike DtFillGrid, this rebuilds the grid's columns from the table. The count matches,
        ' the headers use the column names, and sorting is turned off.
        Try
            Dim i, j As Integer
            grid.Rows.Clear()
            Dim iRows, iCols As Integer
            If dt Is Nothing Then Exit Sub
            iRows = dt.Rows.Count
            iCols = dt.Columns.Count
            ' Changing ColumnCount resizes the columns to the table's width, so every table column
            ' is shown.
            grid.ColumnCount = iCols
            grid.RowCount = iRows
            For i = 0 To iCols - 1
                grid.Columns(i).HeaderText = dt.Columns(i).ColumnName
                grid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            For j = 0 To iRows - 1
                If isReadonly Then grid.Rows(j).ReadOnly = True
                For i = 0 To iCols - 1
                    ' ToString turns database nulls into empty strings, so no separate null check
                    ' is needed.
                    grid.Rows(j).Cells(i).Value = RTrim(dt.Rows(j)(i).ToString)
                Next
            Next

            ygSSub.SetGridColumnsWidth(grid, 3, Nothing)
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '利用sql选择填充Combobox
    Public Sub SqlFillCombobox(sql As String, ComBox As ComboBox, Optional LinkChar As String = "-")
        ' Adds one item per row to the combo box, made by joining all the columns with LinkChar.
        Try
            Dim i, j As Integer
            Dim strX As String
            Dim iDataTable As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(sql)
            If iDataTable Is Nothing Then Exit Sub
            For i = 0 To iDataTable.Rows.Count - 1
                strX = ""
                For j = 0 To iDataTable.Columns.Count - 1
                    strX = strX & Trim(iDataTable.Rows(i)(j)) & LinkChar
                Next
                ' Drops the last character. With a one-character LinkChar this is the trailing
                ' separator. Example: a row ("A1", "Box") with "-" builds "A1-Box-" and then
                ' becomes "A1-Box".
                strX = Strings.Left(strX, Strings.Len(strX) - 1)
                ' Items are appended and the box is not cleared, so repeated calls add to the
                ' existing items.
                ComBox.Items.Add(strX)
            Next
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '获取服务器时间
    Public Function GetServerTime() As DateTime
        ' Asks the database for its own clock, so times do not depend on the local PC's clock.
        Try
            Dim sql As String = "SELECT GETDATE()"
            Dim dt As DataTable
            Dim iYGData As YGData.MyData = New YGData.MyData(gApp)
            dt = iYGData.GetSqlDataByQuick(sql)
            If dt IsNot Nothing Then
                Return dt.Rows(0)(0)
            Else
                ' Nothing returned as a DateTime becomes DateTime's default value. Callers get
                ' that value both when there is no table and when an error occurs.
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '利用sql选择填充grid,追加
    Public Sub SqlAddToGrid(sql As String, grid As DataGridView, Optional isReadonly As Boolean = False)
        ' Appends the query result below the grid's existing rows instead of replacing them.
        Try
            Dim i, j As Integer
            ' The row count is recorded before rows are added. It is the offset at which the new
            ' data starts.
            Dim iRowsN As Integer = grid.Rows.Count
            Dim iRows, iCols As Integer
            Dim iDataTable As DataTable = New YGData.MyData(gApp).GetSqlDataByQuick(sql)
            If iDataTable Is Nothing Then Exit Sub
            iRows = iDataTable.Rows.Count '读取的数据行
            ' An empty result adds nothing and leaves the column widths as they were.
            If iRows <= 0 Then Exit Sub
            iCols = Math.Min(iDataTable.Columns.Count, grid.Columns.Count) '读取的数据列,及GRID最小的列
            ' Example: a grid with 4 rows and a 3-row result. Grid rows 4, 5 and 6 take table rows
            ' 0, 1 and 2 through the j - iRowsN offset.
            grid.Rows.Add(iRows) '增加的行
            If isReadonly Then
                For j = iRowsN To iRowsN + iRows - 1
                    For i = 0 To iCols - 1
                        If IsDBNull(iDataTable.Rows(j - iRowsN)(i)) Then
                            grid.Rows(j).Cells(i).Value = ""
                        Else
                            grid.Rows(j).Cells(i).Value = iDataTable.Rows(j - iRowsN)(i)
                        End If
                    Next
                    grid.Rows(j).ReadOnly = True
                Next
            Else
                For j = iRowsN To iRowsN + iRows - 1
                    For i = 0 To iCols - 1
                        If IsDBNull(iDataTable.Rows(j - iRowsN)(i)) Then
                            grid.Rows(j).Cells(i).Value = ""
                        Else
                            grid.Rows(j).Cells(i).Value = iDataTable.Rows(j - iRowsN)(i)
                        End If
                    Next
                Next
            End If
            ygSSub.SetGridColumnsWidth(grid, 3, Nothing)
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '以DataTable,填充TreeView,sql暂定为 TB分界 目录表
    Public Sub DtFillTree(ByVal Tree As TreeView, ByVal SQL As String, Optional ByVal NodeID As String = "ID", Optional ByVal NodePid As String = "PID")
        ' Builds a tree where each node's text is its own id. Nodes are keyed "n" plus NodeID and
        ' linked by NodePid, parents first. A result with no rows leaves the tree empty.
        Try
            Dim i As Integer
            Dim pNode As TreeNode
            Dim node As TreeNode
            Dim dt As DataTable
            dt = New YGData.MyData(gApp).GetSqlDataByQuick(SQL)
            Tree.Nodes.Clear()
            Dim iRow As DataRow
            With Tree
                For i = 0 To dt.Rows.Count - 1
                    iRow = dt.Rows(i)
                    pNode = ygSSub.FindNode(Tree, "n" & iRow(NodePid))
                    If pNode Is Nothing Then
                        node = Tree.Nodes.Add("n" & iRow(NodeID), iRow(NodeID))
                    Else
                        node = pNode.Nodes.Add("n" & iRow(NodeID), iRow(NodeID))
                    End If
                Next
            End With
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '设置打印GRID时行高,intRowHeigth为当前记录下的行高,返回值为客户重新设定的行高
    Public Function SetPrintRowHeight(intRowHeigth As Integer) As Integer
        ' Opens an edit dialog that already holds the current height. The result is the new
        ' height, or the old one when the input is cancelled, not numeric, or raises an error.
        Try
            Dim iFrm As TxtDialogOne = New TxtDialogOne
            iFrm.Text = "更换打印行高,必须为数值:"
            iFrm.tbxText.Text = intRowHeigth
            If iFrm.ShowDialog() = DialogResult.OK Then
                If IsNumeric(iFrm.tbxText.Text) Then
                    ' The text is converted to Integer on return.
                    Return iFrm.tbxText.Text
                Else
                    MsgBox("必须输入数值,调整失败")
                    Return intRowHeigth
                End If
            Else
                Return intRowHeigth
            End If
        Catch ex As Exception
            Return intRowHeigth
        End Try
    End Function

    '微小提示
    Public Sub WxTips(Optional frm As Object = Nothing, Optional s As String = "提交完成")
        ' Shows a short, non-modal notice with the given text, "提交完成" by default.
        Dim iFrm As formTips = New formTips()
        iFrm.Lbl.Text = s
        ' With an owner form, the notice is shown as that form's owned window. Otherwise it is
        ' shown on its own.
        If frm Is Nothing Then
            iFrm.Show()
        Else
            iFrm.Show(frm)
        End If
    End Sub

    '返回是否有权限,参数为权限文字
    Public Function IsQX(qxStr As String) As Boolean
        ' Checks a named permission for the current user.
        Try
            ' When the company has switched permission checks off, every request is allowed
            ' without a query.
            If gUser.GCoCloseQX Then Return True
            ' Single quotes in the permission text are doubled, so a name such as O'Brien still
            ' compares as one literal.
            Dim sql As String = "select count(userPW.userid) from userPW INNER JOIN pw on userPW.PWID = PW.ID where userPW.userid = " & gUser.GUserID & " and pw.text = '" & Replace(qxStr, "'", "''") & "'"
            ' The query counts the user's grants whose pw.text matches. Any count above 0 allows
            ' the request. Any error returns False.
            If New YGData.MyData(gApp).GetSqlDataByQickDelNull(sql).Rows(0)(0) > 0 Then
                Return True
            Else
                Return False
            End If
        Catch exMsg As Exception
            Return False
        End Try
    End Function

    '上传文件,参数为待上传文件列表的DataGridView
    Public Sub ShangChuanWenjian(grid As DataGridView)
        ' Uploads each file listed in the grid. Column 2 holds the file's md5, and column 4 holds
        ' its path, or "√" once the file is done. An md5 already recorded in fielsData marks the
        ' row done without sending anything. Other rows insert the md5 first and then send the
        ' file.
        Try
            Dim iRows As Integer = grid.Rows.Count
            If iRows <= 0 Then Exit Sub

            Dim TotalByte As ULong
            TotalByte = 0
            With grid
                For i As Integer = 0 To iRows - 1
                    TotalByte += .Rows(i).Cells(3).Tag
                Next
            End With
            Dim frm As msgtxt = New msgtxt
            ' The overall bar steps once per grid row, skipped rows included, so it reaches iRows
            ' at the end. frm.pgbDown is handed to the sender for progress within one file.
            frm.pgbDownAll.Maximum = iRows
            frm.pgbDownAll.Minimum = 0
            frm.pgbDownAll.Value = 0
            frm.Show()
            Dim iCount As Integer = 0 '失败的个数
            ' One-element arrays for DataToSQL. Only the md5 column is written to fielsData.
            Dim values(0) As String
            Dim fields(0) As String
            fields(0) = "md5"
            With grid
                For i As Integer = 0 To iRows - 1
                    frm.pgbDownAll.Value += 1
                    values(0) = .Rows(i).Cells(2).Value

                    ' Rows already marked "√" are skipped, so calling the method again sends only
                    ' the rows that are still pending.
                    If .Rows(i).Cells(4).Value = "√" Then
                        Continue For
                    Else
                        ' A path of three characters or fewer, or a file that FileIsReady rejects,
                        ' is counted as failed and its text is turned red. Such a row is not sent.
                        If Strings.Len(.Rows(i).Cells(4).Value.ToString) > 3 Then
                            If ygSSub.FileIsReady(.Rows(i).Cells(4).Value) Then
                            Else
                                iCount += 1
                                .Rows(i).DefaultCellStyle.ForeColor = Color.Red
                                Continue For
                            End If
                        Else
                            iCount += 1
                            .Rows(i).DefaultCellStyle.ForeColor = Color.Red
                            Continue For
                        End If
                    End If


                    ' The md5 check is done before any insert, so a file whose content is already
                    ' stored, even under another name, is not sent a second time.
                    If sqlData.GetSqlDataByQuick("select MD5 from fielsData where MD5 = '" & Replace(.Rows(i).Cells(2).Value & "", "'", "''") & "'").Rows.Count > 0 Then
                        'md5已存在
                        .Rows(i).Cells(4).Value = "√"
                        .Rows(i).DefaultCellStyle.BackColor = Color.Empty
                    Else
                        ' The hash row is written before the file is sent.
                        If sqlData.DataToSQL(values, fields, "fielsData", 0, True) Then
                            ' A new sender is created for each file, using the same settings and
                            ' user as this instance.
                            Dim fileSender As YGFiles.Ygfile = New YGFiles.Ygfile(gApp, gUser)

                            If fileSender.SendFielToServer(.Rows(i).Cells(4).Value, .Rows(i).Cells(2).Value, frm.pgbDown) Then
                                .Rows(i).Cells(4).Value = "√"
                                .Rows(i).DefaultCellStyle.BackColor = Color.Empty
                            Else
                                ' The hash row goes again, so a retry sends the file.
                                sqlData.GetSqlDataByQuick("delete from fielsData where md5 = @p0", .Rows(i).Cells(2).Value)
                                iCount += 1
                                ' Upload failures turn the row's background red, while unreadable
                                ' files turn its text red.
                                .Rows(i).DefaultCellStyle.BackColor = Color.Red
                            End If
                        Else
                            ' When the hash insert reports failure, nothing is sent and the row
                            ' counts as failed.
                            iCount += 1
                            .Rows(i).DefaultCellStyle.BackColor = Color.Red
                        End If
                    End If
                Next
            End With


            ' The progress form is disposed before the summary message appears.
            frm.Dispose()

            ' iCount counts every failure. A single failure changes the final message to the one
            ' that asks the user to close the red files and try again.
            If iCount > 0 Then
                MsgBox("红色文件未能成功上传,可能该文件已经被打开,请关闭该文件后再试.")
            Else
                MsgBox("文件上传完成")
            End If
        Catch exMsg As Exception
            MsgBox(exMsg.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try
    End Sub

    '保存附件到服务器,tbType为表字典的枚举,fid为当数据对应的ID,files为文件名和md5
    Public Function UpFuJian(tbType As UInt16, fID As Integer, ByRef files As String(,)) As Boolean
        ' Writes one fiels row per attachment, linking each file to a record by table type and
        ' record id, under the current company.
        Try
            Dim tbFuJian As String = "tbid fid filename md5 size coid"

            ' The field names, split on spaces, must stay in the same order as values(0) to
            ' values(5) below.
            Dim fields() As String = Strings.Split(tbFuJian, " ")
            Dim values(5) As String

            Dim failure As Boolean = False

            Dim iYGData As YGData.MyData = New YGData.MyData(gApp)
            ' UBound with no dimension gives the last row index of files. Column 0 holds the file
            ' name, column 1 the md5 and column 2 the size.
            For f As Integer = 0 To UBound(files)
                values(0) = tbType
                values(1) = fID
                values(2) = files(f, 0)
                values(3) = files(f, 1)
                values(4) = files(f, 2)
                values(5) = gUser.GCoID
                ' A failed insert does not stop the loop, so the remaining attachments are still
                ' written.
                If iYGData.DataToSQL(values, fields, "fiels", 0, True) Then
                Else
                    failure = True
                End If
            Next
            ' Returns True only when every insert succeeded. An exception also returns False.
            If failure Then
                Return False
            Else
                Return True
            End If
        Catch exMsg As Exception
            Return False
        End Try
    End Function

    '录入文本对话框
    Public Function InputText(Optional defaultText As String = "", Optional lblTips As String = "对话框") As String
        ' Shows the text dialog with a prompt. It returns the entered text on OK, and the default
        ' text on cancel or error.
        Try
            Dim dlg As TxtDialogOne = New TxtDialogOne
            dlg.tbxText.Text = defaultText
            dlg.lbl.Text = lblTips

            If dlg.ShowDialog() = DialogResult.OK Then
                Return dlg.tbxText.Text
            Else
                Return defaultText
            End If
        Catch exMsg As Exception
            Return defaultText
        End Try
    End Function

    '弹窗提示
    Public Sub iMsgBox(txt As String)
        MsgBox(txt)
    End Sub

    '操作失败的弹窗提示
    Public Sub xMsgBox(txt As String)
        ' Adds the "提交失败！原因：" prefix and uses the shared title, so every failure message looks the
        ' same.
        MsgBox("提交失败！原因：" & txt, MsgBoxStyle.OkOnly, "温馨提示")
    End Sub

    Public Function GetMonths(starMonth As Integer, endMonth As Integer) As Date()
        ' Returns one date per offset from starMonth to endMonth, each that many months before
        ' myNow.
        Try
            Dim lis As New List(Of Date)
            ' A reversed range returns Nothing rather than an empty array.
            If endMonth < starMonth Then Return Nothing
            For i As Integer = starMonth To endMonth
                ' Example: myNow of 15 May, starMonth 0, endMonth 2 gives 15 May, 15 April and 15
                ' March. A negative starMonth gives dates after myNow.
                lis.Add(DateAdd("m", -i, myNow))
            Next
            Return lis.ToArray
        Catch exMsg As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 一条记录上的签名:列1签名人,列2日期,列3意见,列4是否同意。tbType为表字典的枚举,onlyAgreed时只取同意的
    ''' </summary>
    Public Shared Function QianMingRead(fID As Integer, tbType As Integer, gApp As YGAppSetting, onlyAgreed As Boolean) As DataTable
        ' Parameters go in as @p0 tbType, @p1 fID and @p2 the flag. When the flag is 0, "(同意 = 1
        ' or @p2 = 0)" is always true, so all signatures are returned. When it is 1, only agreed
        ' ones are returned. Columns are id, signer name, crdate, 意见 and 同意, in date order with id
        ' breaking ties. Because of the left join, a signature whose user is missing still
        ' appears.
        Return New YGData.MyData(gApp).GetSqlDataByQuick("select 签名.id, userx.text, 签名.crdate, 签名.意见, 签名.同意 from 签名 left join userx on 签名.userid = userx.id" &
            " where 签名.tbid = @p0 and 签名.fid = @p1 and (签名.同意 = 1 or @p2 = 0) order by 签名.crdate, 签名.id", tbType, fID, If(onlyAgreed, 1, 0))
    End Function
End Class
