<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlaceHoleGD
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnTpFace = New System.Windows.Forms.Button
        Me.cbxSupportPart = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnReference = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbOffset = New System.Windows.Forms.TextBox
        Me.cbxJYZStyle = New System.Windows.Forms.ComboBox
        Me.pbHolePosType = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbxHoleType = New System.Windows.Forms.ComboBox
        Me.cbxHoleStyle = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        CType(Me.pbHolePosType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(992, 365)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(11, 11, 11, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(141, 61)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "退出"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(602, 365)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(11, 11, 11, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(141, 61)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 29)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "铜排面"
        '
        'btnTpFace
        '
        Me.btnTpFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnTpFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnTpFace.Location = New System.Drawing.Point(123, 26)
        Me.btnTpFace.Name = "btnTpFace"
        Me.btnTpFace.Size = New System.Drawing.Size(69, 67)
        Me.btnTpFace.TabIndex = 13
        Me.btnTpFace.UseVisualStyleBackColor = True
        '
        'cbxSupportPart
        '
        Me.cbxSupportPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSupportPart.FormattingEnabled = True
        Me.cbxSupportPart.Items.AddRange(New Object() {"无", "绝缘子"})
        Me.cbxSupportPart.Location = New System.Drawing.Point(123, 163)
        Me.cbxSupportPart.Name = "cbxSupportPart"
        Me.cbxSupportPart.Size = New System.Drawing.Size(193, 37)
        Me.cbxSupportPart.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 29)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "支持件"
        '
        'btnReference
        '
        Me.btnReference.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnReference.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnReference.Location = New System.Drawing.Point(549, 26)
        Me.btnReference.Name = "btnReference"
        Me.btnReference.Size = New System.Drawing.Size(69, 67)
        Me.btnReference.TabIndex = 19
        Me.btnReference.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(430, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 29)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "位置参考"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(30, 245)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 29)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "规格"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(637, 45)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 29)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "距离"
        '
        'tbOffset
        '
        Me.tbOffset.Location = New System.Drawing.Point(707, 43)
        Me.tbOffset.Name = "tbOffset"
        Me.tbOffset.Size = New System.Drawing.Size(81, 35)
        Me.tbOffset.TabIndex = 23
        Me.tbOffset.Text = "150"
        '
        'cbxJYZStyle
        '
        Me.cbxJYZStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxJYZStyle.FormattingEnabled = True
        Me.cbxJYZStyle.Location = New System.Drawing.Point(123, 245)
        Me.cbxJYZStyle.Name = "cbxJYZStyle"
        Me.cbxJYZStyle.Size = New System.Drawing.Size(193, 37)
        Me.cbxJYZStyle.TabIndex = 24
        '
        'pbHolePosType
        '
        Me.pbHolePosType.BackgroundImage = My.Resources.Resources.HoleX1
        Me.pbHolePosType.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbHolePosType.Location = New System.Drawing.Point(830, 43)
        Me.pbHolePosType.Name = "pbHolePosType"
        Me.pbHolePosType.Size = New System.Drawing.Size(302, 258)
        Me.pbHolePosType.TabIndex = 28
        Me.pbHolePosType.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(430, 163)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 29)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "孔类型"
        '
        'cbxHoleType
        '
        Me.cbxHoleType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHoleType.FormattingEnabled = True
        Me.cbxHoleType.Items.AddRange(New Object() {"圆孔", "长孔", "双排圆孔", "阵列孔"})
        Me.cbxHoleType.Location = New System.Drawing.Point(549, 157)
        Me.cbxHoleType.Name = "cbxHoleType"
        Me.cbxHoleType.Size = New System.Drawing.Size(193, 37)
        Me.cbxHoleType.TabIndex = 30
        '
        'cbxHoleStyle
        '
        Me.cbxHoleStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHoleStyle.FormattingEnabled = True
        Me.cbxHoleStyle.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "12*18", "14*18", "18*24"})
        Me.cbxHoleStyle.Location = New System.Drawing.Point(549, 245)
        Me.cbxHoleStyle.Name = "cbxHoleStyle"
        Me.cbxHoleStyle.Size = New System.Drawing.Size(193, 37)
        Me.cbxHoleStyle.TabIndex = 31
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(430, 256)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 29)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "规格"
        '
        'frmPlaceHoleGD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1163, 461)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cbxHoleStyle)
        Me.Controls.Add(Me.cbxHoleType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pbHolePosType)
        Me.Controls.Add(Me.cbxJYZStyle)
        Me.Controls.Add(Me.tbOffset)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnReference)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbxSupportPart)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnTpFace)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPlaceHoleGD"
        Me.Text = "放置固定孔"
        CType(Me.pbHolePosType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnTpFace As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxSupportPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnReference As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbOffset As System.Windows.Forms.TextBox
    Friend WithEvents cbxJYZStyle As System.Windows.Forms.ComboBox
    Friend WithEvents pbHolePosType As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxHoleType As System.Windows.Forms.ComboBox
    Friend WithEvents cbxHoleStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
