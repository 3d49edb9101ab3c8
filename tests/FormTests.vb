Imports System.IO

Public Class FormTests
    <Fact>
    Public Sub FrmDlgGivesOkWithTheTextTypedThenCancel()
        ' "secret" matches no button caption, so Answers types it into the dialog's first text box
        ' by tab order and presses the accept button; "取消" then presses the button with that
        ' caption, on the same instance shown a second time.
        Using dlg As New SetNTService.FrmDlg("请输入密码：", True), dialogs As New Answers("secret", "取消")
            Assert.Equal(DialogResult.OK, dlg.ShowDialog())
            Assert.Equal("secret", dlg.InputText.Text)
            Assert.Equal(DialogResult.Cancel, dlg.ShowDialog())
            Assert.Equal({"请输入密码：", "请输入密码："}, dialogs.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub IniValuesRoundTripThroughEachProgram()
        Dim ini As String = Path.GetTempFileName()
        File.WriteAllText(ini, "[Other]" & vbCrLf & "IS=keep" & vbCrLf)
        Dim updater As New SockClientUpdate.UpdateFrm(), panel As New SetNTService.FrmSetSve(), utl As New MyUtl.FrmUtl()
        updater.SetMyINI("CntCxIS", "IS", "10.1.2.3", ini)
        ' The section and key are given in lower case here, so the lookup ignores case; the
        ' [Other] section written first also has an IS key and must stay apart.
        Assert.Equal("10.1.2.3", panel.GetMyINI("cntcxis", "is", ini))
        utl.SetMyINI("CntCxIS", "IS", "10.9.9.9", ini)
        Assert.Equal("10.9.9.9", updater.GetMyINI("CntCxIS", "IS", ini))
        Assert.Equal("keep", utl.GetMyINI("Other", "IS", ini))
        Assert.Equal("", panel.GetMyINI("CntCxIS", "Missing", ini))
    End Sub
End Class
