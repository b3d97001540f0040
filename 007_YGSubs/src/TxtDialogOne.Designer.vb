<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TxtDialogOne
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lbl = New System.Windows.Forms.Label()
        Me.tbxText = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.Location = New System.Drawing.Point(12, 12)
        Me.lbl.Name = "lbl"
        '
        'tbxText
        '
        Me.tbxText.Location = New System.Drawing.Point(12, 36)
        Me.tbxText.Name = "tbxText"
        Me.tbxText.Size = New System.Drawing.Size(296, 21)
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(152, 70)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(233, 70)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "取消"
        '
        'TxtDialogOne
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(320, 105)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.tbxText)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TxtDialogOne"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "录入"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public WithEvents lbl As System.Windows.Forms.Label
    Public WithEvents tbxText As System.Windows.Forms.TextBox
    Public WithEvents OK_Button As System.Windows.Forms.Button
    Public WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
