<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SafeDistance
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.Xiangxu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AXiang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Bxiang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cxiang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NXiang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Guixiang = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DataGridView2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Xiangxu, Me.AXiang, Me.Bxiang, Me.Cxiang, Me.NXiang, Me.Guixiang})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(37, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(158, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView2.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataGridView2.Location = New System.Drawing.Point(2, 2)
        Me.DataGridView2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.RowHeadersWidth = 20
        Me.DataGridView2.RowTemplate.Height = 23
        Me.DataGridView2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView2.Size = New System.Drawing.Size(592, 291)
        Me.DataGridView2.TabIndex = 46
        '
        'Xiangxu
        '
        Me.Xiangxu.HeaderText = "相序"
        Me.Xiangxu.Name = "Xiangxu"
        Me.Xiangxu.Width = 80
        '
        'AXiang
        '
        Me.AXiang.HeaderText = "A"
        Me.AXiang.Name = "AXiang"
        Me.AXiang.ReadOnly = True
        Me.AXiang.Width = 60
        '
        'Bxiang
        '
        Me.Bxiang.HeaderText = "B"
        Me.Bxiang.Name = "Bxiang"
        Me.Bxiang.ReadOnly = True
        Me.Bxiang.Width = 60
        '
        'Cxiang
        '
        Me.Cxiang.HeaderText = "C"
        Me.Cxiang.Name = "Cxiang"
        Me.Cxiang.ReadOnly = True
        Me.Cxiang.Width = 60
        '
        'NXiang
        '
        Me.NXiang.HeaderText = "N"
        Me.NXiang.Name = "NXiang"
        Me.NXiang.ReadOnly = True
        Me.NXiang.Width = 60
        '
        'Guixiang
        '
        Me.Guixiang.HeaderText = "柜"
        Me.Guixiang.Name = "Guixiang"
        Me.Guixiang.ReadOnly = True
        Me.Guixiang.Width = 60
        '
        'SafeDistance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(598, 294)
        Me.Controls.Add(Me.DataGridView2)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SafeDistance"
        Me.ShowIcon = False
        Me.Text = "安全距离"
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Xiangxu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AXiang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Bxiang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cxiang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NXiang As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Guixiang As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
