Imports System.Text
Imports MeldelixAddProject

''' <summary>
''' Tests of the main form's grid: typed formulas, text files opened into it, and DeleteBeiZhu.
''' </summary>
Public Class MainFormTests

    <Test>
    Public Sub TypedFormulasSetQuantities()
        Using f As New ygslgjMain
            ' Show runs the Load handler, which builds the columns.
            f.Show()
            Dim g = f.DataGridView1
            Assert.That(g.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText),
                        [Is].EqualTo({"文字1", "文字2", "楼层", "部位", "编号", "名称", "规格", "单位", "公式", "系数", "数量", "预留量", "合计"}))
            For Each typed In {"2*3[长]", "2*(3"}.Select(Function(text, i) (text, i))
                ' Each formula is typed on the new row through the editing control, the path that
                ' reads EditedFormattedValue.
                g.CurrentCell = g.Rows(g.NewRowIndex).Cells("公式")
                g.BeginEdit(True)
                g.EditingControl.Text = typed.text
                g.EndEdit()
            Next
            ' The note [长] is dropped before evaluation, giving 2*3 = 6.
            Assert.That(g.Rows(0).Cells("数量").Value, [Is].EqualTo("6"))
            Assert.That(g.Rows(1).Cells("数量").Value, [Is].EqualTo("(公式错误)"))
        End Using
    End Sub

    <Test>
    Public Sub OpenedFileFillsSheetInEitherEncoding()
        Dim withBom = Path.GetTempFileName()
        Dim plain = Path.GetTempFileName()
        File.WriteAllText(withBom, "一层" & vbTab & "柱" & vbCrLf & "二层" & vbTab & "梁" & vbCrLf, New UTF8Encoding(True))
        File.WriteAllText(plain, "A1" & vbTab & "B1" & vbLf, Encoding.Default)
        ' GetEncoding tells a file with a UTF-8 BOM apart from one without.
        Assert.That(Module1.GetEncoding(withBom), [Is].EqualTo(Encoding.UTF8))
        Assert.That(Module1.GetEncoding(plain), [Is].EqualTo(Encoding.Default))
        Using f As New ygslgjMain
            f.Show()
            f.OpenTextFile(withBom)
            f.OpenTextFile(plain)
            Dim g = f.DataGridView1
            Assert.That(g.Rows(0).Cells(0).Value, [Is].EqualTo("一层"))
            Assert.That(g.Rows(1).Cells(1).Value, [Is].EqualTo("梁"))
            Assert.That(g.Rows(2).Cells(0).Value, [Is].EqualTo("A1"))
            ' The second file's row follows the first two, and the placeholder new row is not
            ' counted.
            Assert.That(g.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow), [Is].EqualTo(3))
        End Using
    End Sub

    <Test>
    Public Sub DeleteBeiZhuDropsBracketedNotes()
        Assert.That(DeleteBeiZhu("a[x]b[y]c"), [Is].EqualTo("abc"))
        Assert.That(DeleteBeiZhu("2*3"), [Is].EqualTo("2*3"))
        Assert.That(DeleteBeiZhu(Nothing), [Is].EqualTo(""))
        ' Any stray, unclosed or nested bracket makes the whole result empty.
        Assert.That(DeleteBeiZhu("2]*3"), [Is].EqualTo(""))
        Assert.That(DeleteBeiZhu("]2[*3"), [Is].EqualTo(""))
        Assert.That(DeleteBeiZhu("2[x*3"), [Is].EqualTo(""))
        Assert.That(DeleteBeiZhu("2[[x]]*3"), [Is].EqualTo(""))
    End Sub
End Class
