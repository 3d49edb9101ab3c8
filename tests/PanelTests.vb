Imports System.IO
Imports SetNTService

''' <summary>
''' xUnit builds a new instance for each test, so each test gets a fresh FrmSetSve past its
''' password, with the client files copied in and no cAppCfg.xml left over.
''' </summary>
Public Class PanelTests
    Inherits OpenPanel(Of FrmSetSve)

    <Fact>
    Public Sub PasswordIsAskedAgainUntilAdminAndCancelCloses()
        ' The second dialog carries the error text yet takes "admin" typed into a box, so after a
        ' wrong password the input dialog is shown again with a new prompt.
        Using dialogs As New Answers("wrong", "admin")
            Dim panel As New FrmSetSve()
            panel.Show()
            Assert.Equal({"请输入密码：", "密码不正确！"}, dialogs.Seen)
            Assert.True(panel.Visible)
            panel.Dispose()
        End Using
        ' Cancelling at the second ask leaves the panel hidden.
        Dim cancelled = Opened(Of FrmSetSve)("wrong", "取消")
        Assert.False(cancelled.Visible)
    End Sub

    <Fact>
    Public Sub AutostartIsSetCheckedAndRemoved()
        Dim exe As String = frm.cAutoRunExePathTxt.Text
        Assert.Equal({"成功设置。当前设置：" & exe}, Click(frm, "SetAutoStartBtn_Click", "OK"))
        Assert.Equal({"已设置，当前设置为：" & exe}, Click(frm, "ChkRegtBtn_Click", "OK"))
        Assert.Equal("True", New CSysXML(ProgramDir & "cAppCfg.xml").GetElement("Reg", "xpath"))
        Assert.Equal({"成功删除。当前设置："}, Click(frm, "RemoveAutoStartBtn_Click", "OK"))
        Assert.Equal({"当前设置为空。"}, Click(frm, "ChkRegtBtn_Click", "OK"))
    End Sub

    <Fact>
    Public Sub AutostartNeedsAPathThatIsNotTheServiceAndRemovalANname()
        For Each path In {"", ProgramDir & "Mstx_Service_CS.exe"}
            frm.cAutoRunExePathTxt.Text = path
            Assert.Equal({"请输入自启动程序的全路径名称,自启程序不能是NT服务程序。"}, Click(frm, "SetAutoStartBtn_Click", "OK"))
        Next
        frm.regNameTxt.Text = ""
        Assert.Equal({"请输入自启动程序设置名称"}, Click(frm, "RemoveAutoStartBtn_Click", "OK"))
    End Sub

    <Fact>
    Public Sub MainProgramIsCheckedRunAndClosed()
        ' The panel's default product has the window title RmcWinClientMain, which ClientStub.exe
        ' takes when it runs as RmcWinClient.exe; the window may appear some time after the click,
        ' so it is polled for up to ten seconds.
        Assert.Equal({"主程序未运行。要运行吗", "已经启动主程序。"}, Click(frm, "ChkRunBtn_Click", "Yes", "OK"))
        Assert.True(SeesWindow(frm, "RmcWinClientMain"))
        Assert.Equal({"主程序已经运行。"}, Click(frm, "ChkRunBtn_Click", "OK"))
        Assert.Equal({"已经关闭主程序。"}, Click(frm, "CloseApp_Click", "OK"))
        Assert.False(SeesWindow(frm, "RmcWinClientMain", False))
        ' EndsWhileHung is True only if CloseApp returns while the stopped process is still alive,
        ' so the handler must report the program closed without waiting on a window that takes no
        ' close.
        Assert.True(EndsWhileHung(ProgramDir & "RmcWinClient.exe", Sub() Assert.Equal({"已经关闭主程序。"}, Click(frm, "CloseApp_Click", "OK"))))
    End Sub

    <Fact>
    Public Sub ServerIpIsSetAndReadBack()
        Click(frm, "LocalIP_Click")
        Assert.Contains(Net.IPAddress.Parse(frm.TextBox1.Text), Net.Dns.GetHostAddresses(Net.Dns.GetHostName()))
        frm.TextBox1.Text = "10.1.2.3"
        Assert.Equal({"设置IP成功。"}, Click(frm, "Set_IP_Click", "OK"))
        ' The INI does not hold the address as typed, yet Get_IP gives it back, so the value is
        ' stored encoded and decoded on reading.
        Assert.NotEqual("10.1.2.3", frm.GetMyINI("CntCxIS", "IS", ProgramDir & "Mcstx.ini"))
        frm.TextBox1.Text = ""
        Click(frm, "Get_IP_Click")
        Assert.Equal("10.1.2.3", frm.TextBox1.Text)
        frm.TextBox1.Text = " "
        Assert.Equal({"请输入侦听IP地址。"}, Click(frm, "Set_IP_Click", "OK"))
    End Sub

    <Fact>
    Public Sub CryptEDRoundTripsWhateverTheRandomOffset()
        For i As Integer = 1 To 5000
            ' Encoding and decoding run on separate FrmUtl instances, so the random offset travels
            ' inside the encoded text; 5000 rounds give the random choice many chances to hit a
            ' value that breaks.
            Assert.Equal("192.168.10.254", frm.CryptED("D", frm.CryptED("E", "192.168.10.254")))
            Assert.Equal("192.168.10.254", New MyUtl.FrmUtl().CryptED("D", New MyUtl.FrmUtl().CryptED("E", "192.168.10.254")))
        Next
    End Sub

    <Fact>
    Public Sub ChosenProductIsSaved()
        frm.RadioMstx.Checked = True
        Assert.Equal("MstxWinClient_Svc", frm.regNameTxt.Text)
        Assert.Equal({"保存设置成功。当前进程设置为：MstxWinClient.exe"}, Click(frm, "SaveSetBtn_Click", "OK"))
        Assert.Equal("MstxWinClient.exe", frm.GetMyINI("GuardInfo", "ExeName", ProgramDir & "Mcstx.ini"))
    End Sub

    <Fact>
    Public Sub DialogsFillTheirBoxes()
        Click(frm, "FileDlgBtn_Click", ProgramDir & "Mstx_Service_CS.exe")
        Assert.Equal(ProgramDir & "Mstx_Service_CS.exe", frm.cServiceExePathTxt.Text)
        Click(frm, "selAutoRunExe_Click", ProgramDir & "MstxWinClient.exe")
        Assert.Equal(ProgramDir & "MstxWinClient.exe", frm.cAutoRunExePathTxt.Text)
        Click(frm, "FileBrowseBtn_Click", "Personal")
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Mstx_Service_CS.exe", frm.cServiceExePathTxt.Text)
    End Sub
End Class
