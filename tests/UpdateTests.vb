Imports System.IO

''' <summary>Runs SockClientUpdate.exe as the client runs it, in the client's folder.</summary>
Public Class UpdateTests
    ''' <summary>
    ''' Nothing is expected to listen on port 9 of the loopback, so a download from this URL fails.
    ''' </summary>
    Private Const Nowhere As String = "http://127.0.0.1:9/"
    Private ReadOnly served As String = Built & "www/FileMagt/MellalixUpdate/"
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty client folder.
    ''' </summary>
    Private ReadOnly client As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName & "/"

    ''' <summary>
    ''' With UseShellExecute off, the working directory set here becomes the started process's
    ''' current directory, which the updater takes as the client's folder.
    ''' </summary>
    Private Function Start(exe As String, args As String, Optional dir As String = Nothing) As Process
        Return Process.Start(New ProcessStartInfo(exe, args) With {.WorkingDirectory = dir, .UseShellExecute = False})
    End Function

    ''' <summary>Runs the update with this Mellalix.ini; False when it does not exit in time.</summary>
    Private Function Update(type As String, url As String, Optional args As String = "/upd") As Boolean
        File.WriteAllText(client & "Mellalix.ini", "[Update]" & vbCrLf & "Type=" & type & vbCrLf & "Visible=false" & vbCrLf & "Url=" & url & vbCrLf)
        Using updater = Start("mono", """" & Built & "SockClientUpdate.exe"" " & args, client)
            ' A timeout returns False; disposing the Process does not end the updater.
            Return updater.WaitForExit(90000)
        End Using
    End Function

    Private Function Result() As String
        Return New SockClientUpdate.UpdateFrm().GetMyINI("RunInfo", "Result", client & "Mellalix.ini")
    End Function

    ''' <summary>Ends the Mellalix.exe that the update started; False when none runs.</summary>
    Private Function EndRestartedClient() As Boolean
        ' pkill -f matches the whole command line as a regular expression, in which the dot stands
        ' for any character: for the client folder /tmp/x/ the pattern /tmp/x.Mellalix.exe matches
        ' a command line holding /tmp/x/Mellalix.exe. pkill exits with 0 only when some process
        ' matched.
        Using pkill = Start("pkill", "-f " & client.TrimEnd("/"c) & ".Mellalix.exe")
            pkill.WaitForExit()
            Return pkill.ExitCode = 0
        End Using
    End Function

    <Fact>
    Public Sub DownloadUpdateReplacesTheFilesAndRestartsTheClient()
        File.Copy(Built & "ClientStub.exe", served & "Mellalix.exe", True)
        File.Copy(Built & "ClientStub.exe", client & "Mellalix.exe")
        File.WriteAllText(client & "ComnUse.dll", "old")
        ' The server serves the tree under Built/www; the client is started first so that the
        ' update finds it running, and the sleep lets both come up.
        Using server = Start("python3", "-m http.server 8090 --bind 127.0.0.1 --directory " & Built & "www"),
              running = Start("mono", client & "Mellalix.exe")
            Threading.Thread.Sleep(3000)
            Assert.True(Update("download", "http://127.0.0.1:8090/FileMagt/MellalixUpdate/"))
            server.Kill()
            ' The update must have ended the client that was running.
            Assert.True(running.HasExited)
        End Using
        Assert.Equal("", Result())
        Assert.Equal(File.ReadAllText(served & "ComnUse.dll"), File.ReadAllText(client & "ComnUse.dll"))
        Assert.Equal("old", File.ReadAllText(client & "ComnUse.dll.bak"))
        ' Both copies of the exe hold the same bytes, yet the old one is still kept as a .bak, so
        ' files are backed up whether or not they changed.
        Assert.Equal(File.ReadAllBytes(served & "Mellalix.exe"), File.ReadAllBytes(client & "Mellalix.exe.bak"))
        Assert.Equal(File.ReadAllText(served & "UpdateDL.xml"), File.ReadAllText(client & "UpdateDL.xml"))
        Assert.Empty(Directory.GetFiles(client & "temp"))
        Assert.True(EndRestartedClient())
    End Sub

    <Fact>
    Public Sub LocalUpdateWithoutUrlMovesTheFilesAlreadyInTempPastAHungClient()
        Directory.CreateDirectory(client & "temp")
        File.Copy(served & "UpdateDL.xml", client & "temp/UpdateDL.xml")
        File.Copy(Built & "ClientStub.exe", client & "temp/Mellalix.exe")
        File.WriteAllText(client & "temp/ComnUse.dll", "new")
        File.WriteAllText(client & "ComnUse.dll", "old")
        ' The hung program is ClientStub.exe run from Built, which titles its window FrmCltMain
        ' and takes no close once stopped; the update must still finish within its wait and leave
        ' that stopped process alive.
        Assert.True(EndsWhileHung(Built & "ClientStub.exe", Sub() Assert.True(Update("local", ""))))
        Assert.Equal("", Result())
        Assert.Equal("new", File.ReadAllText(client & "ComnUse.dll"))
        Assert.Equal("old", File.ReadAllText(client & "ComnUse.dll.bak"))
        Assert.True(File.Exists(client & "Mellalix.exe") AndAlso File.Exists(client & "UpdateDL.xml"))
        Assert.Empty(Directory.GetFiles(client & "temp"))
        Assert.True(EndRestartedClient())
    End Sub

    <Fact>
    Public Sub AFileMissingOnTheServerStopsTheUpdate()
        Dim list As String = Directory.CreateDirectory(client & "www/FileMagt/MellalixUpdate").FullName & "/"
        ' A list kept under the client folder names Missing.dll in place of ComnUse.dll; the
        ' server lacks that file, so its download gets a 404.
        File.WriteAllText(list & "UpdateDL.xml", File.ReadAllText(served & "UpdateDL.xml").Replace("ComnUse.dll", "Missing.dll"))
        File.Copy(Built & "ClientStub.exe", list & "Mellalix.exe")
        File.WriteAllText(client & "Missing.dll", "old")
        Using server = Start("python3", "-m http.server 8090 --bind 127.0.0.1 --directory " & client & "www")
            Threading.Thread.Sleep(1000)
            Assert.True(Update("download", "http://127.0.0.1:8090/FileMagt/MellalixUpdate/"))
            server.Kill()
        End Using
        Assert.Contains("404", Result())
        ' The failed download stops the update before the old file is touched.
        Assert.Equal("old", File.ReadAllText(client & "Missing.dll"))
    End Sub

    <Fact>
    Public Sub AnUnreachableServerIsNotedInTheIni()
        Assert.True(Update("download", Nowhere))
        ' The failed connection is noted in Result with a Time: entry, and no client exe is
        ' fetched.
        Assert.Contains("Time:", Result())
        Assert.False(File.Exists(client & "Mellalix.exe"))
    End Sub

    <Fact>
    Public Sub WithoutUpdItExitsAtOnce()
        Assert.True(Update("download", Nowhere, ""))
        Assert.Equal("", Result())
        ' Directory.GetFiles would throw on a missing folder, so even without /upd the temp folder
        ' is created, but nothing is put in it.
        Assert.Empty(Directory.GetFiles(client & "temp"))
    End Sub
End Class
