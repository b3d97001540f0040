' Keeps five named page setups for printing and stores them as rows of one XML table in the
' application's bin folder. LoadPaper fills each setup from that file through ReadPtset. When no
' saved row exists, it builds the setup from the default printer's paper plus fixed margins.
' SetPtSettings lets the user edit one setup in a dialog, and SavaPtset writes it back by name.
' FindPtset is the shared lookup by the first column. NewPtset builds the file with the column
' order that the read and save code index by position, so the file must exist before anything
' reads or saves.
Imports YGPrintSettings
''' <summary>
''' 打印设置基本类
''' </summary>
''' <remarks></remarks>
Public Class SetPrinter
    ''' <summary>
    ''' Each property starts as a new PrintSettings instance, so LoadPaper and ReadPtset can set
    ''' members on it directly.
    ''' </summary>
    Public Property P241sx As New PrintSettings
    Public Property PA4hx As New PrintSettings
    Public Property PA4sx As New PrintSettings
    Public Property PA3hx As New PrintSettings
    Public Property PA3sx As New PrintSettings

    ''' <summary>
    ''' 加载默认打印机的默认纸张
    ''' </summary>
    ''' <param name="pType"></param>
    ''' <remarks></remarks>
    Public Sub LoadPaper(Optional ByVal pType As String = "")
        ' The dialog is never shown; it is only used to reach the PrinterSettings of the default
        ' printer.
        Dim pDialog As New PrintDialog
        Dim ps(3) As String '用于存打印机，纸张的参数
        ps(0) = pDialog.PrinterSettings.PrinterName '打印机
        ps(1) = pDialog.PrinterSettings.DefaultPageSettings.PaperSize.PaperName  '纸张名
        ' PaperSize is in hundredths of an inch. Dividing by 100 gives inches, CInch turns that
        ' into tenths of a millimetre, and dividing by 10 gives millimetres: 827 becomes 8.27,
        ' then 2100.58, then about 210.06. Because ps is a String array, the number is stored as
        ' text and converted back when assigned.
        ps(2) = CInch(pDialog.PrinterSettings.DefaultPageSettings.PaperSize.Width / 100, True) / 10
        ps(3) = CInch(pDialog.PrinterSettings.DefaultPageSettings.PaperSize.Height / 100, True) / 10

        ' A single setup name loads only that setup, and the empty string loads all five. Any
        ' other value, including the two A3 names, leaves every setup untouched.
        Select Case pType
            Case "p241sx"
                ' A saved row always wins. The defaults apply only when the file has no row with
                ' this name: printer paper size, margins of 20, PLeftRight 11 and one copy.
                If ReadPtset("p241sx", P241sx) = False Then
                    With P241sx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        .PXY = False
                        .Copys = 1
                    End With
                End If
                Exit Sub
            Case "pA4hx"
                If ReadPtset("pA4hx", PA4hx) = False Then
                    With PA4hx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        ' The height is replaced by 297 while the width stays the printer's value,
                        ' so the A4 setups have a fixed height whatever paper the printer defaults
                        ' to.
                        .PHeight = 297
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        ' PXY is True for the two hx setups and False for the sx ones;
                        ' SetPtSettings shows it as pX checked versus pY checked.
                        .PXY = True
                        .Copys = 1
                    End With
                End If
                Exit Sub
            Case "pA4sx"
                If ReadPtset("pA4sx", PA4sx) = False Then
                    With PA4sx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        .PHeight = 297
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        .PXY = False
                        .Copys = 1
                    End With
                End If
                Exit Sub
            ' This case repeats the three single-name branches and adds both A3 setups. Each setup
            ' is looked up separately, so a partly saved file yields a mix of saved and default
            ' setups.
            Case ""
                If ReadPtset("p241sx", P241sx) = False Then
                    With P241sx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        .PXY = False
                        .Copys = 1
                    End With

                End If
                If ReadPtset("pA4hx", PA4hx) = False Then
                    With PA4hx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        .PHeight = 297
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        .PXY = True
                        .Copys = 1
                    End With

                End If
                If ReadPtset("pA4sx", PA4sx) = False Then
                    With PA4sx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        .PHeight = 297
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        .PXY = False
                        .Copys = 1
                    End With

                End If
                If ReadPtset("pA3hx", PA3hx) = False Then
                    With PA3hx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        ' The A3 formats use a fixed 420 for the height.
                        .PHeight = 420
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        .PXY = True
                        .Copys = 1
                    End With

                End If
                If ReadPtset("pA3sx", PA3sx) = False Then
                    With PA3sx
                        .PrintName = ps(0)
                        .PName = ps(1)
                        .PWidth = ps(2)
                        .PHeight = ps(3)
                        .PHeight = 420
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        .PXY = False
                        .Copys = 1
                    End With

                End If
        End Select

    End Sub

    ''' <summary>
    ''' 英寸 cm转化,系统使用的默认规格是英寸/10,IsCInch=TRUE状态为将英寸/10 转化为CM,FALSE翻转
    ''' </summary>
    ''' <param name="Inch">英寸或者cm单位的小数值</param>
    ''' <param name="isCInch">默认为TRUE 用于将英寸*254=得出cm的值(系统设置为英寸/10),反之亦可</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CInch(Inch As Double, Optional ByVal isCInch As Boolean = True) As Double
        ' Multiplying by 254 turns inches into tenths of a millimetre, since 1 inch is 25.4 mm:
        ' 8.27 gives 2100.58.
        If isCInch Then
            Return Inch * 254
        Else
            ' Multiplying by 3.93700787 turns millimetres into hundredths of an inch: 210 gives
            ' about 826.77.
            Return Inch * 3.93700787
        End If

    End Function

    ''' <summary>
    ''' 设置页面规格参数与打印机规格(系统设置默认规格是cm/10)
    ''' </summary>
    ''' <param name="PtS">打印设置类</param>
    ''' <param name="psName">打印类型名称</param>
    ''' <remarks></remarks>
    Public Sub SetPtSettings(ByRef PtS As PrintSettings, Optional ByVal psName As String = "")
        Try

            ' The dialog is pre-filled from PtS. Cancel leaves PtS unchanged, while OK copies
            ' every field back.
            Dim fp As New pSetDialog '页面设置对话框定义
            fp.Tag = psName
            fp.Text = "打印设置-" & psName
            With fp

                .pPrinters.Text = PtS.PrintName
                .pName.Text = PtS.PName
                .pWidth.Text = PtS.PWidth
                .pHeight.Text = PtS.PHeight

                .pTop.Text = PtS.PTop
                .pBottom.Text = PtS.PBottom
                .pLeft.Text = PtS.PLeft
                .pRight.Text = PtS.PRight
                .chbCut.Checked = PtS.PIsCut
                .pCut.Text = PtS.PLeftRight

                .pX.Checked = PtS.PXY
                ' pY always shows the opposite of PXY, and only pX is read back after OK.
                .pY.Checked = Not PtS.PXY
                .pCopys.Text = PtS.Copys '打印份数
            End With
            '打印规格设置
            If fp.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                With PtS
                    .PrintName = fp.pPrinters.Text
                    .PName = fp.pName.Text
                    ' CInt rounds fractional text, so 210.06 becomes 210, and throws on empty or
                    ' non-numeric text. That exception is caught below and shown in a message box,
                    ' and members assigned before the failing field keep their new values.
                    .PWidth = CInt(fp.pWidth.Text)
                    .PHeight = CInt(fp.pHeight.Text)
                    .PTop = CInt(fp.pTop.Text) 'cm/10
                    .PBottom = CInt(fp.pBottom.Text)
                    .PLeft = CInt(fp.pLeft.Text)
                    .PRight = CInt(fp.pRight.Text)
                    .PIsCut = fp.chbCut.Checked
                    .PLeftRight = CInt(fp.pCut.Text)
                    .PXY = fp.pX.Checked
                    ' CShort limits copies to the Short range; a larger number throws into the
                    ' same Catch.
                    .Copys = CShort(fp.pCopys.Text) '打印份数
                End With

            End If
            fp.Dispose()

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")

        End Try
    End Sub

    ''' <summary>
    ''' 将设置保存到硬盘
    ''' </summary>
    ''' <param name="ptName"></param>
    ''' <param name="psSet"></param>
    ''' <remarks></remarks>
    Public Sub SavaPtset(ptName As String, psSet As PrintSettings)
        Try
            ' This is the same file that ReadPtset reads and NewPtset creates. ReadXml relies on
            ' the schema written there to rebuild the columns.
            Dim fname As String = AppPath(True) & "bin\PrintSet.xml" '用于全局的打印设置
            Dim dt As New DataTable("页面设置库")
            '先读取打印设置
            dt.ReadXml(fname)
            Dim dr = FindPtset(ptName, dt)

            With psSet
                If dr Is Nothing Then
                    ' An unknown name appends a row, and a known name overwrites its row, so names
                    ' stay unique as long as saves go through here.
                    dr = dt.Rows.Add()
                End If
                ' These column positions must match the order in NewPtset, because ReadPtset reads
                ' the same indexes.
                dr(0) = ptName
                dr(1) = .PrintName
                dr(2) = .PName
                dr(3) = .PWidth
                dr(4) = .PHeight
                dr(5) = .PTop
                dr(6) = .PBottom
                dr(7) = .PLeft
                dr(8) = .PRight
                ' Booleans are stored as 1 or 0; ReadPtset converts them back when loading.
                dr(9) = IIf(.PIsCut, 1, 0)
                dr(10) = .PLeftRight
                dr(11) = IIf(.PXY, 1, 0)
                dr(12) = .Copys
            End With

            ' The whole table, schema included, replaces the file, so the next ReadXml can rebuild
            ' the columns.
            dt.WriteXml(AppPath(True) & "bin\PrintSet.xml", XmlWriteMode.WriteSchema, True)
            MsgBox("保存完成", MsgBoxStyle.OkOnly, "温馨提示")
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "温馨提示")
        End Try

    End Sub

    ''' <summary>
    ''' 建立打印设置库
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NewPtset()
        ' The columns are added without a type, so every value is stored as a string.
        Dim dt As New DataTable("页面设置库")
        dt.Columns.Add("ID")
        dt.Columns.Add("PrintName")
        dt.Columns.Add("PName")
        dt.Columns.Add("PWidth")
        dt.Columns.Add("PHeight")
        dt.Columns.Add("PTop")
        dt.Columns.Add("PBottom")
        dt.Columns.Add("PLeft")
        dt.Columns.Add("PRight")
        dt.Columns.Add("PIsCut")
        dt.Columns.Add("PLeftRight")
        dt.Columns.Add("PXY")
        dt.Columns.Add("Copys")
        ' The table gets one placeholder row with an empty ID and zeros everywhere else.
        Dim dr = dt.Rows.Add()
        dr(0) = ""
        dr(1) = "0"
        dr(2) = "0"
        dr(3) = "0"
        dr(4) = "0"
        dr(5) = "0"
        dr(6) = "0"
        dr(7) = "0"
        dr(8) = "0"
        dr(9) = "0"
        dr(10) = "0"
        dr(11) = "0"
        dr(12) = "0"
        ' Writing replaces any existing file, so every saved setup is lost.
        dt.WriteXml(AppPath(True) & "bin\PrintSet.xml", XmlWriteMode.WriteSchema, False)

    End Sub

    ''' <summary>
    ''' 查找打印设置库获取指定打印名的设置
    ''' </summary>
    ''' <param name="ptsetName"></param>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindPtset(ptsetName As String, dt As DataTable) As DataRow
        Dim dr As DataRow
        Dim isExist As Boolean = False
        ' A linear scan on column 0 that returns the first match, so a later row with the same
        ' name is never seen. An empty table or no match yields Nothing.
        For Each dr In dt.Rows
            If dr(0) = ptsetName Then
                isExist = True
                Exit For
            End If
        Next

        ' The flag is needed because after a loop that finds no match, dr still holds the last row
        ' visited.
        If isExist Then
            Return dr
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' 加载指定打印配置,配置返回给ptSet
    ''' </summary>
    ''' <param name="ptName">配置名称</param>
    ''' <param name="psSet">打印配置信息</param>
    ''' <returns>是否加载成功</returns>
    ''' <remarks></remarks>
    Public Function ReadPtset(ptName As String, ByRef psSet As PrintSettings) As Boolean
        Dim fname As String = AppPath(True) & "bin\PrintSet.xml"
        Dim dt As New DataTable("页面设置库")
        ' There is no Try here, so a missing or unreadable file throws out to the caller, and
        ' LoadPaper does not catch it either.
        dt.ReadXml(fname)
        Dim dr = FindPtset(ptName, dt)

        ' On a match every member of psSet is overwritten and True is returned. Otherwise psSet is
        ' untouched and False tells LoadPaper to apply its defaults.
        If dr IsNot Nothing Then
            With psSet
                .PrintName = dr(1)
                .PName = dr(2)
                .PWidth = dr(3)
                .PHeight = dr(4)
                .PTop = dr(5)
                .PBottom = dr(6)
                .PLeft = dr(7)
                .PRight = dr(8)
                ' The stored text 1 or 0 is converted to Boolean by late conversion, so any
                ' nonzero number gives True.
                .PIsCut = dr(9)
                .PLeftRight = dr(10)
                .PXY = dr(11)
                .Copys = dr(12)
            End With

            Return True
        Else
            Return False
        End If
    End Function



#Region "系统常用组件"
    ''' <summary>
    ''' 返回软件所在路径
    ''' </summary>
    ''' <param name="youHouZhui">如果true,后面会带个\。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AppPath(Optional ByVal youHouZhui As Boolean = True) As String
        Try
            ' True returns ApplicationBase, which callers join directly to bin\PrintSet.xml; False
            ' returns StartupPath.
            If youHouZhui Then
                Return AppDomain.CurrentDomain.SetupInformation.ApplicationBase
            Else
                Return Application.StartupPath
            End If
        Catch ex As Exception
            ' On any exception the callers' path becomes relative, bin\PrintSet.xml under the
            ' current directory.
            Return ""
        End Try
    End Function
#End Region

End Class
