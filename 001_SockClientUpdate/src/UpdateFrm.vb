Imports System.IO
Imports System.Net

Partial Public Class UpdateFrm
    ''' <summary>
    ''' ANSI INI readers and writers used by GetMyINI and SetMyINI; the caller passes a preallocated
    ''' string that the API fills.
    ''' </summary>
    Public Declare Function GetPrivateProfileString _
      Lib "kernel32" Alias "GetPrivateProfileStringA" _
      (ByVal lpApplicationName As String, _
       ByVal lpKeyName As String, _
       ByVal lpDefault As String, _
       ByVal lpReturnedString As String, _
       ByVal nSize As Integer, _
       ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString _
      Lib "kernel32" Alias "WritePrivateProfileStringA" _
      (ByVal lpApplicationName As String, _
       ByVal lpKeyName As String, _
       ByVal lpString As String, _
       ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' SendMessage and FindWindow are used by CloseMyWinApp to close another program's window by
    ''' its title.
    ''' </summary>
    Public Declare Function SendMessage _
    Lib "user32" Alias "SendMessageA" (
     ByVal hwnd As IntPtr,
     ByVal wMsg As Integer,
     ByVal wParam As Integer,
     ByVal lParam As String
 ) As Integer
    Public Declare Function FindWindowEx _
    Lib "user32" Alias "FindWindowExA" (
         ByVal hWnd As IntPtr,
         ByVal hWnd1 As IntPtr,
         ByVal lpsz As String,
         ByVal lpsz1 As String
     ) As IntPtr
    Public Declare Function FindWindow _
    Lib "user32" Alias "FindWindowA" (
     <MarshalAs(UnmanagedType.LPStr)> ByVal lclassName As String,
     ByVal windowTitle As String
 ) As Integer
    Public Const WM_CLOSE As Integer = &H10

    ''' <summary>
    ''' Holds the raw command line; only the exact text "/upd" starts an update.
    ''' </summary>
    Dim cCmdLinePS As String
    ''' <summary>
    ''' When True, message boxes are skipped and the form is kept hidden; the INI file's results in
    ''' [RunInfo] are then the only report.
    ''' </summary>
    Dim isHideMe As Boolean = False
    ''' <summary>
    ''' Starts as the current working directory; Load appends a trailing backslash that every later
    ''' path concatenation relies on.
    ''' </summary>
    Private LocalPath As String = System.Environment.CurrentDirectory
    Private SrvUrl As String
    ''' <summary>
    ''' True downloads the manifest and files; False uses files already staged in the temp folder.
    ''' </summary>
    Private UpdateUseDownLoad As Boolean = True

    Private cWebClient As System.Net.WebClient

    Private cTimeOut As Boolean = False
    Private cCompleted As Boolean = False
    ''' <summary>
    ''' Filled by DoUpdateBtn_Click; DealWithFiles and ChkDownFilesExist read these, so they must be
    ''' set first.
    ''' </summary>
    Private cFiles() As String
    Private cFileCount As Integer = 0

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads settings from the INI file, prepares the temp folder, then either runs the update at
    ''' once or exits; any exception is written to RunInfo/Result before exiting.
    ''' </summary>
    Private Sub UpdateFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            cCmdLinePS = Command()
            cWebClient = New System.Net.WebClient()
            AddHandler cWebClient.DownloadProgressChanged, AddressOf ShowDownProgress
            AddHandler cWebClient.DownloadFileCompleted, AddressOf DownloadFileCompleted

            If LocalPath.Last <> "\" Then
                LocalPath = LocalPath & "\"
            End If
            ''Mellalix.ini 中 [Update] Url 设置了更新服务器时，直接使用它。
            SrvUrl = GetMyINI("Update", "Url", LocalPath & "Mellalix.ini").Trim
            ' With no configured Url, the server is chosen from this host's first IPv4 address: a
            ' first octet of 10 picks the first URL, anything else, including having no IPv4
            ' address, picks the other.
            If SrvUrl = "" Then
                Dim aMyIP As String = ""
                ' Array.Find returns Nothing when there is no IPv4 address; the null-conditional
                ' and If fallback then give "".
                aMyIP = If(Array.Find(Dns.GetHostEntry(Dns.GetHostName).AddressList, Function(a) a.AddressFamily = Sockets.AddressFamily.InterNetwork)?.ToString.Trim, "")
                If aMyIP.Split("."c)(0) = "10" Then
                    SrvUrl = "http://10.0.252.210/FileMagt/MellalixUpdate/"
                Else
                    SrvUrl = "http://203.0.113.233/FileMagt/MellalixUpdate/"
                End If
            End If

            ' Missing keys read as "", so by default the form is hidden and, because Type is not
            ' "download", staged temp files are used.
            Dim aVisible As String = GetMyINI("Update", "Visible", LocalPath & "Mellalix.ini").Trim
            Dim aUpdateType As String = GetMyINI("Update", "Type", LocalPath & "Mellalix.ini").Trim.ToLower
            If aUpdateType = "download" Then UpdateUseDownLoad = True Else UpdateUseDownLoad = False
            If aVisible.ToLower = "true" Then
                isHideMe = False
            Else
                isHideMe = True
            End If
            ' The temp folder is both the download target and the source DealWithFiles copies
            ' from.
            If Not System.IO.Directory.Exists(LocalPath & "temp") Then
                System.IO.Directory.CreateDirectory(LocalPath & "temp")
            End If
            If isHideMe Then
                Me.WindowState = FormWindowState.Minimized
                Me.Visible = False
            End If
            ' Any other command line, including none, exits without updating.
            If cCmdLinePS = "/upd" Then
                Call Me.DoUpdateBtn_Click(sender, e)
            Else
                Application.Exit()
            End If

        Catch ex As Exception
            SetMyINI("RunInfo", "Result", ex.Message.Trim, LocalPath & "Mellalix.ini")
            If isHideMe Then
            Else
                MsgBox("Err:" & ex.Message)
            End If
            Application.Exit()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Main flow: obtain UpdateDL.xml, read the server URL and file list, check the paths, download
    ''' in parallel, wait, close the running client, pause, swap files, start the main executable
    ''' and exit.
    ''' </summary>
    Private Sub DoUpdateBtn_Click(sender As Object, e As EventArgs) Handles DoUpdateBtn.Click
        Try
            If UpdateUseDownLoad Then
                ' Download mode fetches the manifest synchronously into the program folder;
                ' otherwise a manifest staged in temp is moved into place.
                DownLoadFiles("UpdateDL.xml", "UpdateDL.xml")
            Else
                If IO.File.Exists(LocalPath & "temp\UpdateDL.xml") Then
                    Dim cF As New IO.FileInfo(LocalPath & "temp\UpdateDL.xml")
                    cF.CopyTo(LocalPath & "UpdateDL.xml", True)
                    cF.Delete()
                End If
            End If
            Dim aUrl As String = ""
            Dim aFiles As String = ""
            ' Without a manifest, aUrl and aFiles stay empty and the defaults below apply.
            If IO.File.Exists(LocalPath & "UpdateDL.xml") Then
                Dim cXml As New CSysXML(LocalPath & "UpdateDL.xml")
                aUrl = cXml.GetElement("Server", "Url")
                aFiles = cXml.GetElement("Update", "Files")

            End If
            ' A manifest URL overrides the INI or address-based choice; the trailing slash lets
            ' file names be appended directly.
            If aUrl.Trim <> "" Then SrvUrl = aUrl
            If SrvUrl.Last <> "/" Then SrvUrl = SrvUrl & "/"
            If aFiles.Trim = "" Then aFiles = "Mellalix.exe,ComnUse.dll"
            ' Entries are not trimmed: "a.dll, b.dll" gives " b.dll" with a leading space.
            cFiles = Split(aFiles, ",")
            ''列表中的文件只能放在程序目录之内。
            Dim aDir As String = IO.Path.GetFullPath(LocalPath.Replace("\", IO.Path.DirectorySeparatorChar))
            ' Example: LocalPath C:\App\ and entry ..\x.dll resolve to C:\x.dll, which does not
            ' start with C:\App\, so the update aborts before anything is downloaded.
            For Each aFile As String In cFiles
                If Not IO.Path.GetFullPath(aDir & aFile.Replace("\", IO.Path.DirectorySeparatorChar)).StartsWith(aDir) Then Throw New Exception("文件不在程序目录内：" & aFile)
            Next
            cFileCount = cFiles.Length
            If UpdateUseDownLoad Then
                ' VB bounds make these cFileCount+1 long; only indexes 0 to cFileCount-1 are used.
                Dim cDF(cFileCount) As DownFileCls
                Dim cThd(cFileCount) As System.Threading.Thread
                For i As Integer = 0 To cFileCount - 1
                    cDF(i) = New DownFileCls
                    cDF(i).Url = SrvUrl
                    cDF(i).cFile = cFiles(i)
                    cDF(i).curPath = LocalPath
                    ' Each thread only starts its object's asynchronous download and returns;
                    ' completion is tracked through isCompleted.
                    cThd(i) = New System.Threading.Thread(AddressOf cDF(i).Down)
                    cThd(i).Start()
                Next
                ' The bar shows fixed stages (a third, a half, full), not byte progress.
                ProgressBar1.Value = ProgressBar1.Maximum / 3
                Dim aTms As TimeSpan
                Dim aTme As DateTime
                aTme = Now
                ' Polls until every isCompleted is True; DoEvents keeps the form responsive. It
                ' gives up when the Minutes part of the elapsed time exceeds 15, i.e. at 16
                ' minutes.
                Do While True
                    ProgressBar1.Value = ProgressBar1.Maximum / 2
                    Dim aCompleted As Boolean = True
                    For i = 0 To cFileCount - 1
                        If cDF(i).isCompleted = False Then aCompleted = False : Exit For
                    Next
                    If aCompleted Then Exit Do
                    Application.DoEvents()
                    aTms = Now - aTme
                    If aTms.Minutes > 15 Then cTimeOut = True : Exit Do
                Loop
                ProgressBar1.Value = ProgressBar1.Maximum
                ' On timeout, "TimeOut" is logged and no installed file is touched.
                If cTimeOut Then
                    SetMyINI("RunInfo", "Result", "TimeOut", LocalPath & "Mellalix.ini")
                    Application.Exit()
                    Exit Sub
                End If
                ' The first stored download error is rethrown, so the catch logs it and exits
                ' before any file is replaced.
                For i = 0 To cFileCount - 1
                    If cDF(i).cError IsNot Nothing Then Throw cDF(i).cError
                Next
            End If

            ' The client window must be closed so its files can be replaced.
            CloseMyWinApp("FrmCltMain")
            If isHideMe Then
            Else
                MsgBox("下载完成,并关闭Mcstx.exe。")
            End If
            ' WaitSomeSeconds compares only the Seconds part, so this returns after about 31
            ' seconds.
            WaitSomeSeconds(30)
            DealWithFiles()
            If isHideMe Then
            Else
                MsgBox("文件处理完成,并将启动Mcstx.exe。")
            End If
            Process.Start(LocalPath & "Mellalix.exe")
            If isHideMe Then
            Else
                MsgBox("已经启动 Mellalix，Update将退出。")
            End If
            Application.Exit()
        Catch ex As Exception
            ' The logged message has the current time appended.
            SetMyINI("RunInfo", "Result", ex.Message.Trim & "Time:" & Now().ToString, LocalPath & "Mellalix.ini")
            If isHideMe Then
            Else
                MsgBox("Err:" & ex.Message)
            End If
            Application.Exit()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Uses cFiles from an earlier update run; if none has run, cFileCount is 0 and nothing is
    ''' processed.
    ''' </summary>
    Private Sub UpdateBtn_Click(sender As Object, e As EventArgs) Handles UpdateBtn.Click
        DealWithFiles()
    End Sub
    ''' <summary>
    ''' Busy-waits with DoEvents until the Seconds part of the elapsed time exceeds WaitSeconds.
    ''' </summary>
    Private Sub WaitSomeSeconds(ByVal WaitSeconds As Integer)
        Dim aTimespan As TimeSpan
        Dim aTime1, aTime2 As DateTime
        aTime1 = Now
        Do While True
            aTime2 = Now
            aTimespan = aTime2 - aTime1
            If aTimespan.Seconds > WaitSeconds Then
                Exit Do
            End If
            Application.DoEvents()
        Loop
    End Sub
    ''' <summary>
    ''' Returns False at the first listed file missing from temp; True when all exist or the list is
    ''' empty.
    ''' </summary>
    Private Function ChkDownFilesExist() As Boolean
        Dim aFullSaveFileName(cFileCount) As String
        Dim aSaveFileInfo(cFileCount) As IO.FileInfo
        For i = 0 To cFileCount - 1
            aFullSaveFileName(i) = LocalPath & "temp\" & cFiles(i)
            aSaveFileInfo(i) = New System.IO.FileInfo(aFullSaveFileName(i))
            If aSaveFileInfo(i).Exists = False Then ChkDownFilesExist = False : Exit Function
        Next
        ChkDownFilesExist = True
    End Function
    ''' <summary>
    ''' Synchronous download to LocalPath, overwriting any existing file; it blocks the form until
    ''' done.
    ''' </summary>
    Private Sub DownLoadFiles(ByVal DownFileName As String, ByVal SaveFileName As String)
        SyncLock cWebClient
            cWebClient.DownloadFile(New Uri(SrvUrl & DownFileName), LocalPath & SaveFileName)
        End SyncLock
    End Sub

    Private Sub ShowDownProgress(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ProgressBar1.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Only records completion in cCompleted.
    ''' </summary>
    Public Sub DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        cCompleted = True
    End Sub
    ''' <summary>
    ''' Finds a top-level window by exact title, sends WM_CLOSE, and repeats until it is gone or 10
    ''' seconds pass; errors are ignored and the caller is not told whether it closed.
    ''' </summary>
    Private Sub CloseMyWinApp(Optional ByVal cWinTitle As String = "FrmCltMain")
        On Error Resume Next
        Dim WinApp As Integer
        WinApp = FindWindow(vbNullString, cWinTitle)
        If WinApp > 0 Then
            SendMessage(WinApp, WM_CLOSE, 0, 0)
            WinApp = FindWindow(vbNullString, cWinTitle)

            ''窗口10秒内仍未关闭时不再等待。
            Dim aTme As DateTime = Now
            Do While WinApp <> 0 And (Now - aTme).TotalSeconds < 10
                SendMessage(WinApp, WM_CLOSE, 0, 0)
                WinApp = FindWindow(vbNullString, cWinTitle)

            Loop
        End If
    End Sub

    ''' <summary>
    ''' For each listed file with a staged copy in temp, the installed file is copied to name.bak
    ''' (overwriting an older backup) and deleted, then the staged copy is moved in. Example:
    ''' temp\sub\b.dll replaces sub\b.dll and leaves sub\b.dll.bak. Files without a staged copy stay
    ''' untouched; an error stops the remaining files, is logged, and exits.
    ''' </summary>
    Private Sub DealWithFiles()
        Try
            Dim aFullWorkFileName(cFileCount) As String
            Dim aFullCurrentFileName(cFileCount) As String
            Dim aWorkFileInfo(cFileCount) As IO.FileInfo
            Dim aCurrentFileInfo(cFileCount) As IO.FileInfo
            For i = 0 To cFileCount - 1
                aFullWorkFileName(i) = LocalPath & "temp\" & cFiles(i)
                aFullCurrentFileName(i) = LocalPath & cFiles(i)
            Next
            For i = 0 To cFileCount - 1
                aWorkFileInfo(i) = New System.IO.FileInfo(aFullWorkFileName(i))
                aCurrentFileInfo(i) = New System.IO.FileInfo(aFullCurrentFileName(i))
                If aWorkFileInfo(i).Exists Then
                    If aCurrentFileInfo(i).Exists Then
                        aCurrentFileInfo(i).CopyTo(aFullCurrentFileName(i) & ".bak", True)
                        aCurrentFileInfo(i).Delete()
                        Application.DoEvents()
                    End If
                    aWorkFileInfo(i).CopyTo(aFullCurrentFileName(i), True)
                    aWorkFileInfo(i).Delete()
                    Application.DoEvents()
                End If
            Next
        Catch ex As Exception
            SetMyINI("RunInfo", "Result", ex.Message.Trim, LocalPath & "Mellalix.ini")
            If isHideMe Then
            Else
                MsgBox("文件处理Err：" & ex.Message)
            End If
            Application.Exit()
            Exit Sub
        End Try
    End Sub


    Private Sub UpdateFrm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Keeps the form hidden whenever something makes it visible while in hidden mode.
        If isHideMe AndAlso Me.Visible Then Me.Visible = False
    End Sub

    Private Sub UpdateFrm_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        cWebClient = Nothing
    End Sub

    Private Sub UpdateFrm_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        MyBase.Dispose()
    End Sub


    ''' <summary>
    ''' Uses a 256-character buffer; the API returns the count of characters copied and Left keeps
    ''' just those, so longer values come back cut short and a missing key gives "".
    ''' </summary>
    Public Function GetMyINI(ByVal mSection As String, _
                           ByVal keyword As String, Optional ByVal _
                           MyIni As String = "Mellalix.ini") As String
        On Error Resume Next
        Dim ReturnString As String
        Dim I As Integer
        ReturnString = Space$(256)
        I = GetPrivateProfileString(mSection, keyword, "", ReturnString, _
        Len(ReturnString), MyIni)
        GetMyINI = Strings.Left(ReturnString, I)
    End Function
    ''' <summary>
    ''' Creates or overwrites the key; the API's return value is ignored.
    ''' </summary>
    Public Sub SetMyINI(ByVal mSection As String, _
                            ByVal keyword As String, _
                            ByVal KeyValue As String, Optional ByVal MyIni As String = "Mellalix.ini")
        WritePrivateProfileString(mSection, keyword, KeyValue, MyIni)
    End Sub


End Class
