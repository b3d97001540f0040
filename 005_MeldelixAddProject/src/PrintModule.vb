' Keeps six named page layouts as PrintSettings objects and persists them as rows of a DataTable
' stored in bin\PrintSet.xml under the application base folder. LoadPaper fills a layout through
' ReadPtset and FindPtset, and falls back to the default printer's paper plus fixed margins when
' the file or the named row can't be read. SetPtSettings edits a layout in a dialog, and SavaPtset
' writes it back under its name. SavaPtset reads the existing file first, so NewPtset must have
' created it before a save can succeed. All of these methods rely on the same column order: ID,
' then the twelve settings.
Imports YGSetPrinter
Imports YGPrintSettings
Module PrintModule
    ''' <summary>
    ''' 默认A4纸横向
    ''' </summary>
    Public ptSets As PrintSettings


    ''' <summary>
    ''' Each of the six layouts is saved and looked up under a key spelled exactly like its variable
    ''' name, for example "pA4hx", and LoadPaper's cases use the same strings.
    ''' </summary>
    Public p241sx As New PrintSettings
    Public pA4hx As New PrintSettings
    Public pA4sx As New PrintSettings
    Public p241hx As New PrintSettings
    Public pA3hx As New PrintSettings
    Public pA3sx As New PrintSettings

    Public Sub LoadPaper(Optional pType As String = "")
        ' The dialog is never shown; it is created only to read the default printer's name and its
        ' default paper.
        Dim pDialog As New PrintDialog
        ' PaperSize reports hundredths of an inch and the array holds strings, so each number is
        ' converted to text here and parsed back by CInt below. For a width of 827: 827 / 100 =
        ' 8.27, CInch gives 8.27 * 254 = 2100.58, and / 10 = 210.058, which CInt rounds to 210
        ' millimetres.
        Dim pts() As String = {pDialog.PrinterSettings.PrinterName,
                              pDialog.PrinterSettings.DefaultPageSettings.PaperSize.PaperName,
                              CInch(pDialog.PrinterSettings.DefaultPageSettings.PaperSize.Width / 100) / 10,
                              CInch(pDialog.PrinterSettings.DefaultPageSettings.PaperSize.Height / 100) / 10}

        ' A named type loads only that layout, an empty string loads all six, and any other value
        ' leaves every layout unchanged.
        Select Case pType
            Case "p241sx"
                ' Printer defaults are applied only when ReadPtset returns False, that is when the
                ' file can't be read or has no row with this key; a saved row always wins.
                If Not ReadPtset("p241sx", p241sx) Then
                    With p241sx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        ' These defaults are shared by all six layouts: margins of 20, cutting
                        ' off, a PLeftRight of 11 and one copy.
                        .PLeftRight = 11
                        .PXY = False
                        .Copys = 1
                    End With
                End If
            Case "p241hx"
                If Not ReadPtset("p241hx", p241hx) Then
                    With p241hx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
            Case "pA4hx"
                If Not ReadPtset("pA4hx", pA4hx) Then
                    With pA4hx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
                        ' The A4 layouts always get a height of 297 and the A3 layouts 420, replacing
                        ' the printer height assigned on the line above.
                        .PHeight = 297
                        .PTop = 20
                        .PBottom = 20
                        .PLeft = 20
                        .PRight = 20
                        .PIsCut = False
                        .PLeftRight = 11
                        ' PXY defaults to True only in pA4hx and pA3hx; every other default,
                        ' p241hx included, sets it False.
                        .PXY = True
                        .Copys = 1
                    End With
                End If
            Case "pA4sx"
                If Not ReadPtset("pA4sx", pA4sx) Then
                    With pA4sx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
            Case "pA3sx"
                If Not ReadPtset("pA3sx", pA3sx) Then
                    With pA3sx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
            Case "pA3hx"
                If Not ReadPtset("pA3hx", pA3hx) Then
                    With pA3hx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
            ' The six blocks below repeat the per-type defaults from the cases above, so a change
            ' to one layout's defaults has to be made in both places.
            Case ""

                If Not ReadPtset("p241sx", p241sx) Then
                    With p241sx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
                If Not ReadPtset("p241hx", p241hx) Then
                    With p241hx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
                If Not ReadPtset("pA4hx", pA4hx) Then
                    With pA4hx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
                If Not ReadPtset("pA4sx", pA4sx) Then
                    With pA4sx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
                If Not ReadPtset("pA3sx", pA3sx) Then
                    With pA3sx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
                If Not ReadPtset("pA3hx", pA3hx) Then
                    With pA3hx
                        .PrintName = pts(0)
                        .PName = pts(1)
                        .PWidth = CInt(pts(2))
                        .PHeight = CInt(pts(3))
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
        End Select

    End Sub

    ''' <summary>
    ''' With the default True the value is multiplied by 254, and with False by 3.93700787. The two
    ''' factors multiply to about 1000, so the False branch reverses the True branch apart from that
    ''' factor of 1000.
    ''' </summary>
    Public Function CInch(Inch As Double, Optional isCInch As Boolean = True) As Double
        If isCInch Then
            Return Inch * 254
        Else
            Return Inch * 3.93700787
        End If
    End Function

    ''' <summary>
    ''' ByRef means the caller's own variable receives the edited values. The dialog's Tag carries
    ''' psName so the dialog can see which layout it is editing.
    ''' </summary>
    Public Sub SetPtSettings(ByRef PtS As PrintSettings, Optional psName As String = "")
        Try
            Dim psd As New pSetDialog
            psd.Tag = psName
            With psd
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
                ' The two options are filled as a pair from one Boolean, and on return only pX is
                ' read back, so pY has no effect of its own.
                .pY.Checked = Not PtS.PXY
                .pCopys.Text = PtS.Copys
            End With
            If psd.ShowDialog = DialogResult.OK Then
                With PtS
                    .PrintName = psd.pPrinters.Text
                    .PName = psd.pName.Text
                    ' The assignments run in order and a non-numeric field throws part-way
                    ' through, so fields assigned before the bad one keep their new values. The
                    ' exception ends up in the message box below.
                    .PWidth = CInt(psd.pWidth.Text)
                    .PHeight = CInt(psd.pHeight.Text)
                    .PTop = CInt(psd.pTop.Text)
                    .PBottom = CInt(psd.pBottom.Text)
                    .PLeft = CInt(psd.pLeft.Text)
                    .PRight = CInt(psd.pRight.Text)
                    .PIsCut = psd.chbCut.Checked
                    .PLeftRight = CInt(psd.pCut.Text)
                    .PXY = psd.pX.Checked
                    ' CShort also throws for a value outside -32768 to 32767, with the same
                    ' partial-update result.
                    .Copys = CShort(psd.pCopys.Text)
                End With
            End If
            psd.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, , "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the row whose first column equals ptName, or appends one, and then rewrites the
    ''' whole file. If the file is missing or unreadable, ReadXml throws and nothing is saved apart
    ''' from the message box.
    ''' </summary>
    Public Sub SavaPtset(ptName As String, psSet As PrintSettings)
        Try
            Dim xmlPath As String = GetAppPath(True) & "bin\PrintSet.xml"
            Dim dt As New Data.DataTable("页面设置库")
            ' A DataTable can't infer its columns from plain XML, so this read depends on the
            ' schema that NewPtset and this method write with XmlWriteMode.WriteSchema.
            dt.ReadXml(xmlPath)
            Dim Row As DataRow = FindPtset(ptName, dt)
            If Row Is Nothing Then
                ' Rows.Add() appends an empty row, which the index assignments below then fill.
                Row = dt.Rows.Add()
            End If
            Row(0) = ptName
            With psSet
                Row(1) = .PrintName
                Row(2) = .PName
                Row(3) = .PWidth
                Row(4) = .PHeight
                Row(5) = .PTop
                Row(6) = .PBottom
                Row(7) = .PLeft
                Row(8) = .PRight
                ' Booleans are stored as 1 or 0. ReadPtset turns them back with CBool, which reads
                ' "1" as True and "0" as False.
                Row(9) = IIf(.PIsCut, 1, 0)
                Row(10) = .PLeftRight
                Row(11) = IIf(.PXY, 1, 0)
                Row(12) = .Copys

            End With
            ' The table is written to the same path it was read from, with its schema, so the next
            ' ReadXml can rebuild the columns.
            dt.WriteXml(GetAppPath(True) & "bin\PrintSet.xml", XmlWriteMode.WriteSchema, True)
            MsgBox("保存完成")
        Catch ex As Exception
            MsgBox(ex.Message, , "温馨提示")
        End Try
    End Sub

    ''' <summary>
    ''' Creates or overwrites the settings file with the thirteen columns that SavaPtset and
    ''' ReadPtset address by index, and drops any layouts saved before.
    ''' </summary>
    Public Sub NewPtset()
        Dim dt As New System.Data.DataTable("页面设置库")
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
        ' The single placeholder row has an empty ID and zeros everywhere else, so the file is
        ' never empty of rows. Only a lookup for an empty name would match it.
        Dim row As DataRow = dt.Rows.Add()
        row(0) = ""
        row(1) = "0"
        row(2) = "0"
        row(3) = "0"
        row(4) = "0"
        row(5) = "0"
        row(6) = "0"
        row(7) = "0"
        row(8) = "0"
        row(9) = "0"
        row(10) = "0"
        row(11) = "0"
        row(12) = "0"
        ' Unlike SavaPtset, the file is written here without a message or error handling, so a
        ' write failure reaches the caller.
        dt.WriteXml(GetAppPath(True) & "bin\PrintSet.xml", XmlWriteMode.WriteSchema, False)
    End Sub

    ''' <summary>
    ''' 查找一个页面设置.失败则返回NULL
    ''' </summary>
    ''' <param name="ptsetName">设置名称</param>
    Public Function FindPtset(ByVal ptsetName As String, dt As DataTable) As DataRow
        ' A linear scan that returns the first row whose first column matches. If two rows share a
        ' name, later ones are never found. The loop variable is declared outside the loop so it
        ' still holds the matched row after Exit For.
        Dim row As DataRow
        Dim findit As Boolean = False
        For Each row In dt.Rows
            ' row(0) is an Object, so this is a late-bound comparison between its value and the
            ' string.
            If row(0) = ptsetName Then
                findit = True
                Exit For
            End If
        Next
        If findit Then
            Return row
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the file was read and a row with ptName exists. When it returns
    ''' False, psSet has not been touched, and LoadPaper relies on that before applying its
    ''' defaults.
    ''' </summary>
    Public Function ReadPtset(ptName As String, ByRef psSet As PrintSettings) As Boolean
        Dim xmlPath As String = GetAppPath(True) & "bin\PrintSet.xml"
        Dim dt As New Data.DataTable("页面设置库")
        Try
            dt.ReadXml(xmlPath)
        Catch ex As Exception
            Return False
        End Try
        ' Only the file read is inside Try; a found row with a value that can't be converted
        ' throws to the caller after the earlier fields are already assigned.
        Dim psrow As DataRow = FindPtset(ptName, dt)
        If psrow IsNot Nothing Then
            With psSet
                .PrintName = psrow(1)
                .PName = psrow(2)
                .PWidth = CInt(psrow(3))
                .PHeight = CInt(psrow(4))
                .PTop = CInt(psrow(5))
                .PBottom = CInt(psrow(6))
                .PLeft = CInt(psrow(7))
                .PRight = CInt(psrow(8))
                ' The text "1" or "0" stored by SavaPtset converts to True or False here.
                .PIsCut = CBool(psrow(9))
                .PLeftRight = CInt(psrow(10))
                .PXY = CBool(psrow(11))
                .Copys = CShort(psrow(12))
            End With
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取程序根目录
    ''' </summary>
    ''' <param name="youHouZhui">是否已反斜杠(\)结尾</param>
    Public Function GetAppPath(Optional youHouZhui As Boolean = True) As String
        ' True returns the application base folder, which the doc comment describes as ending in a
        ' backslash, and every caller here appends "bin\PrintSet.xml" straight after it. False
        ' returns the startup path.
        Dim path As String
        Try
            If youHouZhui Then
                path = AppDomain.CurrentDomain.SetupInformation.ApplicationBase
            Else
                path = Application.StartupPath()
            End If
        Catch ex As Exception
            ' On failure the result is an empty string, so the callers' path becomes the relative
            ' "bin\PrintSet.xml", resolved against the current directory.
            path = ""
        End Try
        Return path
    End Function
End Module
