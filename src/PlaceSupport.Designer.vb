<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlaceSupport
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
        Me.cbxSupportPart = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnTpFace = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbOffset = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnReference = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cbxMxjType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbxNpType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cbxSupportPart
        '
        Me.cbxSupportPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSupportPart.FormattingEnabled = True
        Me.cbxSupportPart.Items.AddRange(New Object() {"母线夹", "铜排线夹"})
        Me.cbxSupportPart.Location = New System.Drawing.Point(150, 44)
        Me.cbxSupportPart.Name = "cbxSupportPart"
        Me.cbxSupportPart.Size = New System.Drawing.Size(298, 37)
        Me.cbxSupportPart.TabIndex = 21
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 29)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "支持件"
        '
        'btnTpFace
        '
        Me.btnTpFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnTpFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnTpFace.Location = New System.Drawing.Point(706, 28)
        Me.btnTpFace.Name = "btnTpFace"
        Me.btnTpFace.Size = New System.Drawing.Size(69, 67)
        Me.btnTpFace.TabIndex = 19
        Me.btnTpFace.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(585, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 29)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "铜排面"
        '
        'tbOffset
        '
        Me.tbOffset.Location = New System.Drawing.Point(864, 160)
        Me.tbOffset.Name = "tbOffset"
        Me.tbOffset.Size = New System.Drawing.Size(81, 35)
        Me.tbOffset.TabIndex = 27
        Me.tbOffset.Text = "200"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(794, 161)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 29)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "距离"
        '
        'btnReference
        '
        Me.btnReference.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnReference.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnReference.Location = New System.Drawing.Point(706, 143)
        Me.btnReference.Name = "btnReference"
        Me.btnReference.Size = New System.Drawing.Size(69, 67)
        Me.btnReference.TabIndex = 25
        Me.btnReference.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(585, 162)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 29)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "位置参考"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(804, 308)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(141, 61)
        Me.btnCancel.TabIndex = 29
        Me.btnCancel.Text = "退出"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(529, 308)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(141, 61)
        Me.btnOK.TabIndex = 28
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cbxMxjType
        '
        Me.cbxMxjType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMxjType.FormattingEnabled = True
        Me.cbxMxjType.Location = New System.Drawing.Point(150, 120)
        Me.cbxMxjType.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxMxjType.Name = "cbxMxjType"
        Me.cbxMxjType.Size = New System.Drawing.Size(298, 37)
        Me.cbxMxjType.TabIndex = 38
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(30, 123)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(109, 29)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "线夹型号"
        '
        'cbxNpType
        '
        Me.cbxNpType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxNpType.FormattingEnabled = True
        Me.cbxNpType.Location = New System.Drawing.Point(150, 194)
        Me.cbxNpType.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxNpType.Name = "cbxNpType"
        Me.cbxNpType.Size = New System.Drawing.Size(298, 37)
        Me.cbxNpType.TabIndex = 40
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 197)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 29)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "N排型号"
        '
        'PlaceSupport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(972, 389)
        Me.Controls.Add(Me.cbxNpType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxMxjType)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbOffset)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnReference)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbxSupportPart)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnTpFace)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PlaceSupport"
        Me.Text = "放置辅助支架"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbxSupportPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnTpFace As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnReference As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cbxMxjType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbxNpType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
