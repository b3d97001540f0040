''' <summary>
''' 录入一行文字的对话框
''' </summary>
Public Class TxtDialogOne

    ''' <summary>
    ''' ShowDialog returns the DialogResult set here; Cancel_Button below returns Cancel the same
    ''' way.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
