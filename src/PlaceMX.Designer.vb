<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlaceMX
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbxStyle = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnStartFace = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnEndFace = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbOffsetStart = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbOffsetEnd = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "规格"
        '
        'cbxStyle
        '
        Me.cbxStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStyle.FormattingEnabled = True
        Me.cbxStyle.Location = New System.Drawing.Point(150, 40)
        Me.cbxStyle.Name = "cbxStyle"
        Me.cbxStyle.Size = New System.Drawing.Size(300, 37)
        Me.cbxStyle.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(27, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 29)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "起始面"
        '
        'btnStartFace
        '
        Me.btnStartFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnStartFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnStartFace.Location = New System.Drawing.Point(150, 121)
        Me.btnStartFace.Name = "btnStartFace"
        Me.btnStartFace.Size = New System.Drawing.Size(69, 67)
        Me.btnStartFace.TabIndex = 3
        Me.btnStartFace.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(300, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 29)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "端面"
        '
        'btnEndFace
        '
        Me.btnEndFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnEndFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnEndFace.Location = New System.Drawing.Point(423, 121)
        Me.btnEndFace.Name = "btnEndFace"
        Me.btnEndFace.Size = New System.Drawing.Size(69, 67)
        Me.btnEndFace.TabIndex = 5
        Me.btnEndFace.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 235)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 29)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "起始偏移"
        '
        'tbOffsetStart
        '
        Me.tbOffsetStart.Location = New System.Drawing.Point(150, 230)
        Me.tbOffsetStart.Name = "tbOffsetStart"
        Me.tbOffsetStart.Size = New System.Drawing.Size(100, 35)
        Me.tbOffsetStart.TabIndex = 7
        Me.tbOffsetStart.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(300, 235)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 29)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "端面偏移"
        '
        'tbOffsetEnd
        '
        Me.tbOffsetEnd.Location = New System.Drawing.Point(423, 230)
        Me.tbOffsetEnd.Name = "tbOffsetEnd"
        Me.tbOffsetEnd.Size = New System.Drawing.Size(100, 35)
        Me.tbOffsetEnd.TabIndex = 9
        Me.tbOffsetEnd.Text = "0"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(522, 300)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(141, 61)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(692, 300)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(141, 61)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "退出"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PlaceMX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(863, 391)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbOffsetEnd)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbOffsetStart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnEndFace)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnStartFace)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxStyle)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PlaceMX"
        Me.Text = "放置母线"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnStartFace As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnEndFace As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbOffsetStart As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbOffsetEnd As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
