Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SetNTService.FrmSetSve
        End Sub
    End Class
End Namespace
