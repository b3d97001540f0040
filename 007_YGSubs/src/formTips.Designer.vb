<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class formTips
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Lbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lbl
        '
        Me.Lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lbl.Name = "Lbl"
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'formTips
        '
        Me.ClientSize = New System.Drawing.Size(240, 60)
        Me.Controls.Add(Me.Lbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "formTips"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "提示"
        Me.ResumeLayout(False)
    End Sub

    Public WithEvents Lbl As System.Windows.Forms.Label
End Class
