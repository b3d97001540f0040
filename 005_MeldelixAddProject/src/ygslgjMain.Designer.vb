<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ygslgjMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbPageSet = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrint = New System.Windows.Forms.ToolStripButton()
        Me.tsbExcel = New System.Windows.Forms.ToolStripButton()
        Me.tsbText = New System.Windows.Forms.ToolStripButton()
        Me.tsbForms = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbOpen, Me.tsbPageSet, Me.tsbPrint, Me.tsbExcel, Me.tsbText, Me.tsbForms})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'tsbOpen
        '
        Me.tsbOpen.Image = Global.MeldelixAddProject.My.Resources.expand
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Text = "打开"
        '
        'tsbPageSet
        '
        Me.tsbPageSet.Image = Global.MeldelixAddProject.My.Resources.tools
        Me.tsbPageSet.Name = "tsbPageSet"
        Me.tsbPageSet.Text = "页面设置"
        '
        'tsbPrint
        '
        Me.tsbPrint.Image = Global.MeldelixAddProject.My.Resources.Image53
        Me.tsbPrint.Name = "tsbPrint"
        Me.tsbPrint.Text = "打印"
        '
        'tsbExcel
        '
        Me.tsbExcel.Image = Global.MeldelixAddProject.My.Resources.曲面
        Me.tsbExcel.Name = "tsbExcel"
        Me.tsbExcel.Text = "导出Excel"
        '
        'tsbText
        '
        Me.tsbText.Image = Global.MeldelixAddProject.My.Resources.拾取对象2
        Me.tsbText.Name = "tsbText"
        Me.tsbText.Text = "导出文本"
        '
        'tsbForms
        '
        Me.tsbForms.Image = Global.MeldelixAddProject.My.Resources.刷新
        Me.tsbForms.Name = "tsbForms"
        Me.tsbForms.Text = "打印表单"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "文本文件|*.txt"
        '
        'DataGridView1
        '
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Name = "DataGridView1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "文本文件|*.txt|所有文件|*.*"
        '
        'ygslgjMain
        '
        Me.ClientSize = New System.Drawing.Size(1000, 600)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ygslgjMain"
        Me.Text = "工程量计算"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPageSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents tsbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbText As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbForms As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
