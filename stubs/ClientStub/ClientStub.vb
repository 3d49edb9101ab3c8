' Stand-in for the client's main program (Mellalix.exe, MstxWinClient.exe, RmcWinClient.exe): an
' empty window with the title that the programs look for, taken from the file's own name.
Imports System.Windows.Forms

Public Class ClientStub
    Shared Sub Main()
        Dim name As String = IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        Application.Run(New Form With {.Text = If(name = "RmcWinClient", "RmcWinClientMain", "FrmCltMain")})
    End Sub
End Class
