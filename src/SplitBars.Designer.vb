<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitBars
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
        Me.btnMateFace = New System.Windows.Forms.Button()
        Me.AOffset = New System.Windows.Forms.TextBox()
        Me.cbXSC = New System.Windows.Forms.CheckBox()
        Me.cbXSB = New System.Windows.Forms.CheckBox()
        Me.cbXSA = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cbXSN = New System.Windows.Forms.CheckBox()
        Me.cbXSP = New System.Windows.Forms.CheckBox()
        Me.BOffset = New System.Windows.Forms.TextBox()
        Me.COffset = New System.Windows.Forms.TextBox()
        Me.NOffset = New System.Windows.Forms.TextBox()
        Me.POffset = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnMateFace
        '
        Me.btnMateFace.Image = My.Resources.Resources.Selection1
        Me.btnMateFace.Location = New System.Drawing.Point(11, 11)
        Me.btnMateFace.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMateFace.Name = "btnMateFace"
        Me.btnMateFace.Size = New System.Drawing.Size(37, 37)
        Me.btnMateFace.TabIndex = 15
        Me.btnMateFace.UseVisualStyleBackColor = True
        '
        'AOffset
        '
        Me.AOffset.Location = New System.Drawing.Point(52, 50)
        Me.AOffset.Margin = New System.Windows.Forms.Padding(2)
        Me.AOffset.Name = "AOffset"
        Me.AOffset.Size = New System.Drawing.Size(70, 21)
        Me.AOffset.TabIndex = 17
        Me.AOffset.Text = "300"
        '
        'cbXSC
        '
        Me.cbXSC.AutoSize = True
        Me.cbXSC.Checked = True
        Me.cbXSC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbXSC.Location = New System.Drawing.Point(14, 102)
        Me.cbXSC.Margin = New System.Windows.Forms.Padding(2)
        Me.cbXSC.Name = "cbXSC"
        Me.cbXSC.Size = New System.Drawing.Size(30, 16)
        Me.cbXSC.TabIndex = 32
        Me.cbXSC.Text = "C"
        Me.cbXSC.UseVisualStyleBackColor = True
        '
        'cbXSB
        '
        Me.cbXSB.AutoSize = True
        Me.cbXSB.Checked = True
        Me.cbXSB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbXSB.Location = New System.Drawing.Point(14, 77)
        Me.cbXSB.Margin = New System.Windows.Forms.Padding(2)
        Me.cbXSB.Name = "cbXSB"
        Me.cbXSB.Size = New System.Drawing.Size(30, 16)
        Me.cbXSB.TabIndex = 31
        Me.cbXSB.Text = "B"
        Me.cbXSB.UseVisualStyleBackColor = True
        '
        'cbXSA
        '
        Me.cbXSA.AutoSize = True
        Me.cbXSA.Checked = True
        Me.cbXSA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbXSA.Location = New System.Drawing.Point(14, 52)
        Me.cbXSA.Margin = New System.Windows.Forms.Padding(2)
        Me.cbXSA.Name = "cbXSA"
        Me.cbXSA.Size = New System.Drawing.Size(30, 16)
        Me.cbXSA.TabIndex = 30
        Me.cbXSA.Text = "A"
        Me.cbXSA.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(52, 22)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox1.TabIndex = 35
        Me.CheckBox1.Text = "向后折弯"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(11, 184)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(113, 40)
        Me.btnOK.TabIndex = 36
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cbXSN
        '
        Me.cbXSN.AutoSize = True
        Me.cbXSN.Location = New System.Drawing.Point(14, 125)
        Me.cbXSN.Margin = New System.Windows.Forms.Padding(2)
        Me.cbXSN.Name = "cbXSN"
        Me.cbXSN.Size = New System.Drawing.Size(30, 16)
        Me.cbXSN.TabIndex = 37
        Me.cbXSN.Text = "N"
        Me.cbXSN.UseVisualStyleBackColor = True
        '
        'cbXSP
        '
        Me.cbXSP.AutoSize = True
        Me.cbXSP.Location = New System.Drawing.Point(14, 152)
        Me.cbXSP.Margin = New System.Windows.Forms.Padding(2)
        Me.cbXSP.Name = "cbXSP"
        Me.cbXSP.Size = New System.Drawing.Size(30, 16)
        Me.cbXSP.TabIndex = 38
        Me.cbXSP.Text = "P"
        Me.cbXSP.UseVisualStyleBackColor = True
        '
        'BOffset
        '
        Me.BOffset.Location = New System.Drawing.Point(52, 75)
        Me.BOffset.Margin = New System.Windows.Forms.Padding(2)
        Me.BOffset.Name = "BOffset"
        Me.BOffset.Size = New System.Drawing.Size(70, 21)
        Me.BOffset.TabIndex = 39
        Me.BOffset.Text = "500"
        '
        'COffset
        '
        Me.COffset.Location = New System.Drawing.Point(52, 100)
        Me.COffset.Margin = New System.Windows.Forms.Padding(2)
        Me.COffset.Name = "COffset"
        Me.COffset.Size = New System.Drawing.Size(70, 21)
        Me.COffset.TabIndex = 40
        Me.COffset.Text = "700"
        '
        'NOffset
        '
        Me.NOffset.Location = New System.Drawing.Point(52, 125)
        Me.NOffset.Margin = New System.Windows.Forms.Padding(2)
        Me.NOffset.Name = "NOffset"
        Me.NOffset.Size = New System.Drawing.Size(70, 21)
        Me.NOffset.TabIndex = 41
        Me.NOffset.Text = "500"
        '
        'POffset
        '
        Me.POffset.Location = New System.Drawing.Point(52, 150)
        Me.POffset.Margin = New System.Windows.Forms.Padding(2)
        Me.POffset.Name = "POffset"
        Me.POffset.Size = New System.Drawing.Size(70, 21)
        Me.POffset.TabIndex = 42
        Me.POffset.Text = "500"
        '
        'SplitBars
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(134, 235)
        Me.Controls.Add(Me.POffset)
        Me.Controls.Add(Me.NOffset)
        Me.Controls.Add(Me.COffset)
        Me.Controls.Add(Me.BOffset)
        Me.Controls.Add(Me.cbXSP)
        Me.Controls.Add(Me.cbXSN)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.cbXSC)
        Me.Controls.Add(Me.cbXSB)
        Me.Controls.Add(Me.cbXSA)
        Me.Controls.Add(Me.btnMateFace)
        Me.Controls.Add(Me.AOffset)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplitBars"
        Me.ShowIcon = False
        Me.Text = "分割水平排"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnMateFace As System.Windows.Forms.Button
    Friend WithEvents AOffset As System.Windows.Forms.TextBox
    Friend WithEvents cbXSC As System.Windows.Forms.CheckBox
    Friend WithEvents cbXSB As System.Windows.Forms.CheckBox
    Friend WithEvents cbXSA As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cbXSN As System.Windows.Forms.CheckBox
    Friend WithEvents cbXSP As System.Windows.Forms.CheckBox
    Friend WithEvents BOffset As System.Windows.Forms.TextBox
    Friend WithEvents COffset As System.Windows.Forms.TextBox
    Friend WithEvents NOffset As System.Windows.Forms.TextBox
    Friend WithEvents POffset As System.Windows.Forms.TextBox

End Class
