''' <summary>
''' Shows a dialog that, on load, checks the CheckedListBox2 entries whose 1-based positions were
''' passed to the constructor. It closes with OK only when TextBox1 holds a numeric value, and with
''' Cancel otherwise.
''' </summary>
Public Class Dialog1
    Dim _CheckedLists As List(Of Integer)
    Public Sub New(ByVal CheckedLists As List(Of Integer))
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _CheckedLists = CheckedLists
    End Sub


    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        If Not IsNumeric(TextBox1.Text) Then
            MsgBox("请输入数值", , "温馨提示")
            Return
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each item In _CheckedLists
            ' Positions are 1-based, so a 0 or a value past the item count throws.
            CheckedListBox2.SetItemChecked(item - 1, True)
        Next
    End Sub
End Class
