<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DsnChkAss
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DsnChkAss))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.打开3D图档ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.CK = New System.Windows.Forms.TabPage()
        Me.PTButton = New System.Windows.Forms.Button()
        Me.HFButton = New System.Windows.Forms.Button()
        Me.QXCheckbox = New System.Windows.Forms.CheckBox()
        Me.CKTMButton = New System.Windows.Forms.Button()
        Me.CanKao = New System.Windows.Forms.DataGridView()
        Me.i4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CKSubject = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.choose = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ob = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartDT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.HGRKButton = New System.Windows.Forms.Button()
        Me.cunzaiCK = New System.Windows.Forms.Label()
        Me.YYbutton = New System.Windows.Forms.Button()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.thumbnail = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Ex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Item = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ins = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Subject = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DesC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Yongliang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Zhongliang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Zhankaichang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Zhankaikuan = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Zhankaichicun = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Changdu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kuandu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Gaodu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Waixingchicun = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Qty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DMat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cailiaoxinghaoguige = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Drawing = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PartProcess = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.CK.SuspendLayout()
        CType(Me.CanKao, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.打开3D图档ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(178, 32)
        '
        '打开3D图档ToolStripMenuItem
        '
        Me.打开3D图档ToolStripMenuItem.Name = "打开3D图档ToolStripMenuItem"
        Me.打开3D图档ToolStripMenuItem.Size = New System.Drawing.Size(177, 28)
        Me.打开3D图档ToolStripMenuItem.Text = "打开3D图档"
        '
        'CK
        '
        Me.CK.Controls.Add(Me.PTButton)
        Me.CK.Controls.Add(Me.HFButton)
        Me.CK.Controls.Add(Me.QXCheckbox)
        Me.CK.Controls.Add(Me.CKTMButton)
        Me.CK.Controls.Add(Me.CanKao)
        Me.CK.Font = New System.Drawing.Font("微软雅黑", 12.0!)
        Me.CK.Location = New System.Drawing.Point(4, 48)
        Me.CK.Margin = New System.Windows.Forms.Padding(4)
        Me.CK.Name = "CK"
        Me.CK.Padding = New System.Windows.Forms.Padding(4)
        Me.CK.Size = New System.Drawing.Size(2094, 1103)
        Me.CK.TabIndex = 7
        Me.CK.Text = "参考件/虚拟件风险"
        Me.CK.UseVisualStyleBackColor = True
        '
        'PTButton
        '
        Me.PTButton.FlatAppearance.BorderSize = 0
        Me.PTButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PTButton.Font = New System.Drawing.Font("微软雅黑", 15.0!)
        Me.PTButton.Location = New System.Drawing.Point(1666, 22)
        Me.PTButton.Margin = New System.Windows.Forms.Padding(4)
        Me.PTButton.Name = "PTButton"
        Me.PTButton.Size = New System.Drawing.Size(297, 60)
        Me.PTButton.TabIndex = 4
        Me.PTButton.Text = "设置为普通件"
        Me.PTButton.UseVisualStyleBackColor = True
        '
        'HFButton
        '
        Me.HFButton.FlatAppearance.BorderSize = 0
        Me.HFButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HFButton.Font = New System.Drawing.Font("微软雅黑", 15.0!)
        Me.HFButton.Location = New System.Drawing.Point(320, 22)
        Me.HFButton.Margin = New System.Windows.Forms.Padding(4)
        Me.HFButton.Name = "HFButton"
        Me.HFButton.Size = New System.Drawing.Size(297, 60)
        Me.HFButton.TabIndex = 3
        Me.HFButton.Text = "恢复显示"
        Me.HFButton.UseVisualStyleBackColor = True
        '
        'QXCheckbox
        '
        Me.QXCheckbox.AutoSize = True
        Me.QXCheckbox.Location = New System.Drawing.Point(1294, 120)
        Me.QXCheckbox.Margin = New System.Windows.Forms.Padding(4)
        Me.QXCheckbox.Name = "QXCheckbox"
        Me.QXCheckbox.Size = New System.Drawing.Size(22, 21)
        Me.QXCheckbox.TabIndex = 2
        Me.QXCheckbox.UseVisualStyleBackColor = True
        '
        'CKTMButton
        '
        Me.CKTMButton.FlatAppearance.BorderSize = 0
        Me.CKTMButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CKTMButton.Font = New System.Drawing.Font("微软雅黑", 15.0!)
        Me.CKTMButton.Location = New System.Drawing.Point(14, 22)
        Me.CKTMButton.Margin = New System.Windows.Forms.Padding(4)
        Me.CKTMButton.Name = "CKTMButton"
        Me.CKTMButton.Size = New System.Drawing.Size(297, 60)
        Me.CKTMButton.TabIndex = 1
        Me.CKTMButton.Text = "透明显示"
        Me.CKTMButton.UseVisualStyleBackColor = True
        '
        'CanKao
        '
        Me.CanKao.AllowUserToAddRows = False
        Me.CanKao.AllowUserToDeleteRows = False
        Me.CanKao.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.CanKao.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.CanKao.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CanKao.BackgroundColor = System.Drawing.Color.White
        Me.CanKao.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CanKao.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.i4, Me.PartNumber, Me.CKSubject, Me.choose, Me.ob, Me.PartDT})
        Me.CanKao.Location = New System.Drawing.Point(0, 106)
        Me.CanKao.Margin = New System.Windows.Forms.Padding(4)
        Me.CanKao.Name = "CanKao"
        Me.CanKao.RowTemplate.Height = 23
        Me.CanKao.Size = New System.Drawing.Size(2096, 994)
        Me.CanKao.TabIndex = 0
        '
        'i4
        '
        Me.i4.HeaderText = "序号"
        Me.i4.Name = "i4"
        Me.i4.Visible = False
        '
        'PartNumber
        '
        Me.PartNumber.HeaderText = "零件代号"
        Me.PartNumber.Name = "PartNumber"
        Me.PartNumber.Width = 400
        '
        'CKSubject
        '
        Me.CKSubject.HeaderText = "零件名称"
        Me.CKSubject.Name = "CKSubject"
        Me.CKSubject.Width = 350
        '
        'choose
        '
        Me.choose.HeaderText = "选择"
        Me.choose.Name = "choose"
        '
        'ob
        '
        Me.ob.HeaderText = "位置"
        Me.ob.Name = "ob"
        Me.ob.Visible = False
        '
        'PartDT
        '
        Me.PartDT.HeaderText = "BOM属性"
        Me.PartDT.Name = "PartDT"
        Me.PartDT.Width = 150
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.HGRKButton)
        Me.TabPage1.Controls.Add(Me.cunzaiCK)
        Me.TabPage1.Controls.Add(Me.YYbutton)
        Me.TabPage1.Controls.Add(Me.DataGridView2)
        Me.TabPage1.Controls.Add(Me.Button13)
        Me.TabPage1.Controls.Add(Me.Button9)
        Me.TabPage1.Controls.Add(Me.Button8)
        Me.TabPage1.Font = New System.Drawing.Font("微软雅黑", 9.0!)
        Me.TabPage1.Location = New System.Drawing.Point(4, 48)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(2094, 1103)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "合规性检查"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'HGRKButton
        '
        Me.HGRKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HGRKButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.HGRKButton.BackColor = System.Drawing.Color.White
        Me.HGRKButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.HGRKButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.HGRKButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HGRKButton.Font = New System.Drawing.Font("微软雅黑", 15.0!)
        Me.HGRKButton.Location = New System.Drawing.Point(1854, 87)
        Me.HGRKButton.Margin = New System.Windows.Forms.Padding(9)
        Me.HGRKButton.Name = "HGRKButton"
        Me.HGRKButton.Size = New System.Drawing.Size(218, 60)
        Me.HGRKButton.TabIndex = 50
        Me.HGRKButton.Text = "一键认可"
        Me.HGRKButton.UseVisualStyleBackColor = False
        Me.HGRKButton.Visible = False
        '
        'cunzaiCK
        '
        Me.cunzaiCK.AutoSize = True
        Me.cunzaiCK.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cunzaiCK.ForeColor = System.Drawing.Color.Red
        Me.cunzaiCK.Location = New System.Drawing.Point(482, 58)
        Me.cunzaiCK.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.cunzaiCK.Name = "cunzaiCK"
        Me.cunzaiCK.Size = New System.Drawing.Size(917, 40)
        Me.cunzaiCK.TabIndex = 49
        Me.cunzaiCK.Text = "风险：存在参考件或虚拟件！！！风险：存在参考件或虚拟件！！！"
        Me.cunzaiCK.Visible = False
        '
        'YYbutton
        '
        Me.YYbutton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.YYbutton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.YYbutton.BackColor = System.Drawing.Color.White
        Me.YYbutton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.YYbutton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.YYbutton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YYbutton.Font = New System.Drawing.Font("微软雅黑", 15.0!)
        Me.YYbutton.Location = New System.Drawing.Point(1854, 9)
        Me.YYbutton.Margin = New System.Windows.Forms.Padding(9)
        Me.YYbutton.Name = "YYbutton"
        Me.YYbutton.Size = New System.Drawing.Size(218, 60)
        Me.YYbutton.TabIndex = 48
        Me.YYbutton.Text = "属性反写"
        Me.YYbutton.UseVisualStyleBackColor = False
        Me.YYbutton.Visible = False
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.AllowUserToOrderColumns = True
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.DataGridView2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView2.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("微软雅黑", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.thumbnail, Me.Ex, Me.Item, Me.ItemNumber, Me.Ins, Me.PartNum, Me.Subject, Me.DesC, Me.DType, Me.Yongliang, Me.Zhongliang, Me.Zhankaichang, Me.Zhankaikuan, Me.Zhankaichicun, Me.Changdu, Me.Kuandu, Me.Gaodu, Me.Waixingchicun, Me.Qty, Me.DMat, Me.Cailiaoxinghaoguige, Me.Drawing, Me.FileName, Me.PartProcess, Me.Source, Me.RO})
        Me.DataGridView2.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView2.Location = New System.Drawing.Point(0, 156)
        Me.DataGridView2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowHeadersWidth = 20
        Me.DataGridView2.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView2.RowTemplate.Height = 23
        Me.DataGridView2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView2.Size = New System.Drawing.Size(2096, 945)
        Me.DataGridView2.TabIndex = 47
        '
        'thumbnail
        '
        Me.thumbnail.HeaderText = "缩略图"
        Me.thumbnail.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom
        Me.thumbnail.Name = "thumbnail"
        Me.thumbnail.ReadOnly = True
        Me.thumbnail.Visible = False
        '
        'Ex
        '
        Me.Ex.HeaderText = "+"
        Me.Ex.Name = "Ex"
        Me.Ex.ReadOnly = True
        Me.Ex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ex.Visible = False
        Me.Ex.Width = 17
        '
        'Item
        '
        Me.Item.HeaderText = "Item"
        Me.Item.Name = "Item"
        Me.Item.ReadOnly = True
        Me.Item.Visible = False
        Me.Item.Width = 54
        '
        'ItemNumber
        '
        Me.ItemNumber.HeaderText = "项目"
        Me.ItemNumber.Name = "ItemNumber"
        Me.ItemNumber.ReadOnly = True
        Me.ItemNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemNumber.Width = 70
        '
        'Ins
        '
        Me.Ins.HeaderText = "级别"
        Me.Ins.Name = "Ins"
        Me.Ins.ReadOnly = True
        Me.Ins.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Ins.Width = 70
        '
        'PartNum
        '
        Me.PartNum.HeaderText = "零件代号"
        Me.PartNum.Name = "PartNum"
        Me.PartNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PartNum.Width = 200
        '
        'Subject
        '
        Me.Subject.HeaderText = "主题"
        Me.Subject.Name = "Subject"
        Me.Subject.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Subject.Visible = False
        Me.Subject.Width = 150
        '
        'DesC
        '
        Me.DesC.HeaderText = "描述"
        Me.DesC.Name = "DesC"
        Me.DesC.ReadOnly = True
        Me.DesC.Width = 150
        '
        'DType
        '
        Me.DType.HeaderText = "种类"
        Me.DType.Name = "DType"
        Me.DType.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DType.Width = 120
        '
        'Yongliang
        '
        Me.Yongliang.HeaderText = "用量"
        Me.Yongliang.Name = "Yongliang"
        '
        'Zhongliang
        '
        Me.Zhongliang.HeaderText = "重量"
        Me.Zhongliang.Name = "Zhongliang"
        '
        'Zhankaichang
        '
        Me.Zhankaichang.HeaderText = "展开长"
        Me.Zhankaichang.Name = "Zhankaichang"
        '
        'Zhankaikuan
        '
        Me.Zhankaikuan.HeaderText = "展开宽"
        Me.Zhankaikuan.Name = "Zhankaikuan"
        '
        'Zhankaichicun
        '
        Me.Zhankaichicun.HeaderText = "展开尺寸"
        Me.Zhankaichicun.Name = "Zhankaichicun"
        '
        'Changdu
        '
        Me.Changdu.HeaderText = "长度"
        Me.Changdu.Name = "Changdu"
        '
        'Kuandu
        '
        Me.Kuandu.HeaderText = "宽度"
        Me.Kuandu.Name = "Kuandu"
        '
        'Gaodu
        '
        Me.Gaodu.HeaderText = "高度"
        Me.Gaodu.Name = "Gaodu"
        '
        'Waixingchicun
        '
        Me.Waixingchicun.HeaderText = "外形尺寸"
        Me.Waixingchicun.Name = "Waixingchicun"
        '
        'Qty
        '
        Me.Qty.HeaderText = "数量"
        Me.Qty.Name = "Qty"
        Me.Qty.ReadOnly = True
        Me.Qty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Qty.Width = 70
        '
        'DMat
        '
        Me.DMat.HeaderText = "材料"
        Me.DMat.Name = "DMat"
        Me.DMat.ReadOnly = True
        Me.DMat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DMat.Width = 70
        '
        'Cailiaoxinghaoguige
        '
        Me.Cailiaoxinghaoguige.HeaderText = "材料型号规格"
        Me.Cailiaoxinghaoguige.Name = "Cailiaoxinghaoguige"
        '
        'Drawing
        '
        Me.Drawing.HeaderText = "工程图"
        Me.Drawing.Name = "Drawing"
        Me.Drawing.ReadOnly = True
        Me.Drawing.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Drawing.Width = 140
        '
        'FileName
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.FileName.DefaultCellStyle = DataGridViewCellStyle4
        Me.FileName.HeaderText = "图纸路径"
        Me.FileName.Name = "FileName"
        Me.FileName.ReadOnly = True
        Me.FileName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FileName.Width = 400
        '
        'PartProcess
        '
        Me.PartProcess.HeaderText = "零件工艺"
        Me.PartProcess.Name = "PartProcess"
        Me.PartProcess.Visible = False
        '
        'Source
        '
        Me.Source.HeaderText = "注释"
        Me.Source.Name = "Source"
        Me.Source.Visible = False
        '
        'RO
        '
        Me.RO.HeaderText = "是否只读"
        Me.RO.Name = "RO"
        Me.RO.ReadOnly = True
        Me.RO.Visible = False
        '
        'Button13
        '
        Me.Button13.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button13.BackColor = System.Drawing.Color.White
        Me.Button13.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button13.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button13.Location = New System.Drawing.Point(248, 82)
        Me.Button13.Margin = New System.Windows.Forms.Padding(9)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(150, 60)
        Me.Button13.TabIndex = 46
        Me.Button13.Text = "下一条"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button9.BackColor = System.Drawing.Color.White
        Me.Button9.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button9.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button9.Location = New System.Drawing.Point(248, 9)
        Me.Button9.Margin = New System.Windows.Forms.Padding(9)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(150, 60)
        Me.Button9.TabIndex = 45
        Me.Button9.Text = "上一条"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.White
        Me.Button8.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button8.Location = New System.Drawing.Point(9, 9)
        Me.Button8.Margin = New System.Windows.Forms.Padding(4)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(225, 138)
        Me.Button8.TabIndex = 44
        Me.Button8.Text = "仅显示疑问项"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.CK)
        Me.TabControl1.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(-2, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(2102, 1155)
        Me.TabControl1.TabIndex = 0
        '
        'DsnChkAss
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(2098, 1155)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("微软雅黑", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "DsnChkAss"
        Me.Text = "Ai助手1.0.1"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.CK.ResumeLayout(False)
        Me.CK.PerformLayout()
        CType(Me.CanKao, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 打开3D图档ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CK As System.Windows.Forms.TabPage
    Friend WithEvents PTButton As System.Windows.Forms.Button
    Friend WithEvents HFButton As System.Windows.Forms.Button
    Friend WithEvents QXCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents CKTMButton As System.Windows.Forms.Button
    Friend WithEvents CanKao As System.Windows.Forms.DataGridView
    Friend WithEvents i4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CKSubject As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents choose As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ob As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartDT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents HGRKButton As System.Windows.Forms.Button
    Friend WithEvents cunzaiCK As System.Windows.Forms.Label
    Friend WithEvents YYbutton As System.Windows.Forms.Button
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl

    Friend WithEvents thumbnail As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Ex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Item As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItemNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ins As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Subject As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DesC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Yongliang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Zhongliang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Zhankaichang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Zhankaikuan As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Zhankaichicun As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Changdu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Kuandu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Gaodu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Waixingchicun As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Qty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DMat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cailiaoxinghaoguige As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Drawing As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartProcess As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Source As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RO As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
