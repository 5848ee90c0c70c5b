<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoDesign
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.LvlNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Subject = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameRule = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NamePreview = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TemplateRule = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TypeTemplate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasDraw = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParaSign = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.ProjectList = New System.Windows.Forms.ComboBox()
        Me.ParaName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParaExpression = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnitS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(814, 387)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 39)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "参数化签名"
        Me.Label1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(1018, 382)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(169, 47)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParaName, Me.ParaExpression, Me.UnitS})
        Me.DataGridView1.Location = New System.Drawing.Point(18, 18)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowHeadersVisible = False
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(827, 722)
        Me.DataGridView1.TabIndex = 2
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridView2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LvlNum, Me.FileName, Me.Subject, Me.NameRule, Me.NamePreview, Me.TemplateRule, Me.TypeTemplate, Me.HasFile, Me.HasDraw, Me.ParaSign, Me.FilePath, Me.RO})
        Me.DataGridView2.Location = New System.Drawing.Point(1250, 51)
        Me.DataGridView2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowHeadersVisible = False
        DataGridViewCellStyle7.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DataGridView2.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridView2.RowTemplate.Height = 23
        Me.DataGridView2.Size = New System.Drawing.Size(435, 796)
        Me.DataGridView2.TabIndex = 3
        Me.DataGridView2.Visible = False
        '
        'LvlNum
        '
        Me.LvlNum.HeaderText = "编号"
        Me.LvlNum.Name = "LvlNum"
        Me.LvlNum.ReadOnly = True
        Me.LvlNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FileName
        '
        Me.FileName.HeaderText = "文件名"
        Me.FileName.Name = "FileName"
        Me.FileName.ReadOnly = True
        Me.FileName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FileName.Width = 160
        '
        'Subject
        '
        Me.Subject.HeaderText = "主题"
        Me.Subject.Name = "Subject"
        Me.Subject.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'NameRule
        '
        Me.NameRule.HeaderText = "文件名规则"
        Me.NameRule.Name = "NameRule"
        Me.NameRule.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NameRule.Width = 180
        '
        'NamePreview
        '
        Me.NamePreview.HeaderText = "名称预览"
        Me.NamePreview.Name = "NamePreview"
        Me.NamePreview.ReadOnly = True
        Me.NamePreview.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NamePreview.Width = 180
        '
        'TemplateRule
        '
        Me.TemplateRule.HeaderText = "替换"
        Me.TemplateRule.Name = "TemplateRule"
        Me.TemplateRule.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TemplateRule.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.TemplateRule.Width = 60
        '
        'TypeTemplate
        '
        Me.TypeTemplate.HeaderText = "替换模板名称"
        Me.TypeTemplate.Name = "TypeTemplate"
        Me.TypeTemplate.ReadOnly = True
        Me.TypeTemplate.Width = 200
        '
        'HasFile
        '
        Me.HasFile.HeaderText = "存在"
        Me.HasFile.Name = "HasFile"
        Me.HasFile.ReadOnly = True
        Me.HasFile.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.HasFile.Width = 60
        '
        'HasDraw
        '
        Me.HasDraw.HeaderText = "图纸"
        Me.HasDraw.Name = "HasDraw"
        Me.HasDraw.ReadOnly = True
        Me.HasDraw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.HasDraw.Width = 60
        '
        'ParaSign
        '
        Me.ParaSign.HeaderText = "签名"
        Me.ParaSign.Name = "ParaSign"
        Me.ParaSign.ReadOnly = True
        Me.ParaSign.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ParaSign.Width = 60
        '
        'FilePath
        '
        Me.FilePath.HeaderText = "路径"
        Me.FilePath.Name = "FilePath"
        Me.FilePath.ReadOnly = True
        Me.FilePath.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FilePath.Width = 200
        '
        'RO
        '
        Me.RO.HeaderText = "ReadOnly"
        Me.RO.Name = "RO"
        Me.RO.ReadOnly = True
        Me.RO.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RO.Visible = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.LightGreen
        Me.Button1.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button1.Location = New System.Drawing.Point(813, 456)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(376, 58)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "推导名称规则"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'Button2
        '
        Me.Button2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button2.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button2.Location = New System.Drawing.Point(16, 754)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(827, 58)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "全部执行"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.LightGreen
        Me.Button3.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button3.Location = New System.Drawing.Point(813, 524)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(376, 58)
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "刷新名称预览"
        Me.Button3.UseVisualStyleBackColor = False
        Me.Button3.Visible = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button4.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button4.Location = New System.Drawing.Point(813, 591)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(376, 58)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "仅写入特性"
        Me.Button4.UseVisualStyleBackColor = False
        Me.Button4.Visible = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button5.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button5.Location = New System.Drawing.Point(813, 789)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(376, 58)
        Me.Button5.TabIndex = 15
        Me.Button5.Text = "获取参数"
        Me.Button5.UseVisualStyleBackColor = False
        Me.Button5.Visible = False
        '
        'ProjectList
        '
        Me.ProjectList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProjectList.Font = New System.Drawing.Font("微软雅黑", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ProjectList.FormattingEnabled = True
        Me.ProjectList.Location = New System.Drawing.Point(813, 728)
        Me.ProjectList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProjectList.Name = "ProjectList"
        Me.ProjectList.Size = New System.Drawing.Size(374, 47)
        Me.ProjectList.TabIndex = 16
        Me.ProjectList.Visible = False
        '
        'ParaName
        '
        Me.ParaName.FillWeight = 115.0!
        Me.ParaName.HeaderText = "参数名称"
        Me.ParaName.Name = "ParaName"
        Me.ParaName.ReadOnly = True
        Me.ParaName.Width = 400
        '
        'ParaExpression
        '
        Me.ParaExpression.HeaderText = "参数表达式"
        Me.ParaExpression.Name = "ParaExpression"
        Me.ParaExpression.Width = 300
        '
        'UnitS
        '
        Me.UnitS.HeaderText = "单位"
        Me.UnitS.Name = "UnitS"
        Me.UnitS.ReadOnly = True
        '
        'AutoDesign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(863, 831)
        Me.Controls.Add(Me.ProjectList)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "AutoDesign"
        Me.Text = "参数化柜子"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ProjectList As System.Windows.Forms.ComboBox
    Friend WithEvents LvlNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Subject As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameRule As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NamePreview As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TemplateRule As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TypeTemplate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HasFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HasDraw As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParaSign As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FilePath As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParaName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParaExpression As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UnitS As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
