' Stand-in for Windows' Service Control Manager, which Mono on Linux does not implement: the
' members of System.ServiceProcess.ServiceController and of
' System.Configuration.Install.ManagedInstallerClass that SetNTService calls. A service is kept
' as on Windows, under HKLM\SYSTEM\CurrentControlSet\Services\<name> with its ImagePath; a
' started one runs under mono-service, whose lock file holds its pid.
Imports Microsoft.Win32

Namespace System.ServiceProcess
    Public Class ServiceController
        Inherits System.ComponentModel.Component

        Friend Const ServicesKey As String = "SYSTEM\CurrentControlSet\Services"
        Public Property ServiceName As String

        Public Shared Function GetServices() As ServiceController()
            ' Mono's registry keeps key names in lower case; DisplayName keeps the name as given.
            Dim services As RegistryKey = Registry.LocalMachine.CreateSubKey(ServicesKey)
            Return services.GetSubKeyNames().Select(Function(n) New ServiceController With {
                .ServiceName = services.OpenSubKey(n).GetValue("DisplayName", n)}).ToArray()
        End Function

        Private ReadOnly Property LockFile As String
            Get
                Return IO.Path.Combine(IO.Path.GetTempPath(), ServiceName & ".lock")
            End Get
        End Property

        ''' <summary>The pid of the running service, or 0 when it does not run.</summary>
        Private Function RunningPid() As Integer
            Dim pid As Integer
            If IO.File.Exists(LockFile) AndAlso Integer.TryParse(IO.File.ReadAllText(LockFile).Trim(), pid) _
                AndAlso IO.Directory.Exists("/proc/" & pid) Then Return pid
            Return 0
        End Function

        Public Sub Start()
            If RunningPid() <> 0 Then Throw New InvalidOperationException("Service " & ServiceName & " is already running.")
            IO.File.Delete(LockFile) ' one left by a service that ended stops mono-service
            Dim exe As String = Registry.LocalMachine.OpenSubKey(ServicesKey & "\" & ServiceName).GetValue("ImagePath")
            Process.Start("mono-service", String.Format("-l:""{0}"" -d:""{1}"" ""{2}""",
                                                        LockFile, IO.Path.GetDirectoryName(exe), exe)).WaitForExit()
            WaitUntil(AddressOf Started)
        End Sub

        Public Sub [Stop]()
            Dim pid As Integer = RunningPid()
            If pid = 0 Then Throw New InvalidOperationException("Service " & ServiceName & " is not running.")
            Process.Start("kill", "-TERM " & pid).WaitForExit()
            WaitUntil(Function() RunningPid() = 0)
        End Sub

        ''' <summary>
        ''' Whether the service has started: mono-service writes its lock file before OnStart, but
        ''' catches SIGTERM (bit 0x4000 of SigCgt) only once OnStart has returned.
        ''' </summary>
        Private Function Started() As Boolean
            Try
                Return IO.File.ReadAllLines("/proc/" & RunningPid() & "/status").Any(Function(l) l.StartsWith("SigCgt:") _
                    AndAlso (Convert.ToInt64(l.Substring(7).Trim(), 16) And &H4000) <> 0)
            Catch ex As IO.IOException ' not running
                Return False
            End Try
        End Function

        ''' <summary>Waits up to ten seconds for the service to have started, or to end.</summary>
        Private Sub WaitUntil(ByVal done As Func(Of Boolean))
            For i As Integer = 1 To 100
                If done() Then Return
                Threading.Thread.Sleep(100)
            Next
        End Sub
    End Class
End Namespace

Namespace System.Configuration.Install
    Public Class ManagedInstallerClass
        ''' <summary>
        ''' {exe} installs each service of the exe, {"/u", exe} removes them.
        ''' </summary>
        Public Shared Sub InstallHelper(ByVal args As String())
            Dim exe As String = IO.Path.GetFullPath(args.Last().Replace("\"c, "/"c))
            Dim names = Reflection.Assembly.LoadFrom(exe).GetTypes().
                Where(Function(t) Not t.IsAbstract AndAlso IsService(t)).
                Select(Function(t) CStr(CallByName(Activator.CreateInstance(t), "ServiceName", CallType.Get))).ToList()
            If names.Count = 0 Then Throw New InvalidOperationException("No service in " & exe & ".")
            Dim services As RegistryKey = Registry.LocalMachine.CreateSubKey(ServiceProcess.ServiceController.ServicesKey)
            For Each name As String In names
                If args(0) = "/u" Then
                    services.DeleteSubKeyTree(name)
                ElseIf services.OpenSubKey(name) IsNot Nothing Then
                    Throw New InvalidOperationException("Service " & name & " already exists.")
                Else
                    Dim service As RegistryKey = services.CreateSubKey(name)
                    service.SetValue("ImagePath", exe)
                    service.SetValue("DisplayName", name)
                End If
            Next
        End Sub

        Private Shared Function IsService(ByVal t As Type) As Boolean
            Do While t IsNot Nothing
                If t.FullName = "System.ServiceProcess.ServiceBase" Then Return True
                t = t.BaseType
            Loop
            Return False
        End Function
    End Class
End Namespace
