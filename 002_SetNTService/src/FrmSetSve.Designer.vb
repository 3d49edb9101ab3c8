<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetSve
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
        Me.SetServiceBtn = New System.Windows.Forms.Button()
        Me.RemoveServiceBtn = New System.Windows.Forms.Button()
        Me.StartServiceBtn = New System.Windows.Forms.Button()
        Me.StopServiceBtn = New System.Windows.Forms.Button()
        Me.ServiceController1 = New System.ServiceProcess.ServiceController()
        Me.cServiceExePathTxt = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FileDlgBtn = New System.Windows.Forms.Button()
        Me.SvcNameTxt = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FileBrowseBtn = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SetAutoStartBtn = New System.Windows.Forms.Button()
        Me.RemoveAutoStartBtn = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CloseApp = New System.Windows.Forms.Button()
        Me.RunApp = New System.Windows.Forms.Button()
        Me.ChkRunBtn = New System.Windows.Forms.Button()
        Me.ChkRegtBtn = New System.Windows.Forms.Button()
        Me.LocalIP = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.regNameTxt = New System.Windows.Forms.TextBox()
        Me.cAutoRunExePathTxt = New System.Windows.Forms.TextBox()
        Me.selAutoRunExe = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Set_IP = New System.Windows.Forms.Button()
        Me.Get_IP = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.SaveSetBtn = New System.Windows.Forms.Button()
        Me.RadioMstx = New System.Windows.Forms.RadioButton()
        Me.RadioRmc = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SetServiceBtn
        '
        Me.SetServiceBtn.Location = New System.Drawing.Point(5, 29)
        Me.SetServiceBtn.Name = "SetServiceBtn"
        Me.SetServiceBtn.Size = New System.Drawing.Size(111, 23)
        Me.SetServiceBtn.TabIndex = 0
        Me.SetServiceBtn.Text = "InstallService"
        Me.SetServiceBtn.UseVisualStyleBackColor = True
        '
        'RemoveServiceBtn
        '
        Me.RemoveServiceBtn.Location = New System.Drawing.Point(131, 28)
        Me.RemoveServiceBtn.Name = "RemoveServiceBtn"
        Me.RemoveServiceBtn.Size = New System.Drawing.Size(94, 23)
        Me.RemoveServiceBtn.TabIndex = 1
        Me.RemoveServiceBtn.Text = "RemoveService"
        Me.RemoveServiceBtn.UseVisualStyleBackColor = True
        '
        'StartServiceBtn
        '
        Me.StartServiceBtn.Location = New System.Drawing.Point(14, 297)
        Me.StartServiceBtn.Name = "StartServiceBtn"
        Me.StartServiceBtn.Size = New System.Drawing.Size(111, 23)
        Me.StartServiceBtn.TabIndex = 2
        Me.StartServiceBtn.Text = "StartService"
        Me.StartServiceBtn.UseVisualStyleBackColor = True
        '
        'StopServiceBtn
        '
        Me.StopServiceBtn.Location = New System.Drawing.Point(140, 297)
        Me.StopServiceBtn.Name = "StopServiceBtn"
        Me.StopServiceBtn.Size = New System.Drawing.Size(94, 23)
        Me.StopServiceBtn.TabIndex = 3
        Me.StopServiceBtn.Text = "StopService"
        Me.StopServiceBtn.UseVisualStyleBackColor = True
        '
        'cServiceExePathTxt
        '
        Me.cServiceExePathTxt.Location = New System.Drawing.Point(9, 101)
        Me.cServiceExePathTxt.Multiline = True
        Me.cServiceExePathTxt.Name = "cServiceExePathTxt"
        Me.cServiceExePathTxt.Size = New System.Drawing.Size(237, 77)
        Me.cServiceExePathTxt.TabIndex = 4
        Me.cServiceExePathTxt.Text = "E:\E-MyProgram\My_OthApp\MyNet_ServiceOK_Vd\Mstx_Service\bin\Release\Mstx_Service.e" & _
    "xe"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FileDlgBtn
        '
        Me.FileDlgBtn.Location = New System.Drawing.Point(9, 72)
        Me.FileDlgBtn.Name = "FileDlgBtn"
        Me.FileDlgBtn.Size = New System.Drawing.Size(127, 23)
        Me.FileDlgBtn.TabIndex = 5
        Me.FileDlgBtn.Text = "选择Windows服务程序"
        Me.FileDlgBtn.UseVisualStyleBackColor = True
        '
        'SvcNameTxt
        '
        Me.SvcNameTxt.Location = New System.Drawing.Point(100, 201)
        Me.SvcNameTxt.Margin = New System.Windows.Forms.Padding(2)
        Me.SvcNameTxt.Name = "SvcNameTxt"
        Me.SvcNameTxt.Size = New System.Drawing.Size(146, 21)
        Me.SvcNameTxt.TabIndex = 6
        Me.SvcNameTxt.Text = "MstxNetService"
        Me.SvcNameTxt.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 204)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "请输入服务名："
        '
        'FileBrowseBtn
        '
        Me.FileBrowseBtn.Location = New System.Drawing.Point(423, 31)
        Me.FileBrowseBtn.Name = "FileBrowseBtn"
        Me.FileBrowseBtn.Size = New System.Drawing.Size(72, 23)
        Me.FileBrowseBtn.TabIndex = 8
        Me.FileBrowseBtn.Text = "浏览目录"
        Me.FileBrowseBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RemoveServiceBtn)
        Me.GroupBox1.Controls.Add(Me.SetServiceBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 236)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(237, 115)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set  Windows Service"
        '
        'SetAutoStartBtn
        '
        Me.SetAutoStartBtn.Location = New System.Drawing.Point(17, 49)
        Me.SetAutoStartBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.SetAutoStartBtn.Name = "SetAutoStartBtn"
        Me.SetAutoStartBtn.Size = New System.Drawing.Size(93, 25)
        Me.SetAutoStartBtn.TabIndex = 10
        Me.SetAutoStartBtn.Text = "设置自动启动"
        Me.SetAutoStartBtn.UseVisualStyleBackColor = True
        '
        'RemoveAutoStartBtn
        '
        Me.RemoveAutoStartBtn.Location = New System.Drawing.Point(17, 83)
        Me.RemoveAutoStartBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.RemoveAutoStartBtn.Name = "RemoveAutoStartBtn"
        Me.RemoveAutoStartBtn.Size = New System.Drawing.Size(93, 25)
        Me.RemoveAutoStartBtn.TabIndex = 11
        Me.RemoveAutoStartBtn.Text = "取消自动启动"
        Me.RemoveAutoStartBtn.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CloseApp)
        Me.GroupBox2.Controls.Add(Me.RunApp)
        Me.GroupBox2.Controls.Add(Me.ChkRunBtn)
        Me.GroupBox2.Controls.Add(Me.ChkRegtBtn)
        Me.GroupBox2.Controls.Add(Me.RemoveAutoStartBtn)
        Me.GroupBox2.Controls.Add(Me.SetAutoStartBtn)
        Me.GroupBox2.Location = New System.Drawing.Point(264, 236)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(231, 115)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Set Windows App"
        '
        'CloseApp
        '
        Me.CloseApp.Location = New System.Drawing.Point(123, 83)
        Me.CloseApp.Margin = New System.Windows.Forms.Padding(2)
        Me.CloseApp.Name = "CloseApp"
        Me.CloseApp.Size = New System.Drawing.Size(93, 25)
        Me.CloseApp.TabIndex = 16
        Me.CloseApp.Text = "关闭主程序"
        Me.CloseApp.UseVisualStyleBackColor = True
        '
        'RunApp
        '
        Me.RunApp.Location = New System.Drawing.Point(123, 49)
        Me.RunApp.Margin = New System.Windows.Forms.Padding(2)
        Me.RunApp.Name = "RunApp"
        Me.RunApp.Size = New System.Drawing.Size(93, 25)
        Me.RunApp.TabIndex = 15
        Me.RunApp.Text = "运行主程序"
        Me.RunApp.UseVisualStyleBackColor = True
        '
        'ChkRunBtn
        '
        Me.ChkRunBtn.Location = New System.Drawing.Point(123, 19)
        Me.ChkRunBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.ChkRunBtn.Name = "ChkRunBtn"
        Me.ChkRunBtn.Size = New System.Drawing.Size(93, 25)
        Me.ChkRunBtn.TabIndex = 14
        Me.ChkRunBtn.Text = "检查主程序"
        Me.ChkRunBtn.UseVisualStyleBackColor = True
        '
        'ChkRegtBtn
        '
        Me.ChkRegtBtn.Location = New System.Drawing.Point(17, 19)
        Me.ChkRegtBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.ChkRegtBtn.Name = "ChkRegtBtn"
        Me.ChkRegtBtn.Size = New System.Drawing.Size(93, 25)
        Me.ChkRegtBtn.TabIndex = 12
        Me.ChkRegtBtn.Text = "查看自启设置"
        Me.ChkRegtBtn.UseVisualStyleBackColor = True
        '
        'LocalIP
        '
        Me.LocalIP.Location = New System.Drawing.Point(170, 24)
        Me.LocalIP.Margin = New System.Windows.Forms.Padding(2)
        Me.LocalIP.Name = "LocalIP"
        Me.LocalIP.Size = New System.Drawing.Size(84, 25)
        Me.LocalIP.TabIndex = 13
        Me.LocalIP.Text = "查看本机IP"
        Me.LocalIP.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(5, 28)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(149, 21)
        Me.TextBox1.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(262, 201)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "自启注册名："
        '
        'regNameTxt
        '
        Me.regNameTxt.Location = New System.Drawing.Point(340, 201)
        Me.regNameTxt.Name = "regNameTxt"
        Me.regNameTxt.Size = New System.Drawing.Size(155, 21)
        Me.regNameTxt.TabIndex = 16
        Me.regNameTxt.Text = "RmcWinClient_Svc"
        Me.regNameTxt.Visible = False
        '
        'cAutoRunExePathTxt
        '
        Me.cAutoRunExePathTxt.Location = New System.Drawing.Point(264, 101)
        Me.cAutoRunExePathTxt.Multiline = True
        Me.cAutoRunExePathTxt.Name = "cAutoRunExePathTxt"
        Me.cAutoRunExePathTxt.Size = New System.Drawing.Size(231, 77)
        Me.cAutoRunExePathTxt.TabIndex = 17
        Me.cAutoRunExePathTxt.Text = "E:\E-MyProgram\My_OthApp\MyNet_ServiceOK_Vd\Mstx_wsApp\bin\Release\RmcWinClient.ex" & _
    "e"
        '
        'selAutoRunExe
        '
        Me.selAutoRunExe.Location = New System.Drawing.Point(264, 72)
        Me.selAutoRunExe.Name = "selAutoRunExe"
        Me.selAutoRunExe.Size = New System.Drawing.Size(127, 23)
        Me.selAutoRunExe.TabIndex = 18
        Me.selAutoRunExe.Text = "选择自启动程序"
        Me.selAutoRunExe.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Set_IP)
        Me.GroupBox3.Controls.Add(Me.Get_IP)
        Me.GroupBox3.Controls.Add(Me.LocalIP)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 356)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(486, 59)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "IP Info"
        '
        'Set_IP
        '
        Me.Set_IP.Location = New System.Drawing.Point(378, 24)
        Me.Set_IP.Margin = New System.Windows.Forms.Padding(2)
        Me.Set_IP.Name = "Set_IP"
        Me.Set_IP.Size = New System.Drawing.Size(93, 25)
        Me.Set_IP.TabIndex = 16
        Me.Set_IP.Text = "设置服务器IP"
        Me.Set_IP.UseVisualStyleBackColor = True
        '
        'Get_IP
        '
        Me.Get_IP.Location = New System.Drawing.Point(272, 24)
        Me.Get_IP.Margin = New System.Windows.Forms.Padding(2)
        Me.Get_IP.Name = "Get_IP"
        Me.Get_IP.Size = New System.Drawing.Size(93, 25)
        Me.Get_IP.TabIndex = 15
        Me.Get_IP.Text = "查看服务器IP"
        Me.Get_IP.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.SaveSetBtn)
        Me.GroupBox4.Controls.Add(Me.RadioMstx)
        Me.GroupBox4.Controls.Add(Me.RadioRmc)
        Me.GroupBox4.Location = New System.Drawing.Point(9, 17)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(389, 44)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select production"
        '
        'SaveSetBtn
        '
        Me.SaveSetBtn.Location = New System.Drawing.Point(325, 14)
        Me.SaveSetBtn.Name = "SaveSetBtn"
        Me.SaveSetBtn.Size = New System.Drawing.Size(57, 23)
        Me.SaveSetBtn.TabIndex = 2
        Me.SaveSetBtn.Text = "保存"
        Me.SaveSetBtn.UseVisualStyleBackColor = True
        '
        'RadioMstx
        '
        Me.RadioMstx.AutoSize = True
        Me.RadioMstx.Location = New System.Drawing.Point(193, 22)
        Me.RadioMstx.Name = "RadioMstx"
        Me.RadioMstx.Size = New System.Drawing.Size(119, 16)
        Me.RadioMstx.TabIndex = 1
        Me.RadioMstx.Text = "Mstx(局域网监控)"
        Me.RadioMstx.UseVisualStyleBackColor = True
        '
        'RadioRmc
        '
        Me.RadioRmc.AutoSize = True
        Me.RadioRmc.Checked = True
        Me.RadioRmc.Location = New System.Drawing.Point(92, 21)
        Me.RadioRmc.Name = "RadioRmc"
        Me.RadioRmc.Size = New System.Drawing.Size(101, 16)
        Me.RadioRmc.TabIndex = 0
        Me.RadioRmc.TabStop = True
        Me.RadioRmc.Text = "Rmc(智能监控)"
        Me.RadioRmc.UseVisualStyleBackColor = True
        '
        'FrmSetSve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(509, 437)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.selAutoRunExe)
        Me.Controls.Add(Me.cAutoRunExePathTxt)
        Me.Controls.Add(Me.regNameTxt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FileBrowseBtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SvcNameTxt)
        Me.Controls.Add(Me.FileDlgBtn)
        Me.Controls.Add(Me.cServiceExePathTxt)
        Me.Controls.Add(Me.StopServiceBtn)
        Me.Controls.Add(Me.StartServiceBtn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "FrmSetSve"
        Me.Text = "mySetUtiles"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SetServiceBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveServiceBtn As System.Windows.Forms.Button
    Friend WithEvents StartServiceBtn As System.Windows.Forms.Button
    Friend WithEvents StopServiceBtn As System.Windows.Forms.Button
    Friend WithEvents ServiceController1 As System.ServiceProcess.ServiceController
    Friend WithEvents cServiceExePathTxt As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileDlgBtn As System.Windows.Forms.Button
    Friend WithEvents SvcNameTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FileBrowseBtn As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SetAutoStartBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveAutoStartBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkRegtBtn As System.Windows.Forms.Button
    Friend WithEvents ChkRunBtn As System.Windows.Forms.Button
    Friend WithEvents RunApp As System.Windows.Forms.Button
    Friend WithEvents CloseApp As System.Windows.Forms.Button
    Friend WithEvents LocalIP As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents regNameTxt As System.Windows.Forms.TextBox
    Friend WithEvents cAutoRunExePathTxt As System.Windows.Forms.TextBox
    Friend WithEvents selAutoRunExe As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Set_IP As System.Windows.Forms.Button
    Friend WithEvents Get_IP As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioMstx As System.Windows.Forms.RadioButton
    Friend WithEvents RadioRmc As System.Windows.Forms.RadioButton
    Friend WithEvents SaveSetBtn As System.Windows.Forms.Button

End Class
