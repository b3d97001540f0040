Imports YGPrintSettings
Imports YGSetPrinter

Public Class MyPrinter

    ''' <summary>
    ''' Reflection handles for the preview control's non-public scroll position, set once in
    ''' MyPrinter_Load and read by PreviewPosition and SetPreviewPosition, which use the scroll bars
    ''' whenever a handle is Nothing.
    ''' </summary>
    Dim m_Position As System.Reflection.FieldInfo
    Dim m_SetPositionMethod As System.Reflection.MethodInfo

    ''' <summary>
    ''' Drag-to-pan state: isMouseDown gates MouseMove, dragStart is the press point in control
    ''' coordinates, curPos is the scroll position captured at press, and endPosition is the latest
    ''' pointer point.
    ''' </summary>
    Dim isMouseDown As Boolean
    Dim dragStart As System.Drawing.Point
    Dim endPosition As System.Drawing.Point
    Dim curPos As System.Drawing.Point

    ''' <summary>
    ''' Setting ptSet keeps the caller's object in _ptSet and builds a new PrintSettings in iptSet,
    ''' field by field; the settings dialog edits only iptSet, so the object passed in is left
    ''' unchanged.
    ''' </summary>
    Public Property ptSet() As PrintSettings
        Get
            Return _ptSet
        End Get
        Set(ByVal value As PrintSettings)
            _ptSet = value
            iptSet = New PrintSettings
            iptSet.PrintName = _ptSet.PrintName
            iptSet.PName = _ptSet.PName
            iptSet.PWidth = _ptSet.PWidth
            iptSet.PHeight = _ptSet.PHeight
            iptSet.PLeft = _ptSet.PLeft
            iptSet.PRight = _ptSet.PRight
            iptSet.PTop = _ptSet.PTop
            iptSet.PBottom = _ptSet.PBottom
            iptSet.PIsCut = _ptSet.PIsCut
            iptSet.PLeftRight = _ptSet.PLeftRight
            iptSet.PXY = _ptSet.PXY
            iptSet.Copys = _ptSet.Copys
        End Set
    End Property
    ''' <summary>
    ''' Working copy read and written by ToolStripButton4_Click; it stays Nothing until ptSet is
    ''' assigned.
    ''' </summary>
    Private iptSet As PrintSettings
    Private _ptSet As PrintSettings
    Private _PrintDoc As System.Drawing.Printing.PrintDocument

    Private Sub MyPrinter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '获取字段“position”，该字段用于存放PrintPreviewControl的当前位置
        Dim previewControlType As Type = GetType(PrintPreviewControl)
        ' Looks up the preview control's private scroll position by name. GetField and GetMethod
        ' return Nothing when no such member exists, as on Mono; the drag handlers then move the
        ' control's scroll bars instead (PreviewPosition).
        m_Position = previewControlType.GetField("position", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.ExactBinding)
        m_SetPositionMethod = previewControlType.GetMethod("SetPositionNoInvalidate", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.ExactBinding)

        AddHandler PrintPreviewControl1.MouseWheel, AddressOf PrintPreviewControl1_MouseWheel
        AddHandler PrintPreviewControl1.Click, AddressOf PrintPreviewControl1_Click
        AddHandler PrintPreviewControl1.MouseDown, AddressOf PrintPreviewControl1_MouseDown
        AddHandler PrintPreviewControl1.MouseUp, AddressOf PrintPreviewControl1_MouseUp
        AddHandler PrintPreviewControl1.MouseMove, AddressOf PrintPreviewControl1_MouseMove


        ' Wheel events that reach the form itself go to the same zoom handler.
        AddHandler MyBase.MouseWheel, AddressOf PrintPreviewControl1_MouseWheel
    End Sub

    ''' <summary>
    ''' ptSet must be assigned before this call, because the tooltip reads _ptSet.PrintName. Each
    ''' call adds another pair of handlers to the document it is given.
    ''' </summary>
    Public Sub LoadDoc(ByRef PrintDoc As System.Drawing.Printing.PrintDocument)
        _PrintDoc = PrintDoc
        ' 页码列表随每次排版重建,一页一项
        AddHandler PrintDoc.BeginPrint, Sub() Tsb3.Items.Clear()
        ' Items are 1-based page numbers: on the third PrintPage event Count is 2, so 3 is added.
        AddHandler PrintDoc.PrintPage, Sub() Tsb3.Items.Add(Tsb3.Items.Count + 1)
        ' Assigning Document makes the preview control lay out the pages, which raises BeginPrint
        ' and PrintPage and so fills Tsb3.
        PrintPreviewControl1.Document = PrintDoc
        ToolStripButton2.ToolTipText = "当前打印机：" & _ptSet.PrintName
    End Sub


    ''' <summary>
    ''' Opens the settings dialog filled from iptSet, with width, height, orientation, G3 and save
    ''' disabled. On OK it copies the values back into iptSet and pushes printer, copies, paper
    ''' size, zero margins and orientation onto the shared PrintDocument.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Try
            Dim dlgset As New pSetDialog
            With dlgset
                .pWidth.Enabled = False
                .pHeight.Enabled = False
                .G3.Enabled = False
                .pY.Enabled = False
                .pX.Enabled = False
                .bnt_save.Enabled = False
                .pPrinters.Text = iptSet.PrintName
                .pName.Text = iptSet.PName
                .pWidth.Text = iptSet.PWidth
                .pHeight.Text = iptSet.PHeight
                .pTop.Text = iptSet.PTop
                .pBottom.Text = iptSet.PBottom
                .pLeft.Text = iptSet.PLeft
                .pRight.Text = iptSet.PRight
                .chbCut.Checked = iptSet.PIsCut
                .pCut.Text = iptSet.PLeftRight
                .pX.Checked = iptSet.PXY
                .pY.Checked = Not iptSet.PXY
                .pCopys.Text = iptSet.Copys
            End With

            If dlgset.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                With iptSet
                    .PrintName = dlgset.pPrinters.Text
                    .PName = dlgset.pName.Text
                    ' CInt and CShort throw on non-numeric text. The Catch then shows the
                    ' exception, and any iptSet fields assigned before the failing one keep their
                    ' new values.
                    .PWidth = CInt(dlgset.pWidth.Text)
                    .PHeight = CInt(dlgset.pHeight.Text)
                    .PTop = CInt(dlgset.pTop.Text)
                    .PBottom = CInt(dlgset.pBottom.Text)
                    .PLeft = CInt(dlgset.pLeft.Text)
                    .PRight = CInt(dlgset.pRight.Text)
                    .PIsCut = dlgset.chbCut.Checked
                    .PLeftRight = CInt(dlgset.pCut.Text)
                    ' PXY true means landscape, as the Landscape assignment below shows; pY was
                    ' shown as its negation.
                    .PXY = dlgset.pX.Checked
                    .Copys = CShort(dlgset.pCopys.Text)
                End With

                With _PrintDoc.PrinterSettings
                    .PrinterName = iptSet.PrintName
                    .Copies = iptSet.Copys
                End With

                With _PrintDoc.DefaultPageSettings
                    ' PaperSize takes its width and height in hundredths of an inch; both values
                    ' go through SMprint.CInch before the Integer conversion.
                    .PaperSize = New System.Drawing.Printing.PaperSize(iptSet.PName, CInt(SMprint.CInch(iptSet.PWidth, False)), CInt(SMprint.CInch(iptSet.PHeight, False)))
                    ' Margins are always zero here; the top, bottom, left and right values held in
                    ' iptSet are not applied to the page settings.
                    .Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
                    .Landscape = iptSet.PXY
                End With

                ' Reassigning the document makes the preview lay out its pages again with the new
                ' page settings.
                PrintPreviewControl1.Document = _PrintDoc
                ToolStripButton2.ToolTipText = "当前打印机：" & iptSet.PrintName
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, , "温馨提示")
        End Try


    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            ' IsValid is false when PrinterName matches no installed printer, so an unknown name
            ' typed into the dialog lands in the Else branch.
            If _PrintDoc.PrinterSettings.IsValid Then
                ' Mono's preview control leaves its own preview controller on the document
                _PrintDoc.PrintController = New System.Drawing.Printing.StandardPrintController
                _PrintDoc.Print()
            Else
                MsgBox("打印机无效")
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , "温馨提示")
        End Try
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Clicks compound: two clicks from 1.0 give 1.21, and one ToolStripButton6 click then
        ' gives 1.089, not 1.1.
        PrintPreviewControl1.Zoom *= 1.1
        '按10%提高Zoom值，你也可以按自己的实情进行改变
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        PrintPreviewControl1.Zoom *= 0.9
        '按10%降低Zoom值
    End Sub

    Private Sub PrintPreviewControl1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            ' Delta is ±120 per wheel notch, so one notch forward scales Zoom by about 1.017 and
            ' one notch back by about 0.983. The empty Catch discards any exception from the Zoom
            ' setter.
            PrintPreviewControl1.Zoom *= 1 + (e.Delta / 7000)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each move is measured from this fixed press point and starting position, so offsets do not
    ''' accumulate from event to event.
    ''' </summary>
    Private Sub PrintPreviewControl1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PrintPreviewControl1.MouseDown
        isMouseDown = True
        dragStart = New Point(e.X, e.Y)
        curPos = PreviewPosition()
    End Sub

    Private Sub PrintPreviewControl1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        isMouseDown = False
        endPosition = New Point(e.X, e.Y)
        ' The offset is press point minus release point. Dragging 50 px right from curPos (100, 0)
        ' gives (50, 0), so the page follows the pointer.
        SetPreviewPosition(New Point(curPos.X + (dragStart.X - endPosition.X), curPos.Y + (dragStart.Y - endPosition.Y)))
    End Sub

    Private Sub PrintPreviewControl1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If isMouseDown Then
            endPosition = New Point(e.X, e.Y)
            SetPreviewPosition(New Point(curPos.X + (dragStart.X - endPosition.X), curPos.Y + (dragStart.Y - endPosition.Y)))
        End If
    End Sub

    Private Sub PrintPreviewControl1_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Taking focus on click lets the control receive wheel zoom afterwards.
        PrintPreviewControl1.Select()
        PrintPreviewControl1.Focus()
    End Sub

    Private Sub TsbT1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbT1.Click
        Try
            ' StartPage is zero-based while Tsb3 shows 1-based numbers, hence the +1; any
            ' exception from stepping past either end is discarded.
            PrintPreviewControl1.StartPage += 1
            Tsb3.Text = PrintPreviewControl1.StartPage + 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TsbT2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbT2.Click
        Try
            PrintPreviewControl1.StartPage -= 1
            Tsb3.Text = PrintPreviewControl1.StartPage + 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Tsb3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb3.Click
    End Sub

    Private Sub Tsb3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb3.SelectedIndexChanged
        Try
            ' SelectedItem is a page number added in LoadDoc; late binding subtracts 1, so item 3
            ' selects StartPage 2.
            PrintPreviewControl1.StartPage = Tsb3.SelectedItem - 1
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MyPrinter_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        PrintPreviewControl1.Refresh()
    End Sub

    ''' <summary>
    ''' 预览的滚动位置。Mono 的预览控件没有 position 与 SetPositionNoInvalidate,位置就是它的两个滚动条
    ''' </summary>
    Private Function PreviewPosition() As Point
        ' GetValue returns Object, which converts implicitly to Point here. Without the reflected
        ' field, the horizontal and vertical scroll bar values serve as X and Y.
        If m_Position IsNot Nothing Then Return m_Position.GetValue(PrintPreviewControl1)
        Return New Point(PreviewScrollBar("hbar").Value, PreviewScrollBar("vbar").Value)
    End Function

    ''' <summary>
    ''' With the reflected method the point is passed through unchanged; otherwise each coordinate
    ''' is written to its scroll bar after clamping.
    ''' </summary>
    Private Sub SetPreviewPosition(p As Point)
        If m_SetPositionMethod IsNot Nothing Then
            m_SetPositionMethod.Invoke(PrintPreviewControl1, New Object() {p})
            Return
        End If
        ' Item1 is the bar and Item2 the wanted coordinate. The value is clamped to Minimum
        ' through Maximum − LargeChange + 1, the largest value scrolling can reach; for example,
        ' Maximum 1000 and LargeChange 300 allow at most 701.
        For Each bar In {(PreviewScrollBar("hbar"), p.X), (PreviewScrollBar("vbar"), p.Y)}
            bar.Item1.Value = Math.Max(bar.Item1.Minimum, Math.Min(bar.Item1.Maximum - bar.Item1.LargeChange + 1, bar.Item2))
        Next
    End Sub

    Private Function PreviewScrollBar(name As String) As ScrollBar
        ' Reads the control's non-public field of the given name ("hbar" or "vbar") by reflection
        ' on every call, with nothing cached.
        Return GetType(PrintPreviewControl).GetField(name, System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).GetValue(PrintPreviewControl1)
    End Function
End Class
