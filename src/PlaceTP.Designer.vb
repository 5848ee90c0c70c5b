<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlaceTP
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
        Me.cbxType = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbxStyle = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnStartFace = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnEndFace = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnEndRef = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnMidFace = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbOffsetStart = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbOffsetEnd = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbOffsetEndV = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbOffsetMid = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tbSecondLen = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.tbLen3 = New System.Windows.Forms.TextBox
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
        Me.Label1.Text = "类型"
        '
        'cbxType
        '
        Me.cbxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxType.FormattingEnabled = True
        Me.cbxType.Items.AddRange(New Object() {"铜排-I", "铜排-L", "铜排-Z-90", "铜排-Z", "铜排-Spoon", "铜排-Spoon-90", "铜排-U"})
        Me.cbxType.Location = New System.Drawing.Point(150, 40)
        Me.cbxType.Name = "cbxType"
        Me.cbxType.Size = New System.Drawing.Size(260, 37)
        Me.cbxType.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(450, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 29)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "规格"
        '
        'cbxStyle
        '
        Me.cbxStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStyle.FormattingEnabled = True
        Me.cbxStyle.Location = New System.Drawing.Point(580, 40)
        Me.cbxStyle.Name = "cbxStyle"
        Me.cbxStyle.Size = New System.Drawing.Size(300, 37)
        Me.cbxStyle.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 29)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "起始面"
        '
        'btnStartFace
        '
        Me.btnStartFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnStartFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnStartFace.Location = New System.Drawing.Point(150, 121)
        Me.btnStartFace.Name = "btnStartFace"
        Me.btnStartFace.Size = New System.Drawing.Size(69, 67)
        Me.btnStartFace.TabIndex = 5
        Me.btnStartFace.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(300, 140)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 29)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "端面"
        '
        'btnEndFace
        '
        Me.btnEndFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnEndFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnEndFace.Location = New System.Drawing.Point(423, 121)
        Me.btnEndFace.Name = "btnEndFace"
        Me.btnEndFace.Size = New System.Drawing.Size(69, 67)
        Me.btnEndFace.TabIndex = 7
        Me.btnEndFace.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(573, 140)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 29)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "端部参考"
        '
        'btnEndRef
        '
        Me.btnEndRef.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnEndRef.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnEndRef.Location = New System.Drawing.Point(696, 121)
        Me.btnEndRef.Name = "btnEndRef"
        Me.btnEndRef.Size = New System.Drawing.Size(69, 67)
        Me.btnEndRef.TabIndex = 9
        Me.btnEndRef.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(846, 140)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 29)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "中间面"
        '
        'btnMidFace
        '
        Me.btnMidFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnMidFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnMidFace.Location = New System.Drawing.Point(969, 121)
        Me.btnMidFace.Name = "btnMidFace"
        Me.btnMidFace.Size = New System.Drawing.Size(69, 67)
        Me.btnMidFace.TabIndex = 11
        Me.btnMidFace.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(27, 235)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 29)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "起始偏移"
        '
        'tbOffsetStart
        '
        Me.tbOffsetStart.Location = New System.Drawing.Point(150, 230)
        Me.tbOffsetStart.Name = "tbOffsetStart"
        Me.tbOffsetStart.Size = New System.Drawing.Size(100, 35)
        Me.tbOffsetStart.TabIndex = 13
        Me.tbOffsetStart.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(300, 235)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 29)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "端面偏移"
        '
        'tbOffsetEnd
        '
        Me.tbOffsetEnd.Location = New System.Drawing.Point(423, 230)
        Me.tbOffsetEnd.Name = "tbOffsetEnd"
        Me.tbOffsetEnd.Size = New System.Drawing.Size(100, 35)
        Me.tbOffsetEnd.TabIndex = 15
        Me.tbOffsetEnd.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(573, 235)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 29)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "端部偏移"
        '
        'tbOffsetEndV
        '
        Me.tbOffsetEndV.Location = New System.Drawing.Point(696, 230)
        Me.tbOffsetEndV.Name = "tbOffsetEndV"
        Me.tbOffsetEndV.Size = New System.Drawing.Size(100, 35)
        Me.tbOffsetEndV.TabIndex = 17
        Me.tbOffsetEndV.Text = "0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(846, 235)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 29)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "中间偏移"
        '
        'tbOffsetMid
        '
        Me.tbOffsetMid.Location = New System.Drawing.Point(969, 230)
        Me.tbOffsetMid.Name = "tbOffsetMid"
        Me.tbOffsetMid.Size = New System.Drawing.Size(100, 35)
        Me.tbOffsetMid.TabIndex = 19
        Me.tbOffsetMid.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(27, 315)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 29)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "第二长度"
        '
        'tbSecondLen
        '
        Me.tbSecondLen.Location = New System.Drawing.Point(150, 310)
        Me.tbSecondLen.Name = "tbSecondLen"
        Me.tbSecondLen.Size = New System.Drawing.Size(100, 35)
        Me.tbSecondLen.TabIndex = 21
        Me.tbSecondLen.Text = "0"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(300, 315)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(120, 29)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "长度3"
        '
        'tbLen3
        '
        Me.tbLen3.Location = New System.Drawing.Point(423, 310)
        Me.tbLen3.Name = "tbLen3"
        Me.tbLen3.Size = New System.Drawing.Size(100, 35)
        Me.tbLen3.TabIndex = 23
        Me.tbLen3.Text = "0"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(822, 365)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(141, 61)
        Me.btnOK.TabIndex = 24
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(992, 365)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(141, 61)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "退出"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PlaceTP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1163, 461)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbLen3)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.tbSecondLen)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.tbOffsetMid)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.tbOffsetEndV)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbOffsetEnd)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbOffsetStart)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnMidFace)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnEndRef)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnEndFace)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnStartFace)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbxStyle)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxType)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PlaceTP"
        Me.Text = "放置铜排"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnStartFace As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnEndFace As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnEndRef As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnMidFace As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbOffsetStart As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbOffsetEnd As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbOffsetEndV As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbOffsetMid As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbSecondLen As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tbLen3 As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
