<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmUtl
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PT_Lab = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.CloseApp = New System.Windows.Forms.Button()
        Me.Get_IP = New System.Windows.Forms.Button()
        Me.Set_IP = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.RunApp = New System.Windows.Forms.Button()
        Me.CopyFile = New System.Windows.Forms.Button()
        Me.SetAutoStart = New System.Windows.Forms.Button()
        Me.CancelAutoStart = New System.Windows.Forms.Button()
        Me.LocalIP = New System.Windows.Forms.Button()
        Me.ChkRunBtn = New System.Windows.Forms.Button()
        Me.ChkRegtBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PT_Lab
        '
        Me.PT_Lab.AutoSize = True
        Me.PT_Lab.Location = New System.Drawing.Point(37, 28)
        Me.PT_Lab.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PT_Lab.Name = "PT_Lab"
        Me.PT_Lab.Size = New System.Drawing.Size(89, 12)
        Me.PT_Lab.TabIndex = 0
        Me.PT_Lab.Text = "请选择相应操作"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(39, 58)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(211, 18)
        Me.ProgressBar1.TabIndex = 3
        '
        'CloseApp
        '
        Me.CloseApp.Location = New System.Drawing.Point(256, 211)
        Me.CloseApp.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CloseApp.Name = "CloseApp"
        Me.CloseApp.Size = New System.Drawing.Size(99, 30)
        Me.CloseApp.TabIndex = 4
        Me.CloseApp.Text = "关闭主程序"
        Me.CloseApp.UseVisualStyleBackColor = True
        '
        'Get_IP
        '
        Me.Get_IP.Location = New System.Drawing.Point(39, 208)
        Me.Get_IP.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Get_IP.Name = "Get_IP"
        Me.Get_IP.Size = New System.Drawing.Size(99, 31)
        Me.Get_IP.TabIndex = 5
        Me.Get_IP.Text = "查看服务器IP"
        Me.Get_IP.UseVisualStyleBackColor = True
        '
        'Set_IP
        '
        Me.Set_IP.Location = New System.Drawing.Point(39, 173)
        Me.Set_IP.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Set_IP.Name = "Set_IP"
        Me.Set_IP.Size = New System.Drawing.Size(99, 31)
        Me.Set_IP.TabIndex = 6
        Me.Set_IP.Text = "设置服务器IP"
        Me.Set_IP.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(95, 105)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(260, 21)
        Me.TextBox1.TabIndex = 7
        '
        'RunApp
        '
        Me.RunApp.Location = New System.Drawing.Point(256, 174)
        Me.RunApp.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.RunApp.Name = "RunApp"
        Me.RunApp.Size = New System.Drawing.Size(99, 30)
        Me.RunApp.TabIndex = 8
        Me.RunApp.Text = "运行主程序"
        Me.RunApp.UseVisualStyleBackColor = True
        '
        'CopyFile
        '
        Me.CopyFile.Enabled = False
        Me.CopyFile.Location = New System.Drawing.Point(256, 58)
        Me.CopyFile.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CopyFile.Name = "CopyFile"
        Me.CopyFile.Size = New System.Drawing.Size(99, 27)
        Me.CopyFile.TabIndex = 9
        Me.CopyFile.Text = "复制文件"
        Me.CopyFile.UseVisualStyleBackColor = True
        '
        'SetAutoStart
        '
        Me.SetAutoStart.Location = New System.Drawing.Point(151, 173)
        Me.SetAutoStart.Name = "SetAutoStart"
        Me.SetAutoStart.Size = New System.Drawing.Size(99, 31)
        Me.SetAutoStart.TabIndex = 10
        Me.SetAutoStart.Text = "设置自启动"
        Me.SetAutoStart.UseVisualStyleBackColor = True
        '
        'CancelAutoStart
        '
        Me.CancelAutoStart.Location = New System.Drawing.Point(151, 210)
        Me.CancelAutoStart.Name = "CancelAutoStart"
        Me.CancelAutoStart.Size = New System.Drawing.Size(99, 31)
        Me.CancelAutoStart.TabIndex = 11
        Me.CancelAutoStart.Text = "取消自启动"
        Me.CancelAutoStart.UseVisualStyleBackColor = True
        '
        'LocalIP
        '
        Me.LocalIP.Location = New System.Drawing.Point(39, 140)
        Me.LocalIP.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.LocalIP.Name = "LocalIP"
        Me.LocalIP.Size = New System.Drawing.Size(99, 29)
        Me.LocalIP.TabIndex = 12
        Me.LocalIP.Text = "查看本机IP"
        Me.LocalIP.UseVisualStyleBackColor = True
        '
        'ChkRunBtn
        '
        Me.ChkRunBtn.Location = New System.Drawing.Point(256, 138)
        Me.ChkRunBtn.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ChkRunBtn.Name = "ChkRunBtn"
        Me.ChkRunBtn.Size = New System.Drawing.Size(99, 30)
        Me.ChkRunBtn.TabIndex = 13
        Me.ChkRunBtn.Text = "检查主程序"
        Me.ChkRunBtn.UseVisualStyleBackColor = True
        '
        'ChkRegtBtn
        '
        Me.ChkRegtBtn.Location = New System.Drawing.Point(151, 138)
        Me.ChkRegtBtn.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ChkRegtBtn.Name = "ChkRegtBtn"
        Me.ChkRegtBtn.Size = New System.Drawing.Size(99, 30)
        Me.ChkRegtBtn.TabIndex = 14
        Me.ChkRegtBtn.Text = "查看自启设置"
        Me.ChkRegtBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(37, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "IP信息："
        '
        'FrmUtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 267)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ChkRegtBtn)
        Me.Controls.Add(Me.ChkRunBtn)
        Me.Controls.Add(Me.LocalIP)
        Me.Controls.Add(Me.CancelAutoStart)
        Me.Controls.Add(Me.SetAutoStart)
        Me.Controls.Add(Me.CopyFile)
        Me.Controls.Add(Me.RunApp)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Set_IP)
        Me.Controls.Add(Me.Get_IP)
        Me.Controls.Add(Me.CloseApp)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PT_Lab)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "FrmUtl"
        Me.Text = "客户端设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PT_Lab As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents CloseApp As Button
    Friend WithEvents Get_IP As Button
    Friend WithEvents Set_IP As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents RunApp As Button
    Friend WithEvents CopyFile As Button
    Friend WithEvents SetAutoStart As Button
    Friend WithEvents CancelAutoStart As Button
    Friend WithEvents LocalIP As Button
    Friend WithEvents ChkRunBtn As Button
    Friend WithEvents ChkRegtBtn As Button
    Friend WithEvents Label1 As Label
End Class
