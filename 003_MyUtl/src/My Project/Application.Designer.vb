Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MyUtl.FrmUtl
        End Sub
    End Class
End Namespace
