Public Class ygslgjMain

    Private Sub YgslgjMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 表格的列即打印对话框所列的列
        Using dlg As New Dialog1(New List(Of Integer))
            For Each item As String In dlg.CheckedListBox2.Items
                DataGridView1.Columns.Add(item, item)
            Next
        End Using
        ' 页面设置库不存在时先建立,保存为默认才有处可写
        If Not IO.File.Exists(GetAppPath(True) & "bin\PrintSet.xml") Then
            IO.Directory.CreateDirectory(GetAppPath(True) & "bin")
            NewPtset()
        End If
        LoadPaper()
        ptSets = pA4hx
    End Sub

    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If e.RowIndex < 0 OrElse DataGridView1.Columns(e.ColumnIndex).Name <> "公式" Then Return
        Dim row = DataGridView1.Rows(e.RowIndex)
        row.Cells("数量").Value = GsZhi(DeleteBeiZhu(row.Cells("公式").Value))
    End Sub

    Private Sub TsbOpen_Click(sender As Object, e As EventArgs) Handles tsbOpen.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then OpenTextFile(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' 一行一条记录,各字段以Tab分隔,按表格的列序
    ''' </summary>
    Friend Sub OpenTextFile(fileName As String)
        For Each line In ReadFile(fileName).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            DataGridView1.Rows.Add(line.Split(vbTab))
        Next
    End Sub

    Private Sub TsbPageSet_Click(sender As Object, e As EventArgs) Handles tsbPageSet.Click
        SetPtSettings(ptSets, "pA4hx")
    End Sub
End Class
