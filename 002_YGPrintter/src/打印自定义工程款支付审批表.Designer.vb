<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 打印自定义工程款支付审批表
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(打印自定义工程款支付审批表))
        Me.tbxLeijiYifukuan = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tbxTag = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.rbtNoJiesuan = New System.Windows.Forms.RadioButton()
        Me.rbtIsJiesuan = New System.Windows.Forms.RadioButton()
        Me.tbxBenCiPikuan = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbxWanGongChanzhi = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbxJieSuanJine = New System.Windows.Forms.TextBox()
        Me.tbxHTJine = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbxType = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tbxDate = New System.Windows.Forms.DateTimePicker()
        Me.tbxshenpidanCode = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tbxPikuanCode = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.tbxPJID = New System.Windows.Forms.TextBox()
        Me.tbxWKID = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tbxHTcode = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.tbxLianxiren = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.tbxyifang = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbxjiafang = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tbxdijicifukuang = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.tbxLeijiYingfuKuan = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbxLeijiYifukuan
        '
        Me.tbxLeijiYifukuan.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxLeijiYifukuan.Location = New System.Drawing.Point(469, 181)
        Me.tbxLeijiYifukuan.Name = "tbxLeijiYifukuan"
        Me.tbxLeijiYifukuan.Size = New System.Drawing.Size(257, 21)
        Me.tbxLeijiYifukuan.TabIndex = 53
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(397, 185)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 12)
        Me.Label13.TabIndex = 52
        Me.Label13.Text = "累计已付款"
        '
        'tbxTag
        '
        Me.tbxTag.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxTag.Location = New System.Drawing.Point(469, 213)
        Me.tbxTag.Name = "tbxTag"
        Me.tbxTag.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbxTag.Size = New System.Drawing.Size(256, 26)
        Me.tbxTag.TabIndex = 50
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(409, 221)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(53, 12)
        Me.Label11.TabIndex = 49
        Me.Label11.Text = "备注说明"
        '
        'rbtNoJiesuan
        '
        Me.rbtNoJiesuan.AutoSize = True
        Me.rbtNoJiesuan.Checked = True
        Me.rbtNoJiesuan.Location = New System.Drawing.Point(104, 143)
        Me.rbtNoJiesuan.Name = "rbtNoJiesuan"
        Me.rbtNoJiesuan.Size = New System.Drawing.Size(59, 16)
        Me.rbtNoJiesuan.TabIndex = 44
        Me.rbtNoJiesuan.TabStop = True
        Me.rbtNoJiesuan.Text = "未结算"
        Me.rbtNoJiesuan.UseVisualStyleBackColor = True
        '
        'rbtIsJiesuan
        '
        Me.rbtIsJiesuan.AutoSize = True
        Me.rbtIsJiesuan.Location = New System.Drawing.Point(167, 143)
        Me.rbtIsJiesuan.Name = "rbtIsJiesuan"
        Me.rbtIsJiesuan.Size = New System.Drawing.Size(131, 16)
        Me.rbtIsJiesuan.TabIndex = 45
        Me.rbtIsJiesuan.Text = "已结算,结算金额为:"
        Me.rbtIsJiesuan.UseVisualStyleBackColor = True
        '
        'tbxBenCiPikuan
        '
        Me.tbxBenCiPikuan.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxBenCiPikuan.Location = New System.Drawing.Point(104, 205)
        Me.tbxBenCiPikuan.Name = "tbxBenCiPikuan"
        Me.tbxBenCiPikuan.Size = New System.Drawing.Size(257, 34)
        Me.tbxBenCiPikuan.TabIndex = 43
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(21, 216)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 40
        Me.Label9.Text = "本次申请付款"
        '
        'tbxWanGongChanzhi
        '
        Me.tbxWanGongChanzhi.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxWanGongChanzhi.Location = New System.Drawing.Point(469, 108)
        Me.tbxWanGongChanzhi.Name = "tbxWanGongChanzhi"
        Me.tbxWanGongChanzhi.Size = New System.Drawing.Size(257, 21)
        Me.tbxWanGongChanzhi.TabIndex = 37
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(411, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "完工产值"
        '
        'tbxJieSuanJine
        '
        Me.tbxJieSuanJine.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxJieSuanJine.Location = New System.Drawing.Point(104, 165)
        Me.tbxJieSuanJine.Name = "tbxJieSuanJine"
        Me.tbxJieSuanJine.Size = New System.Drawing.Size(257, 21)
        Me.tbxJieSuanJine.TabIndex = 35
        '
        'tbxHTJine
        '
        Me.tbxHTJine.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxHTJine.Location = New System.Drawing.Point(103, 108)
        Me.tbxHTJine.Name = "tbxHTJine"
        Me.tbxHTJine.Size = New System.Drawing.Size(257, 21)
        Me.tbxHTJine.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(46, 169)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "结算金额"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(45, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "合同总额"
        '
        'tbxType
        '
        Me.tbxType.FormattingEnabled = True
        Me.tbxType.Items.AddRange(New Object() {"进度款", "结算款", "质保金"})
        Me.tbxType.Location = New System.Drawing.Point(104, 68)
        Me.tbxType.Name = "tbxType"
        Me.tbxType.Size = New System.Drawing.Size(257, 20)
        Me.tbxType.TabIndex = 54
        Me.tbxType.Text = "进度款"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(45, 72)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 12)
        Me.Label14.TabIndex = 55
        Me.Label14.Text = "付款类型"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(412, 72)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 12)
        Me.Label16.TabIndex = 55
        Me.Label16.Text = "申请日期"
        '
        'tbxDate
        '
        Me.tbxDate.Location = New System.Drawing.Point(471, 68)
        Me.tbxDate.Name = "tbxDate"
        Me.tbxDate.Size = New System.Drawing.Size(255, 21)
        Me.tbxDate.TabIndex = 58
        '
        'tbxshenpidanCode
        '
        Me.tbxshenpidanCode.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxshenpidanCode.Location = New System.Drawing.Point(103, 30)
        Me.tbxshenpidanCode.Name = "tbxshenpidanCode"
        Me.tbxshenpidanCode.Size = New System.Drawing.Size(144, 21)
        Me.tbxshenpidanCode.TabIndex = 60
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(45, 34)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 12)
        Me.Label17.TabIndex = 59
        Me.Label17.Text = "审核单号"
        '
        'tbxPikuanCode
        '
        Me.tbxPikuanCode.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxPikuanCode.Location = New System.Drawing.Point(357, 30)
        Me.tbxPikuanCode.Name = "tbxPikuanCode"
        Me.tbxPikuanCode.Size = New System.Drawing.Size(144, 21)
        Me.tbxPikuanCode.TabIndex = 62
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(299, 34)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 12)
        Me.Label15.TabIndex = 61
        Me.Label15.Text = "批款单号"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(42, 29)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 12)
        Me.Label18.TabIndex = 31
        Me.Label18.Text = "所属项目"
        '
        'tbxPJID
        '
        Me.tbxPJID.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxPJID.Location = New System.Drawing.Point(106, 25)
        Me.tbxPJID.Name = "tbxPJID"
        Me.tbxPJID.Size = New System.Drawing.Size(620, 21)
        Me.tbxPJID.TabIndex = 34
        '
        'tbxWKID
        '
        Me.tbxWKID.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxWKID.Location = New System.Drawing.Point(106, 62)
        Me.tbxWKID.Name = "tbxWKID"
        Me.tbxWKID.Size = New System.Drawing.Size(620, 21)
        Me.tbxWKID.TabIndex = 64
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(42, 66)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(53, 12)
        Me.Label19.TabIndex = 63
        Me.Label19.Text = "工程名称"
        '
        'tbxHTcode
        '
        Me.tbxHTcode.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxHTcode.Location = New System.Drawing.Point(104, 140)
        Me.tbxHTcode.Name = "tbxHTcode"
        Me.tbxHTcode.Size = New System.Drawing.Size(255, 21)
        Me.tbxHTcode.TabIndex = 66
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(40, 144)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(53, 12)
        Me.Label20.TabIndex = 65
        Me.Label20.Text = "合同编号"
        '
        'tbxLianxiren
        '
        Me.tbxLianxiren.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxLianxiren.Location = New System.Drawing.Point(470, 140)
        Me.tbxLianxiren.Name = "tbxLianxiren"
        Me.tbxLianxiren.Size = New System.Drawing.Size(256, 21)
        Me.tbxLianxiren.TabIndex = 68
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(418, 144)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(41, 12)
        Me.Label21.TabIndex = 67
        Me.Label21.Text = "联系人"
        '
        'tbxyifang
        '
        Me.tbxyifang.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxyifang.Location = New System.Drawing.Point(106, 98)
        Me.tbxyifang.Name = "tbxyifang"
        Me.tbxyifang.Size = New System.Drawing.Size(620, 21)
        Me.tbxyifang.TabIndex = 70
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(54, 102)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(41, 12)
        Me.Label22.TabIndex = 69
        Me.Label22.Text = "供应商"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.tbxjiafang)
        Me.GroupBox1.Controls.Add(Me.tbxyifang)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.tbxLianxiren)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.tbxHTcode)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.tbxWKID)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.tbxPJID)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(743, 215)
        Me.GroupBox1.TabIndex = 71
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "工程信息"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(47, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 72
        Me.Label5.Text = "建设单位"
        '
        'tbxjiafang
        '
        Me.tbxjiafang.FormattingEnabled = True
        Me.tbxjiafang.Location = New System.Drawing.Point(106, 179)
        Me.tbxjiafang.Name = "tbxjiafang"
        Me.tbxjiafang.Size = New System.Drawing.Size(620, 20)
        Me.tbxjiafang.TabIndex = 71
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tbxdijicifukuang)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.tbxPikuanCode)
        Me.GroupBox2.Controls.Add(Me.tbxBenCiPikuan)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.tbxshenpidanCode)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.tbxDate)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.tbxLeijiYifukuan)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.tbxTag)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.rbtNoJiesuan)
        Me.GroupBox2.Controls.Add(Me.rbtIsJiesuan)
        Me.GroupBox2.Controls.Add(Me.tbxLeijiYingfuKuan)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.tbxWanGongChanzhi)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.tbxJieSuanJine)
        Me.GroupBox2.Controls.Add(Me.tbxHTJine)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.tbxType)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 236)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(743, 262)
        Me.GroupBox2.TabIndex = 72
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "付款信息"
        '
        'tbxdijicifukuang
        '
        Me.tbxdijicifukuang.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxdijicifukuang.Location = New System.Drawing.Point(637, 30)
        Me.tbxdijicifukuang.Name = "tbxdijicifukuang"
        Me.tbxdijicifukuang.Size = New System.Drawing.Size(89, 21)
        Me.tbxdijicifukuang.TabIndex = 64
        Me.tbxdijicifukuang.Text = "1"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(568, 34)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(65, 12)
        Me.Label23.TabIndex = 63
        Me.Label23.Text = "第几次批款"
        '
        'tbxLeijiYingfuKuan
        '
        Me.tbxLeijiYingfuKuan.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tbxLeijiYingfuKuan.Location = New System.Drawing.Point(469, 144)
        Me.tbxLeijiYingfuKuan.Name = "tbxLeijiYingfuKuan"
        Me.tbxLeijiYingfuKuan.Size = New System.Drawing.Size(257, 21)
        Me.tbxLeijiYingfuKuan.TabIndex = 39
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(400, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "累计应付款"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(609, 515)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(73, 27)
        Me.Button1.TabIndex = 73
        Me.Button1.Text = "打印预览"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(118, 521)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox1.TabIndex = 74
        Me.CheckBox1.Text = "生成二维码"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        '打印自定义工程款支付审批表
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(766, 560)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "打印自定义工程款支付审批表"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "打印自定义工程款支付审批表"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbxLeijiYifukuan As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tbxTag As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents rbtNoJiesuan As System.Windows.Forms.RadioButton
    Friend WithEvents rbtIsJiesuan As System.Windows.Forms.RadioButton
    Friend WithEvents tbxBenCiPikuan As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbxWanGongChanzhi As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbxJieSuanJine As System.Windows.Forms.TextBox
    Friend WithEvents tbxHTJine As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbxType As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tbxDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents tbxshenpidanCode As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbxPikuanCode As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents tbxPJID As System.Windows.Forms.TextBox
    Friend WithEvents tbxWKID As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents tbxHTcode As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents tbxLianxiren As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tbxyifang As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbxjiafang As System.Windows.Forms.ComboBox
    Friend WithEvents tbxdijicifukuang As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents tbxLeijiYingfuKuan As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
End Class
