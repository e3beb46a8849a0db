<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain1_2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain1_2))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnu文件 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu打开聊天记录文件 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu导出当前记录 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu搜索指定目录 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu退出程序 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu视图 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu字号 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu最大 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu较大 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu正常 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu较小 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu显示方式 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu全部显示 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu分页显示 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu文档 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu首页 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu上一页 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu下一页 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu末页 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu帮助 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu软件赞助 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu关于软件 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu使用帮助 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tBtn打开 = New System.Windows.Forms.ToolStripButton
        Me.tBtn导出 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tBtn上一页 = New System.Windows.Forms.ToolStripButton
        Me.tBtn下一页 = New System.Windows.Forms.ToolStripButton
        Me.tLbl1 = New System.Windows.Forms.ToolStripLabel
        Me.tCbo页码 = New System.Windows.Forms.ToolStripComboBox
        Me.tLbl2 = New System.Windows.Forms.ToolStripLabel
        Me.tBtn分页切换 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tLbl3 = New System.Windows.Forms.ToolStripLabel
        Me.tCboSelf = New System.Windows.Forms.ToolStripComboBox
        Me.tLbl4 = New System.Windows.Forms.ToolStripLabel
        Me.tCboOther = New System.Windows.Forms.ToolStripComboBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.sPgb1 = New System.Windows.Forms.ToolStripProgressBar
        Me.sLbl2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.sLbl1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu文件, Me.mnu视图, Me.mnu文档, Me.mnu帮助})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(735, 25)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnu文件
        '
        Me.mnu文件.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu打开聊天记录文件, Me.mnu导出当前记录, Me.mnu搜索指定目录, Me.mnu退出程序})
        Me.mnu文件.Name = "mnu文件"
        Me.mnu文件.Size = New System.Drawing.Size(58, 21)
        Me.mnu文件.Text = "文件(&F)"
        '
        'mnu打开聊天记录文件
        '
        Me.mnu打开聊天记录文件.Image = CType(resources.GetObject("mnu打开聊天记录文件.Image"), System.Drawing.Image)
        Me.mnu打开聊天记录文件.Name = "mnu打开聊天记录文件"
        Me.mnu打开聊天记录文件.Size = New System.Drawing.Size(172, 22)
        Me.mnu打开聊天记录文件.Text = "打开聊天记录文件"
        '
        'mnu导出当前记录
        '
        Me.mnu导出当前记录.Image = CType(resources.GetObject("mnu导出当前记录.Image"), System.Drawing.Image)
        Me.mnu导出当前记录.Name = "mnu导出当前记录"
        Me.mnu导出当前记录.Size = New System.Drawing.Size(172, 22)
        Me.mnu导出当前记录.Text = "导出当前记录"
        '
        'mnu搜索指定目录
        '
        Me.mnu搜索指定目录.Name = "mnu搜索指定目录"
        Me.mnu搜索指定目录.Size = New System.Drawing.Size(172, 22)
        Me.mnu搜索指定目录.Text = "搜索指定目录"
        '
        'mnu退出程序
        '
        Me.mnu退出程序.Name = "mnu退出程序"
        Me.mnu退出程序.Size = New System.Drawing.Size(172, 22)
        Me.mnu退出程序.Text = "退出程序"
        '
        'mnu视图
        '
        Me.mnu视图.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu字号, Me.mnu显示方式})
        Me.mnu视图.Name = "mnu视图"
        Me.mnu视图.Size = New System.Drawing.Size(60, 21)
        Me.mnu视图.Text = "视图(&V)"
        '
        'mnu字号
        '
        Me.mnu字号.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu最大, Me.mnu较大, Me.mnu正常, Me.mnu较小})
        Me.mnu字号.Name = "mnu字号"
        Me.mnu字号.Size = New System.Drawing.Size(124, 22)
        Me.mnu字号.Text = "字号"
        '
        'mnu最大
        '
        Me.mnu最大.Name = "mnu最大"
        Me.mnu最大.Size = New System.Drawing.Size(100, 22)
        Me.mnu最大.Text = "最大"
        '
        'mnu较大
        '
        Me.mnu较大.Name = "mnu较大"
        Me.mnu较大.Size = New System.Drawing.Size(100, 22)
        Me.mnu较大.Text = "较大"
        '
        'mnu正常
        '
        Me.mnu正常.Checked = True
        Me.mnu正常.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu正常.Name = "mnu正常"
        Me.mnu正常.Size = New System.Drawing.Size(100, 22)
        Me.mnu正常.Text = "正常"
        '
        'mnu较小
        '
        Me.mnu较小.Name = "mnu较小"
        Me.mnu较小.Size = New System.Drawing.Size(100, 22)
        Me.mnu较小.Text = "较小"
        '
        'mnu显示方式
        '
        Me.mnu显示方式.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu全部显示, Me.mnu分页显示})
        Me.mnu显示方式.Image = CType(resources.GetObject("mnu显示方式.Image"), System.Drawing.Image)
        Me.mnu显示方式.Name = "mnu显示方式"
        Me.mnu显示方式.Size = New System.Drawing.Size(124, 22)
        Me.mnu显示方式.Text = "显示方式"
        '
        'mnu全部显示
        '
        Me.mnu全部显示.Name = "mnu全部显示"
        Me.mnu全部显示.Size = New System.Drawing.Size(124, 22)
        Me.mnu全部显示.Text = "全部显示"
        '
        'mnu分页显示
        '
        Me.mnu分页显示.Checked = True
        Me.mnu分页显示.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnu分页显示.Name = "mnu分页显示"
        Me.mnu分页显示.Size = New System.Drawing.Size(124, 22)
        Me.mnu分页显示.Text = "分页显示"
        '
        'mnu文档
        '
        Me.mnu文档.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu首页, Me.mnu上一页, Me.mnu下一页, Me.mnu末页})
        Me.mnu文档.Name = "mnu文档"
        Me.mnu文档.Size = New System.Drawing.Size(61, 21)
        Me.mnu文档.Text = "文档(&D)"
        '
        'mnu首页
        '
        Me.mnu首页.Name = "mnu首页"
        Me.mnu首页.Size = New System.Drawing.Size(112, 22)
        Me.mnu首页.Text = "首页"
        '
        'mnu上一页
        '
        Me.mnu上一页.Image = CType(resources.GetObject("mnu上一页.Image"), System.Drawing.Image)
        Me.mnu上一页.Name = "mnu上一页"
        Me.mnu上一页.Size = New System.Drawing.Size(112, 22)
        Me.mnu上一页.Text = "上一页"
        '
        'mnu下一页
        '
        Me.mnu下一页.Image = CType(resources.GetObject("mnu下一页.Image"), System.Drawing.Image)
        Me.mnu下一页.Name = "mnu下一页"
        Me.mnu下一页.Size = New System.Drawing.Size(112, 22)
        Me.mnu下一页.Text = "下一页"
        '
        'mnu末页
        '
        Me.mnu末页.Name = "mnu末页"
        Me.mnu末页.Size = New System.Drawing.Size(112, 22)
        Me.mnu末页.Text = "末页"
        '
        'mnu帮助
        '
        Me.mnu帮助.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu软件赞助, Me.mnu关于软件, Me.mnu使用帮助})
        Me.mnu帮助.ForeColor = System.Drawing.Color.Red
        Me.mnu帮助.Name = "mnu帮助"
        Me.mnu帮助.Size = New System.Drawing.Size(61, 21)
        Me.mnu帮助.Text = "帮助(&H)"
        '
        'mnu软件赞助
        '
        Me.mnu软件赞助.ForeColor = System.Drawing.Color.Red
        Me.mnu软件赞助.Name = "mnu软件赞助"
        Me.mnu软件赞助.Size = New System.Drawing.Size(160, 22)
        Me.mnu软件赞助.Text = "我要赞助此软件"
        '
        'mnu关于软件
        '
        Me.mnu关于软件.Name = "mnu关于软件"
        Me.mnu关于软件.Size = New System.Drawing.Size(160, 22)
        Me.mnu关于软件.Text = "关于软件"
        '
        'mnu使用帮助
        '
        Me.mnu使用帮助.Image = CType(resources.GetObject("mnu使用帮助.Image"), System.Drawing.Image)
        Me.mnu使用帮助.Name = "mnu使用帮助"
        Me.mnu使用帮助.Size = New System.Drawing.Size(160, 22)
        Me.mnu使用帮助.Text = "使用帮助"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tBtn打开, Me.tBtn导出, Me.ToolStripSeparator1, Me.tBtn上一页, Me.tBtn下一页, Me.tLbl1, Me.tCbo页码, Me.tLbl2, Me.tBtn分页切换, Me.ToolStripSeparator2, Me.tLbl3, Me.tCboSelf, Me.tLbl4, Me.tCboOther})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(735, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tBtn打开
        '
        Me.tBtn打开.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tBtn打开.Image = CType(resources.GetObject("tBtn打开.Image"), System.Drawing.Image)
        Me.tBtn打开.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tBtn打开.Name = "tBtn打开"
        Me.tBtn打开.Size = New System.Drawing.Size(23, 22)
        Me.tBtn打开.Text = "打开文件"
        '
        'tBtn导出
        '
        Me.tBtn导出.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tBtn导出.Image = CType(resources.GetObject("tBtn导出.Image"), System.Drawing.Image)
        Me.tBtn导出.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tBtn导出.Name = "tBtn导出"
        Me.tBtn导出.Size = New System.Drawing.Size(23, 22)
        Me.tBtn导出.Text = "保存记录"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tBtn上一页
        '
        Me.tBtn上一页.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tBtn上一页.Image = CType(resources.GetObject("tBtn上一页.Image"), System.Drawing.Image)
        Me.tBtn上一页.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tBtn上一页.Name = "tBtn上一页"
        Me.tBtn上一页.Size = New System.Drawing.Size(23, 22)
        Me.tBtn上一页.Text = "上一页"
        '
        'tBtn下一页
        '
        Me.tBtn下一页.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tBtn下一页.Image = CType(resources.GetObject("tBtn下一页.Image"), System.Drawing.Image)
        Me.tBtn下一页.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tBtn下一页.Name = "tBtn下一页"
        Me.tBtn下一页.Size = New System.Drawing.Size(23, 22)
        Me.tBtn下一页.Text = "下一页"
        '
        'tLbl1
        '
        Me.tLbl1.Name = "tLbl1"
        Me.tLbl1.Size = New System.Drawing.Size(56, 22)
        Me.tLbl1.Text = "跳转到第"
        '
        'tCbo页码
        '
        Me.tCbo页码.DropDownWidth = 75
        Me.tCbo页码.Name = "tCbo页码"
        Me.tCbo页码.Size = New System.Drawing.Size(75, 25)
        '
        'tLbl2
        '
        Me.tLbl2.Name = "tLbl2"
        Me.tLbl2.Size = New System.Drawing.Size(20, 22)
        Me.tLbl2.Text = "页"
        '
        'tBtn分页切换
        '
        Me.tBtn分页切换.Image = CType(resources.GetObject("tBtn分页切换.Image"), System.Drawing.Image)
        Me.tBtn分页切换.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tBtn分页切换.Name = "tBtn分页切换"
        Me.tBtn分页切换.Size = New System.Drawing.Size(76, 22)
        Me.tBtn分页切换.Text = "全部显示"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tLbl3
        '
        Me.tLbl3.Name = "tLbl3"
        Me.tLbl3.Size = New System.Drawing.Size(52, 22)
        Me.tLbl3.Text = "QQ号码"
        Me.tLbl3.Visible = False
        '
        'tCboSelf
        '
        Me.tCboSelf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tCboSelf.Name = "tCboSelf"
        Me.tCboSelf.Size = New System.Drawing.Size(100, 25)
        Me.tCboSelf.Sorted = True
        Me.tCboSelf.Visible = False
        '
        'tLbl4
        '
        Me.tLbl4.Name = "tLbl4"
        Me.tLbl4.Size = New System.Drawing.Size(56, 22)
        Me.tLbl4.Text = "对方号码"
        Me.tLbl4.Visible = False
        '
        'tCboOther
        '
        Me.tCboOther.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tCboOther.Name = "tCboOther"
        Me.tCboOther.Size = New System.Drawing.Size(100, 25)
        Me.tCboOther.Sorted = True
        Me.tCboOther.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sPgb1, Me.sLbl2, Me.sLbl1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 436)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StatusStrip1.Size = New System.Drawing.Size(735, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'sPgb1
        '
        Me.sPgb1.Name = "sPgb1"
        Me.sPgb1.Size = New System.Drawing.Size(200, 16)
        '
        'sLbl2
        '
        Me.sLbl2.Name = "sLbl2"
        Me.sLbl2.Size = New System.Drawing.Size(0, 17)
        '
        'sLbl1
        '
        Me.sLbl1.LinkColor = System.Drawing.Color.Black
        Me.sLbl1.Name = "sLbl1"
        Me.sLbl1.Size = New System.Drawing.Size(302, 17)
        Me.sLbl1.Text = "软件定制、广告服务请联系http://www.syvivel.net"
        Me.sLbl1.ToolTipText = "单击访问网站"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.Color.White
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 50)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(735, 386)
        Me.RichTextBox1.TabIndex = 4
        Me.RichTextBox1.Text = ""
        '
        'frmMain1_2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(735, 458)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain1_2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "手机QQ聊天记录查看器1.2版【By zenlafen】"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnu文件 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu打开聊天记录文件 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu导出当前记录 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu退出程序 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu视图 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnu文档 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tLbl3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tCboSelf As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tLbl4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tCboOther As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents mnu字号 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu最大 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu较大 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu正常 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu较小 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu显示方式 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu全部显示 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu分页显示 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu首页 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu上一页 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu下一页 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu末页 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tBtn打开 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tBtn导出 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tBtn上一页 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tBtn下一页 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tLbl1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tCbo页码 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tLbl2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tBtn分页切换 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents sPgb1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents sLbl1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sLbl2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents mnu搜索指定目录 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu帮助 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu关于软件 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu使用帮助 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu软件赞助 As System.Windows.Forms.ToolStripMenuItem

End Class
