<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlaceBreak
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
        Me.btnTpFace = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnReference = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbDis = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbOffset = New System.Windows.Forms.TextBox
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
        Me.Label1.Text = "铜排面"
        '
        'btnTpFace
        '
        Me.btnTpFace.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnTpFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnTpFace.Location = New System.Drawing.Point(150, 26)
        Me.btnTpFace.Name = "btnTpFace"
        Me.btnTpFace.Size = New System.Drawing.Size(69, 67)
        Me.btnTpFace.TabIndex = 1
        Me.btnTpFace.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(300, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 29)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "位置参考"
        '
        'btnReference
        '
        Me.btnReference.BackgroundImage = My.Resources.Resources.Selection1
        Me.btnReference.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnReference.Location = New System.Drawing.Point(423, 26)
        Me.btnReference.Name = "btnReference"
        Me.btnReference.Size = New System.Drawing.Size(69, 67)
        Me.btnReference.TabIndex = 3
        Me.btnReference.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 29)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "距离"
        '
        'tbDis
        '
        Me.tbDis.Location = New System.Drawing.Point(150, 130)
        Me.tbDis.Name = "tbDis"
        Me.tbDis.Size = New System.Drawing.Size(100, 35)
        Me.tbDis.TabIndex = 5
        Me.tbDis.Text = "300"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(300, 135)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 29)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "间隙"
        '
        'tbOffset
        '
        Me.tbOffset.Location = New System.Drawing.Point(423, 130)
        Me.tbOffset.Name = "tbOffset"
        Me.tbOffset.Size = New System.Drawing.Size(100, 35)
        Me.tbOffset.TabIndex = 7
        Me.tbOffset.Text = "5"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(522, 200)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(141, 61)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(692, 200)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(141, 61)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "退出"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PlaceBreak
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(863, 291)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbOffset)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbDis)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnReference)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnTpFace)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PlaceBreak"
        Me.Text = "打断铜排"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnTpFace As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnReference As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbDis As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbOffset As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
