''' <summary>
''' Downloads one file from Url &amp; cFile into the temp subfolder of curPath, using an
''' asynchronous WebClient transfer. The caller sets the three public fields, calls Down and then
''' polls isCompleted. The completion handler stores any error in cError and sets isCompleted only
''' when the transfer was not cancelled.
''' </summary>
Public Class DownFileCls
    Public Url As String
    Public cFile As String
    Public curPath As String
    Private WithEvents myWebClient As System.Net.WebClient
    Public isCompleted As Boolean = False
    Public cError As Exception
    Public Sub Down()
        myWebClient = New System.Net.WebClient()
        SyncLock myWebClient
            myWebClient.DownloadFileAsync(New Uri(Url & cFile), curPath & "temp\" & cFile)
        End SyncLock
    End Sub
    Private Sub ShowDownProgress(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        UpdateFrm.ProgressBar1.Value = e.ProgressPercentage
        Application.DoEvents()
    End Sub
    Private Sub myWebClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles myWebClient.DownloadFileCompleted
        cError = e.Error
        If e.Cancelled Then
            isCompleted = False
        Else
            isCompleted = True
        End If
    End Sub
End Class
