Imports System.IO
Imports MyUtl

Public Class UtlTests
    Inherits OpenPanel(Of FrmUtl)

    ''' <summary>
    ''' Gives an empty string when the Reg element is absent, as after a failed autostart change.
    ''' </summary>
    Private Function RegFlag() As String
        Return New CSysXML(ProgramDir & "cAppCfg.xml").GetElement("Reg", "xpath")
    End Function

    <Fact>
    Public Sub PasswordIsAskedAgainUntilAdminThenTheConfigIsCreated()
        ' The base constructor already opened a panel, so the config is deleted again to see this
        ' login create it with the default server address checked below.
        File.Delete(ProgramDir & "cAppCfg.xml")
        Using dialogs As New Answers("wrong", "admin")
            Dim panel As New FrmUtl()
            panel.Show()
            Assert.Equal({"请输入密码：", "密码不正确！"}, dialogs.Seen)
            panel.Dispose()
        End Using
        Assert.Equal("192.168.1.101", New CSysXML(ProgramDir & "cAppCfg.xml").GetElement("IS", "num"))
    End Sub

    <Fact>
    Public Sub ServerIpIsSetAndReadBackAndLocalIpShown()
        frm.TextBox1.Text = "10.1.2.3"
        Assert.Equal({"设置IP成功。"}, Click(frm, "Set_IP_Click", "OK"))
        frm.TextBox1.Text = ""
        Click(frm, "Get_IP_Click")
        Assert.Equal("10.1.2.3", frm.TextBox1.Text)
        frm.TextBox1.Text = ""
        Assert.Equal({"请输入侦听IP地址。"}, Click(frm, "Set_IP_Click", "OK"))
        Click(frm, "LocalIP_Click")
        Assert.Contains(Net.IPAddress.Parse(frm.TextBox1.Text), Net.Dns.GetHostAddresses(Net.Dns.GetHostName()))
    End Sub

    <Fact>
    Public Sub AutostartIsSetCheckedAndCancelled()
        Dim exe As String = ProgramDir.TrimEnd("/"c) & "\MstxWinClient.exe"
        Using run = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RunKey, True)
            ' The value is removed first, with no error if it is absent, so that setting reports
            ' it was not set before.
            run.DeleteValue("mstxsvc", False)
        End Using
        Assert.Equal({"成功设置自启动（原来未设置）。当前设置为：" & exe}, Click(frm, "SetAutoStart_Click", "OK"))
        Assert.Equal("True", RegFlag())
        Assert.Equal({"已设置，当前设置为：" & exe}, Click(frm, "ChkRegtBtn_Click", "OK"))
        ' Answering No keeps the autostart, as the unchanged flag shows; Yes removes it and sets
        ' the flag to False, and a third cancel finds nothing to remove.
        Assert.Equal({"当前设置：" & exe & "，确实要取消自启动吗？"}, Click(frm, "CancelAutoStart_Click", "No"))
        Assert.Equal("True", RegFlag())
        Assert.Equal({"当前设置：" & exe & "，确实要取消自启动吗？", "成功取消自启动。"}, Click(frm, "CancelAutoStart_Click", "Yes", "OK"))
        Assert.Equal("False", RegFlag())
        Assert.Equal({"当前未设置自启动。"}, Click(frm, "CancelAutoStart_Click", "OK"))
        Assert.Equal({"当前设置为空。"}, Click(frm, "ChkRegtBtn_Click", "OK"))
    End Sub

    <Fact>
    Public Sub AutostartWithoutTheRunKeyShowsTheError()
        ' With the Run key gone, both handlers show their error text and never write the flag, so
        ' it stays empty.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(RunKey)
        Assert.StartsWith("设置自启动出错：", Click(frm, "SetAutoStart_Click", "OK").Single())
        Assert.StartsWith("取消自启动出错：", Click(frm, "CancelAutoStart_Click", "OK").Single())
        Assert.Equal("", RegFlag())
    End Sub

    <Fact>
    Public Sub MainProgramIsRunCheckedAndClosed()
        ' RunApp starts MstxWinClient.exe; as ClientStub.exe under that name, it titles its window
        ' FrmCltMain.
        Assert.Equal({"已经启动主程序。"}, Click(frm, "RunApp_Click", "OK"))
        Assert.True(SeesWindow(frm, "FrmCltMain"))
        Assert.Equal({"主程序已经运行。"}, Click(frm, "ChkRunBtn_Click", "OK"))
        Assert.Equal({"已经关闭主程序。"}, Click(frm, "CloseApp_Click", "OK"))
        Assert.Equal({"主程序未运行。要运行吗"}, Click(frm, "ChkRunBtn_Click", "No"))
        Assert.True(EndsWhileHung(ProgramDir & "MstxWinClient.exe", Sub() Assert.Equal({"已经关闭主程序。"}, Click(frm, "CloseApp_Click", "OK"))))
    End Sub

    <Fact>
    Public Sub ListedFilesAreMovedIntoTheProgramsFolder()
        Dim here As String = Environment.CurrentDirectory
        ' The files are taken from the current directory, so it is moved to a fresh temp folder
        ' and put back in Finally for the tests that follow.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Try
            Dim copier = Opened(Of FrmUtl)()
            ' With no Setup.ini present, the handler still reports that copying is done.
            Assert.Equal({"文件复制完毕。"}, Click(copier, "CopyFile_Click", "OK"))
            ' Setup.ini lists FileCount files as FILE0, FILE1 and so on; the short name
            ' IONICZ~1.DLL must arrive under its long name Ionic.Zip.dll.
            File.WriteAllText("Setup.ini", "[Options]" & vbLf & "FileCount=2" & vbLf & "[Files]" & vbLf & "FILE0=ComnUse.dll" & vbLf & "FILE1=IONICZ~1.DLL" & vbLf)
            File.WriteAllText("ComnUse.dll", "comn")
            File.WriteAllText("IONICZ~1.DLL", "zip")
            ' The first run leaves the CopyFile button disabled; Click calls the handler by
            ' reflection, so the second run goes ahead anyway.
            Assert.False(copier.CopyFile.Enabled)
            Assert.Equal({"文件复制完毕。"}, Click(copier, "CopyFile_Click", "OK"))
            Assert.Equal(copier.ProgressBar1.Maximum, copier.ProgressBar1.Value)
            Assert.Equal("comn", File.ReadAllText(ProgramDir & "ComnUse.dll"))
            Assert.Equal("zip", File.ReadAllText(ProgramDir & "Ionic.Zip.dll"))
            ' The listed files are moved out of the current directory, not copied.
            Assert.False(File.Exists("ComnUse.dll") OrElse File.Exists("IONICZ~1.DLL"))
            copier.Dispose()
        Finally
            Environment.CurrentDirectory = here
        End Try
    End Sub
End Class
