<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class msgtxt
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pgbDownAll = New System.Windows.Forms.ProgressBar()
        Me.pgbDown = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'pgbDownAll
        '
        Me.pgbDownAll.Location = New System.Drawing.Point(12, 12)
        Me.pgbDownAll.Name = "pgbDownAll"
        Me.pgbDownAll.Size = New System.Drawing.Size(360, 20)
        '
        'pgbDown
        '
        Me.pgbDown.Location = New System.Drawing.Point(12, 42)
        Me.pgbDown.Name = "pgbDown"
        Me.pgbDown.Size = New System.Drawing.Size(360, 20)
        '
        'msgtxt
        '
        Me.ClientSize = New System.Drawing.Size(384, 74)
        Me.Controls.Add(Me.pgbDownAll)
        Me.Controls.Add(Me.pgbDown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "msgtxt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "上传文件"
        Me.ResumeLayout(False)
    End Sub

    Public WithEvents pgbDownAll As System.Windows.Forms.ProgressBar
    Public WithEvents pgbDown As System.Windows.Forms.ProgressBar
End Class
