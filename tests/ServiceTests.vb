Imports System.IO
Imports SetNTService

Public Class ServiceTests
    Inherits OpenPanel(Of FrmSetSve)

    <Fact>
    Public Sub InstallStartStopAndRemoveTheService()
        ' The log is deleted first so that the last check sees only this test's start and stop
        ' notes.
        File.Delete(ProgramDir & "Mstx_Service_CS.log")
        Assert.Equal({"安装服务成功。"}, Click(frm, "SetServiceBtn_Click", "OK"))
        Assert.Equal({"MstxNetService该服务已经存在，不用重复安装。"}, Click(frm, "SetServiceBtn_Click", "OK"))
        Assert.Equal({"MstxNetService已成功启动。"}, Click(frm, "StartServiceBtn_Click", "OK"))
        ' A second start fails because the service already runs; the handler shows one message
        ' starting with the error word, and Single proves no other dialog opened.
        Assert.StartsWith("Start Error", Click(frm, "StartServiceBtn_Click", "OK").Single())
        Assert.Equal({"MstxNetService已成功停止。"}, Click(frm, "StopServiceBtn_Click", "OK"))
        Assert.StartsWith("Stop Error", Click(frm, "StopServiceBtn_Click", "OK").Single())
        Assert.Equal({"卸载服务成功。"}, Click(frm, "RemoveServiceBtn_Click", "OK"))
        Assert.Equal({"MstxNetService不存在。"}, Click(frm, "RemoveServiceBtn_Click", "OK"))
        ' Exactly one start note and one stop note show that the failed second start and second
        ' stop never reached the service.
        Assert.Equal("start" & vbLf & "stop" & vbLf, File.ReadAllText(ProgramDir & "Mstx_Service_CS.log"))
    End Sub

    <Fact>
    Public Sub AnEmptyPathOrNameStopsInstallAndRemove()
        frm.cServiceExePathTxt.Text = ""
        Assert.Equal({"程序路径为空或服务名为空，无法继续安装。"}, Click(frm, "SetServiceBtn_Click", "OK"))
        frm.cServiceExePathTxt.Text = ProgramDir & "Mstx_Service_CS.exe"
        frm.SvcNameTxt.Text = ""
        Assert.Equal({"程序路径为空或服务名为空，无法继续。"}, Click(frm, "RemoveServiceBtn_Click", "OK"))
    End Sub
End Class
