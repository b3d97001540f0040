Imports MeldelixAddProject
Imports YGPrintSettings
Imports YGSetPrinter

''' <summary>
''' Tests saving and reading page settings through PrintModule, SetPrinter and pSetDialog, each test
''' starting with no saved file.
''' </summary>
Public Class PageSettingsTests

    <SetUp>
    Public Sub NoSavedSettings()
        ' Deleting the file before every test keeps one test's saved settings out of the next.
        File.Delete(PrintSetXml())
        ' 如程序启动时一样,补上 Mono 所缺的打印成员;这里的对话框不经主窗口打开
        MonoPrinting.Patches.Apply()
    End Sub

    ''' <summary>
    ''' Every field gets a different value, so any mix-up shows on reading back; width and
    ''' orientation vary per test.
    ''' </summary>
    Private Shared Function Layout(width As Integer, xy As Boolean) As PrintSettings
        Return New PrintSettings With {.PrintName = "PDF", .PName = "A3", .PWidth = width, .PHeight = 420, .PTop = 5,
            .PBottom = 6, .PLeft = 7, .PRight = 8, .PIsCut = True, .PLeftRight = 9, .PXY = xy, .Copys = 3}
    End Function

    <Test>
    Public Sub PrintModuleSavesAndReadsBack()
        Dim ygPath = Path.GetDirectoryName(PrintSetXml())
        Directory.CreateDirectory(ygPath)
        PrintModule.NewPtset()
        PrintModule.LoadPaper("pA4hx")
        ' These are the fresh defaults for pA4hx: height 297 and landscape.
        Assert.That(PrintModule.pA4hx.PHeight, [Is].EqualTo(297))
        Assert.That(PrintModule.pA4hx.PXY, [Is].True)
        ' Answering returns the message texts shown during the call; a save shows exactly one,
        ' 保存完成.
        Assert.That(Answering(Sub() PrintModule.SavaPtset("pA3sx", Layout(297, False))), [Is].EqualTo({"保存完成"}))
        PrintModule.LoadPaper("pA3sx")
        ' The saved pA3sx values come back through LoadPaper: width 297, cut on and 3 copies.
        Assert.That(PrintModule.pA3sx.PWidth, [Is].EqualTo(297))
        Assert.That(PrintModule.pA3sx.PIsCut, [Is].True)
        Assert.That(PrintModule.pA3sx.Copys, [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub SetPrinterSavesAndReadsBack()
        Directory.CreateDirectory(Path.GetDirectoryName(PrintSetXml()))
        Dim p As New SetPrinter
        p.NewPtset()
        p.LoadPaper()
        Assert.That(p.PA3hx.PHeight, [Is].EqualTo(420))
        Assert.That(p.PA4hx.PXY, [Is].True)
        Assert.That(Answering(Sub() p.SavaPtset("pA4sx", Layout(300, True))), [Is].EqualTo({"保存完成"}))
        ' A second SetPrinter reads what the first one saved, so the values travel through the
        ' file.
        Dim q As New SetPrinter
        q.LoadPaper("pA4sx")
        Assert.That(q.PA4sx.PWidth, [Is].EqualTo(300))
        Assert.That(q.PA4sx.PXY, [Is].True)
        Assert.That(q.PA4sx.PLeftRight, [Is].EqualTo(9))
    End Sub

    <Test>
    Public Sub SavingWithoutSettingsFileShowsError()
        ' SetUp deleted the file and nothing recreated it, so the save reports one message that is
        ' not the success text.
        Dim texts = Answering(Sub() PrintModule.SavaPtset("pA4hx", Layout(1, False)))
        Assert.That(texts, Has.Count.EqualTo(1))
        Assert.That(texts(0), [Is].Not.EqualTo("保存完成"))
    End Sub

    <Test>
    Public Sub DialogSavedDefaultComesBackAfterRestart()
        Using f As New ygslgjMain
            f.Show()
            Dim texts = Answering(Sub() f.tsbPageSet.PerformClick(),
                Sub(d)
                    ' The page-setup dialog opens modally; the width and copies typed in are
                    ' saved, and then the dialog is cancelled, yet the saved values must persist.
                    Dim psd = DirectCast(d, pSetDialog)
                    psd.pWidth.Text = "250"
                    psd.pCopys.Value = 4
                    Answering(Sub() psd.bnt_save.PerformClick())
                    psd.Cancel_Button.PerformClick()
                End Sub)
        End Using
        ' Clearing pA4hx makes the next Load's values come from the file alone.
        PrintModule.pA4hx = New PrintSettings
        Using f As New ygslgjMain
            f.Show()
            Assert.That(PrintModule.ptSets.PWidth, [Is].EqualTo(250))
            Assert.That(PrintModule.ptSets.Copys, [Is].EqualTo(4))
        End Using
    End Sub

    <Test>
    Public Sub DialogChecksFieldsBeforeOk()
        ' The checks run in order: printer, paper width, then cut width; each failure shows one
        ' message and leaves DialogResult None, and OK succeeds once all fields are valid.
        Using d As New pSetDialog
            d.Show()
            d.pPrinters.Text = ""
            Assert.That(Answering(Sub() d.OK_Button.PerformClick()), [Is].EqualTo({"打印机不能为空"}))
            d.pPrinters.Text = "PDF"
            d.pName.Text = "A4"
            d.pWidth.Text = "宽"
            Assert.That(Answering(Sub() d.OK_Button.PerformClick()), [Is].EqualTo({"纸张宽必须为数值"}))
            d.pWidth.Text = "210"
            d.pCut.Text = "x"
            Assert.That(Answering(Sub() d.bnt_save.PerformClick()), [Is].EqualTo({"切边宽度必须为数值"}))
            Assert.That(d.DialogResult, [Is].EqualTo(DialogResult.None))
            d.pCut.Text = "11"
            d.OK_Button.PerformClick()
            Assert.That(d.DialogResult, [Is].EqualTo(DialogResult.OK))
        End Using
    End Sub

    <Test>
    Public Sub DialogListsPrinterPapersInMillimetres()
        Using d As New pSetDialog
            d.Show()
            ' The PDF printer's A3 paper is listed, with its size given in mm as 297 by 420.
            Assert.That(d.pPrinters.Items, Does.Contain("PDF"))
            d.pPrinters.SelectedItem = "PDF"
            d.pName.Text = "A3"
            Assert.That(d.pName.SelectedValue, [Is].Not.Null)
            Assert.That(d.pWidth.Text, [Is].EqualTo("297"))
            Assert.That(d.pHeight.Text, [Is].EqualTo("420"))
        End Using
    End Sub
End Class
