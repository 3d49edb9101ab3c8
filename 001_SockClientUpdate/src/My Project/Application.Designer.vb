Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SockClientUpdate.UpdateFrm
        End Sub
    End Class
End Namespace
