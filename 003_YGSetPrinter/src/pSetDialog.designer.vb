<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pSetDialog
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pPrinters = New System.Windows.Forms.ComboBox()
        Me.pName = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pTop = New System.Windows.Forms.TextBox()
        Me.pBottom = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pLeft = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pRight = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chbCut = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pCopys = New System.Windows.Forms.NumericUpDown()
        Me.pCut = New System.Windows.Forms.ComboBox()
        Me.pHeight = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pWidth = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.G1 = New System.Windows.Forms.GroupBox()
        Me.G2 = New System.Windows.Forms.GroupBox()
        Me.G3 = New System.Windows.Forms.GroupBox()
        Me.G4 = New System.Windows.Forms.GroupBox()
        Me.pX = New System.Windows.Forms.RadioButton()
        Me.pY = New System.Windows.Forms.RadioButton()
        Me.bnt_save = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pCopys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.G1.SuspendLayout()
        Me.G2.SuspendLayout()
        Me.G3.SuspendLayout()
        Me.G4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(239, 514)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 28)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "打印机:"
        '
        'pPrinters
        '
        Me.pPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pPrinters.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.pPrinters.FormattingEnabled = True
        Me.pPrinters.Location = New System.Drawing.Point(79, 24)
        Me.pPrinters.Name = "pPrinters"
        Me.pPrinters.Size = New System.Drawing.Size(321, 22)
        Me.pPrinters.TabIndex = 2
        '
        'pName
        '
        Me.pName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pName.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.pName.FormattingEnabled = True
        Me.pName.ItemHeight = 14
        Me.pName.Items.AddRange(New Object() {"A4横向 297*210", "A4竖向 210*297", "A3横向 297*420", "A3竖向 420*297", "连续纸241整张横 280*241", "连续纸241整张竖 241*280", "连续纸241宽1/2横 140*241", "连续纸241宽1/2竖 241*140", "连续纸241宽1/3横 93*241", "连续纸241宽1/3竖 241*93"})
        Me.pName.Location = New System.Drawing.Point(79, 33)
        Me.pName.Name = "pName"
        Me.pName.Size = New System.Drawing.Size(321, 22)
        Me.pName.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "纸张类型:"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "页边距:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(77, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "上(mm)"
        '
        'pTop
        '
        Me.pTop.Location = New System.Drawing.Point(124, 28)
        Me.pTop.Name = "pTop"
        Me.pTop.Size = New System.Drawing.Size(95, 21)
        Me.pTop.TabIndex = 8
        Me.pTop.Text = "15"
        '
        'pBottom
        '
        Me.pBottom.Location = New System.Drawing.Point(305, 28)
        Me.pBottom.Name = "pBottom"
        Me.pBottom.Size = New System.Drawing.Size(95, 21)
        Me.pBottom.TabIndex = 10
        Me.pBottom.Text = "15"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(258, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "下(mm)"
        '
        'pLeft
        '
        Me.pLeft.Location = New System.Drawing.Point(124, 66)
        Me.pLeft.Name = "pLeft"
        Me.pLeft.Size = New System.Drawing.Size(95, 21)
        Me.pLeft.TabIndex = 12
        Me.pLeft.Text = "20"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(77, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "左(mm)"
        '
        'pRight
        '
        Me.pRight.Location = New System.Drawing.Point(305, 66)
        Me.pRight.Name = "pRight"
        Me.pRight.Size = New System.Drawing.Size(95, 21)
        Me.pRight.TabIndex = 14
        Me.pRight.Text = "20"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(258, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "右(mm)"
        '
        'chbCut
        '
        Me.chbCut.AutoSize = True
        Me.chbCut.Location = New System.Drawing.Point(79, 109)
        Me.chbCut.Name = "chbCut"
        Me.chbCut.Size = New System.Drawing.Size(162, 16)
        Me.chbCut.TabIndex = 17
        Me.chbCut.Text = "启用左右两侧切线宽(mm):"
        Me.chbCut.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(262, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 12)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "打印份数:"
        '
        'pCopys
        '
        Me.pCopys.Location = New System.Drawing.Point(326, 34)
        Me.pCopys.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.pCopys.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.pCopys.Name = "pCopys"
        Me.pCopys.Size = New System.Drawing.Size(56, 21)
        Me.pCopys.TabIndex = 19
        Me.pCopys.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'pCut
        '
        Me.pCut.FormattingEnabled = True
        Me.pCut.Items.AddRange(New Object() {"11", "0"})
        Me.pCut.Location = New System.Drawing.Point(238, 107)
        Me.pCut.Name = "pCut"
        Me.pCut.Size = New System.Drawing.Size(74, 20)
        Me.pCut.TabIndex = 20
        '
        'pHeight
        '
        Me.pHeight.Enabled = False
        Me.pHeight.Location = New System.Drawing.Point(305, 77)
        Me.pHeight.Name = "pHeight"
        Me.pHeight.Size = New System.Drawing.Size(95, 21)
        Me.pHeight.TabIndex = 25
        Me.pHeight.Text = "297"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(258, 81)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 12)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "高(mm)"
        '
        'pWidth
        '
        Me.pWidth.Enabled = False
        Me.pWidth.Location = New System.Drawing.Point(124, 77)
        Me.pWidth.Name = "pWidth"
        Me.pWidth.Size = New System.Drawing.Size(95, 21)
        Me.pWidth.TabIndex = 23
        Me.pWidth.Text = "210"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(77, 81)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 12)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "宽(mm)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(19, 81)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 12)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "纸张尺寸:"
        '
        'G1
        '
        Me.G1.Controls.Add(Me.pPrinters)
        Me.G1.Controls.Add(Me.Label1)
        Me.G1.Location = New System.Drawing.Point(12, 15)
        Me.G1.Name = "G1"
        Me.G1.Size = New System.Drawing.Size(415, 58)
        Me.G1.TabIndex = 26
        Me.G1.TabStop = False
        Me.G1.Text = "使用的打印机"
        '
        'G2
        '
        Me.G2.Controls.Add(Me.pHeight)
        Me.G2.Controls.Add(Me.Label9)
        Me.G2.Controls.Add(Me.pWidth)
        Me.G2.Controls.Add(Me.Label10)
        Me.G2.Controls.Add(Me.Label11)
        Me.G2.Controls.Add(Me.pName)
        Me.G2.Controls.Add(Me.Label2)
        Me.G2.Location = New System.Drawing.Point(12, 90)
        Me.G2.Name = "G2"
        Me.G2.Size = New System.Drawing.Size(415, 121)
        Me.G2.TabIndex = 27
        Me.G2.TabStop = False
        Me.G2.Text = "纸张类型及尺寸"
        '
        'G3
        '
        Me.G3.Controls.Add(Me.pCut)
        Me.G3.Controls.Add(Me.chbCut)
        Me.G3.Controls.Add(Me.pRight)
        Me.G3.Controls.Add(Me.Label7)
        Me.G3.Controls.Add(Me.pLeft)
        Me.G3.Controls.Add(Me.Label6)
        Me.G3.Controls.Add(Me.pBottom)
        Me.G3.Controls.Add(Me.Label5)
        Me.G3.Controls.Add(Me.pTop)
        Me.G3.Controls.Add(Me.Label4)
        Me.G3.Controls.Add(Me.Label3)
        Me.G3.Location = New System.Drawing.Point(12, 237)
        Me.G3.Name = "G3"
        Me.G3.Size = New System.Drawing.Size(415, 156)
        Me.G3.TabIndex = 28
        Me.G3.TabStop = False
        Me.G3.Text = "页边距"
        '
        'G4
        '
        Me.G4.Controls.Add(Me.pX)
        Me.G4.Controls.Add(Me.pY)
        Me.G4.Controls.Add(Me.pCopys)
        Me.G4.Controls.Add(Me.Label8)
        Me.G4.Location = New System.Drawing.Point(12, 414)
        Me.G4.Name = "G4"
        Me.G4.Size = New System.Drawing.Size(420, 76)
        Me.G4.TabIndex = 29
        Me.G4.TabStop = False
        Me.G4.Text = "打印方向与份数"
        '
        'pX
        '
        Me.pX.AutoSize = True
        Me.pX.Location = New System.Drawing.Point(136, 36)
        Me.pX.Name = "pX"
        Me.pX.Size = New System.Drawing.Size(65, 16)
        Me.pX.TabIndex = 27
        Me.pX.TabStop = True
        Me.pX.Text = "横向 →"
        Me.pX.UseVisualStyleBackColor = True
        '
        'pY
        '
        Me.pY.AutoSize = True
        Me.pY.Location = New System.Drawing.Point(53, 36)
        Me.pY.Name = "pY"
        Me.pY.Size = New System.Drawing.Size(65, 16)
        Me.pY.TabIndex = 26
        Me.pY.TabStop = True
        Me.pY.Text = "竖向 ↑"
        Me.pY.UseVisualStyleBackColor = True
        '
        'bnt_save
        '
        Me.bnt_save.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bnt_save.Location = New System.Drawing.Point(33, 501)
        Me.bnt_save.Name = "bnt_save"
        Me.bnt_save.Size = New System.Drawing.Size(81, 25)
        Me.bnt_save.TabIndex = 30
        Me.bnt_save.Text = "保存为默认"
        '
        'pSetDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(442, 562)
        Me.Controls.Add(Me.bnt_save)
        Me.Controls.Add(Me.G4)
        Me.Controls.Add(Me.G3)
        Me.Controls.Add(Me.G2)
        Me.Controls.Add(Me.G1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pSetDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "打印设置"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.pCopys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.G1.ResumeLayout(False)
        Me.G1.PerformLayout()
        Me.G2.ResumeLayout(False)
        Me.G2.PerformLayout()
        Me.G3.ResumeLayout(False)
        Me.G3.PerformLayout()
        Me.G4.ResumeLayout(False)
        Me.G4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents G1 As System.Windows.Forms.GroupBox
    Friend WithEvents G2 As System.Windows.Forms.GroupBox
    Friend WithEvents G4 As System.Windows.Forms.GroupBox
    Public WithEvents OK_Button As System.Windows.Forms.Button
    Public WithEvents Cancel_Button As System.Windows.Forms.Button
    Public WithEvents pPrinters As System.Windows.Forms.ComboBox
    Public WithEvents pName As System.Windows.Forms.ComboBox
    Public WithEvents pTop As System.Windows.Forms.TextBox
    Public WithEvents pBottom As System.Windows.Forms.TextBox
    Public WithEvents pLeft As System.Windows.Forms.TextBox
    Public WithEvents pRight As System.Windows.Forms.TextBox
    Public WithEvents chbCut As System.Windows.Forms.CheckBox
    Public WithEvents pCopys As System.Windows.Forms.NumericUpDown
    Public WithEvents pCut As System.Windows.Forms.ComboBox
    Public WithEvents pHeight As System.Windows.Forms.TextBox
    Public WithEvents pWidth As System.Windows.Forms.TextBox
    Public WithEvents pX As System.Windows.Forms.RadioButton
    Public WithEvents pY As System.Windows.Forms.RadioButton
    Public WithEvents bnt_save As System.Windows.Forms.Button
    Public WithEvents G3 As System.Windows.Forms.GroupBox
End Class
