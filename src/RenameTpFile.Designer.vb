<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RenameTpFile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbFeatureNum = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbSalesNum = New System.Windows.Forms.TextBox()
        Me.tbProductNum = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbDrawingType = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbNum = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbPrefix = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tbType = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbFeatureNum)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.tbSalesNum)
        Me.GroupBox1.Controls.Add(Me.tbProductNum)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.tbDrawingType)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(30, 100)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(700, 161)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "文件名设置"
        '
        'tbFeatureNum
        '
        Me.tbFeatureNum.Location = New System.Drawing.Point(606, 112)
        Me.tbFeatureNum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbFeatureNum.Name = "tbFeatureNum"
        Me.tbFeatureNum.Size = New System.Drawing.Size(72, 35)
        Me.tbFeatureNum.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(488, 114)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 29)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "特征代号"
        '
        'tbSalesNum
        '
        Me.tbSalesNum.Location = New System.Drawing.Point(184, 114)
        Me.tbSalesNum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbSalesNum.Name = "tbSalesNum"
        Me.tbSalesNum.Size = New System.Drawing.Size(164, 35)
        Me.tbSalesNum.TabIndex = 4
        '
        'tbProductNum
        '
        Me.tbProductNum.Location = New System.Drawing.Point(606, 48)
        Me.tbProductNum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbProductNum.Name = "tbProductNum"
        Me.tbProductNum.Size = New System.Drawing.Size(72, 35)
        Me.tbProductNum.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 116)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 29)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "销售订单号"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(488, 50)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 29)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "产品代号"
        '
        'tbDrawingType
        '
        Me.tbDrawingType.Location = New System.Drawing.Point(184, 48)
        Me.tbDrawingType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbDrawingType.Name = "tbDrawingType"
        Me.tbDrawingType.Size = New System.Drawing.Size(164, 35)
        Me.tbDrawingType.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 52)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(157, 29)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "图纸类型代号"
        '
        'tbNum
        '
        Me.tbNum.Location = New System.Drawing.Point(628, 32)
        Me.tbNum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbNum.Name = "tbNum"
        Me.tbNum.Size = New System.Drawing.Size(72, 35)
        Me.tbNum.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(512, 36)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 29)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "流水号"
        '
        'tbPrefix
        '
        Me.tbPrefix.Location = New System.Drawing.Point(156, 32)
        Me.tbPrefix.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbPrefix.Name = "tbPrefix"
        Me.tbPrefix.Size = New System.Drawing.Size(222, 35)
        Me.tbPrefix.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 36)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(109, 29)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "前缀代号"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(13, 280)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(618, 26)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "前缀代号 = 图纸类型代号 + 产品代号 + 销售订单号 + 特征代号"
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(590, 444)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(8, 8, 8, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(140, 60)
        Me.btnCancel.TabIndex = 35
        Me.btnCancel.Text = "退出"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(356, 444)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(8, 8, 8, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(140, 60)
        Me.btnOK.TabIndex = 34
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'tbType
        '
        Me.tbType.Location = New System.Drawing.Point(105, 342)
        Me.tbType.Margin = New System.Windows.Forms.Padding(4)
        Me.tbType.Name = "tbType"
        Me.tbType.Size = New System.Drawing.Size(135, 35)
        Me.tbType.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(25, 345)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(61, 29)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "种类"
        '
        'RenameTpFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(748, 521)
        Me.Controls.Add(Me.tbType)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbNum)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbPrefix)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RenameTpFile"
        Me.Text = "重命名文件"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents tbFeatureNum As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents tbSalesNum As TextBox
    Friend WithEvents tbProductNum As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents tbDrawingType As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents tbNum As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents tbPrefix As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents tbType As TextBox
    Friend WithEvents Label8 As Label
End Class
