<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CombineBar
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
        Me.cbXSA = New System.Windows.Forms.CheckBox()
        Me.cbXSB = New System.Windows.Forms.CheckBox()
        Me.cbXSC = New System.Windows.Forms.CheckBox()
        Me.cbXSN = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cbXSA
        '
        Me.cbXSA.AutoSize = True
        Me.cbXSA.Checked = True
        Me.cbXSA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbXSA.Location = New System.Drawing.Point(14, 14)
        Me.cbXSA.Name = "cbXSA"
        Me.cbXSA.Size = New System.Drawing.Size(30, 16)
        Me.cbXSA.TabIndex = 0
        Me.cbXSA.Text = "A"
        Me.cbXSA.UseVisualStyleBackColor = True
        '
        'cbXSB
        '
        Me.cbXSB.AutoSize = True
        Me.cbXSB.Checked = True
        Me.cbXSB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbXSB.Location = New System.Drawing.Point(14, 39)
        Me.cbXSB.Name = "cbXSB"
        Me.cbXSB.Size = New System.Drawing.Size(30, 16)
        Me.cbXSB.TabIndex = 1
        Me.cbXSB.Text = "B"
        Me.cbXSB.UseVisualStyleBackColor = True
        '
        'cbXSC
        '
        Me.cbXSC.AutoSize = True
        Me.cbXSC.Checked = True
        Me.cbXSC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbXSC.Location = New System.Drawing.Point(14, 64)
        Me.cbXSC.Name = "cbXSC"
        Me.cbXSC.Size = New System.Drawing.Size(30, 16)
        Me.cbXSC.TabIndex = 2
        Me.cbXSC.Text = "C"
        Me.cbXSC.UseVisualStyleBackColor = True
        '
        'cbXSN
        '
        Me.cbXSN.AutoSize = True
        Me.cbXSN.Location = New System.Drawing.Point(14, 89)
        Me.cbXSN.Name = "cbXSN"
        Me.cbXSN.Size = New System.Drawing.Size(30, 16)
        Me.cbXSN.TabIndex = 3
        Me.cbXSN.Text = "N"
        Me.cbXSN.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(11, 118)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(60, 30)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(77, 118)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 30)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CombineBar
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(148, 160)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cbXSN)
        Me.Controls.Add(Me.cbXSC)
        Me.Controls.Add(Me.cbXSB)
        Me.Controls.Add(Me.cbXSA)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CombineBar"
        Me.ShowIcon = False
        Me.Text = "合并水平排"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cbXSA As System.Windows.Forms.CheckBox
    Friend WithEvents cbXSB As System.Windows.Forms.CheckBox
    Friend WithEvents cbXSC As System.Windows.Forms.CheckBox
    Friend WithEvents cbXSN As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
