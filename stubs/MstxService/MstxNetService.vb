' Stand-in for the client's Windows service Mstx_Service_CS.exe (service "MstxNetService"): it
' only notes its start and stop in Mstx_Service_CS.log beside it.
Imports System.ServiceProcess

Public Class MstxNetService
    Inherits ServiceBase

    Public Sub New()
        ServiceName = "MstxNetService"
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        Note("start")
    End Sub

    Protected Overrides Sub OnStop()
        Note("stop")
    End Sub

    Private Sub Note(ByVal what As String)
        IO.File.AppendAllText(IO.Path.ChangeExtension(GetType(MstxNetService).Assembly.Location, ".log"), what & vbLf)
    End Sub

    Shared Sub Main()
        ServiceBase.Run(New MstxNetService)
    End Sub
End Class
