' Provides a password-gated Windows Forms panel for installing, removing, starting and stopping a
' Windows service through ManagedInstallerClass and ServiceController, and for managing an
' autostart value under the HKLM Run key. It can also launch or close a client program, finding
' its window by title, and it reads and writes Mcstx.ini through the profile-string APIs, storing
' the listen IP encrypted by CryptED. Class fields hold the current service name and path and the
' client's window title, autostart name and executable. Button clicks and the radio buttons update
' these fields, so later clicks act on whatever an earlier one left there. The xml settings object
' is created at the end of FrmSetSve_Load and is used when an autostart value is written.
Option Strict Off
Option Explicit On

Imports System.ServiceProcess
Imports System.Configuration.Install
Imports System.Security.Cryptography
Imports System.Xml
Imports Microsoft.Win32
Imports System.IO
Imports System.Net

Public Class FrmSetSve
    Inherits System.Windows.Forms.Form

#Region "API"

    ''' <summary>
    ''' These are the ANSI profile-string APIs behind GetMyINI and SetMyINI; the read copies into
    ''' the caller's preallocated string and returns how many characters it copied.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''''''SendMessage函数的VB定义'''
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

    ''' <summary>
    ''' SendMessage waits until the target window has handled the message, while PostMessage only
    ''' queues it; CloseMyWinApp picks one of the two through its UsePost argument.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Public Const WM_CLOSE = &H10
    ''''''查找WINDOWS窗口
    Public Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd As IntPtr, ByVal hWnd1 As IntPtr, ByVal lpsz As String, ByVal lpsz1 As String) As IntPtr
    ''' <summary>
    ''' Passing Nothing as the class matches windows by title alone; CheckMyWinApp and CloseMyWinApp
    ''' treat a zero result as meaning no such window is open.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lclassName As String, ByVal windowTitle As String) As Integer


#End Region

#Region "自定义变量"
    ''' <summary>
    ''' Assigned only at the end of FrmSetSve_Load, so SetExeAutoStartBySystem depends on the form
    ''' having loaded first.
    ''' </summary>
    Dim xml As CSysXML
    ''' <summary>
    ''' These three client settings start with the first client's values and are swapped together by
    ''' RadioRmc_CheckedChanged; mainFormName is the window title that is searched for to check or
    ''' close the client.
    ''' </summary>
    Dim mainFormName As String = "RmcWinClientMain"
    Dim AutoRunRegName As String = "RmcWinClient_Svc"
    Dim exeFileName As String = "RmcWinClient.exe"
    ''' <summary>
    ''' Built when the form is constructed and rebuilt by RadioRmc_CheckedChanged; RunApp_Click
    ''' falls back to it when the path box is empty.
    ''' </summary>
    Dim AutoRunExePath As String = Application.StartupPath & "\" & exeFileName

    ''服务程序名称为Mstx_Service_CS.exe。
    Dim cServiceName As String = "MstxNetService"
    ''' <summary>
    ''' The service name field above is overwritten by the Install and Remove clicks, and Start and
    ''' Stop read that field rather than the box, so a name typed in but not yet used by Install or
    ''' Remove does not reach them. ServiceFileName also builds the folder-browse path and is used
    ''' to refuse the service program as an autostart target.
    ''' </summary>
    Dim ServiceFileName As String = "Mstx_Service_CS.exe"
    Dim ServiceExePath As String = Application.StartupPath & "\" + ServiceFileName
#End Region
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Both boxes are checked before anything is reported, so a single message covers either empty
    ''' value; on success the path and name overwrite the ServiceExePath and cServiceName fields.
    ''' </summary>
    Private Sub SetServiceBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetServiceBtn.Click
        Dim bNoEmpty_All As Boolean = True

        ''尝试获取Windows服务文本框 程序路径
        If cServiceExePathTxt.Text <> "" Then
            ServiceExePath = cServiceExePathTxt.Text
        Else
            bNoEmpty_All = False
        End If

        ''尝试获取Windows服务名文本框的 服务名
        If SvcNameTxt.Text <> "" Then
            cServiceName = SvcNameTxt.Text
        Else
            bNoEmpty_All = False
        End If

        If bNoEmpty_All = False Then
            MessageBox.Show("程序路径为空或服务名为空，无法继续安装。")
            Exit Sub
        End If

        ''设置好待安装服务的路径和名称后，执行install函数。
        InstallWinService(cServiceName, ServiceExePath)

    End Sub

    ''' <summary>
    ''' The path goes into a local here, so ServiceExePath keeps its value, but the name still
    ''' overwrites cServiceName, which later Start and Stop clicks will use.
    ''' </summary>
    Private Sub RemoveServiceBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveServiceBtn.Click
        Dim bNoEmpty_All As Boolean = True
        Dim cSvcExePath As String = ""

        ''尝试获取Windows服务文本框 程序路径
        If cServiceExePathTxt.Text <> "" Then
            cSvcExePath = cServiceExePathTxt.Text
        Else
            bNoEmpty_All = False
        End If

        ''尝试获取Windows服务名文本框的 服务名
        If SvcNameTxt.Text <> "" Then
            cServiceName = SvcNameTxt.Text
        Else
            bNoEmpty_All = False
        End If

        If bNoEmpty_All = False Then
            MessageBox.Show("程序路径为空或服务名为空，无法继续。")
            Exit Sub
        End If

        ''设置好待卸载服务的 程序路径和 名称后，执行remove函数卸载服务。
        RemoveWinService(cServiceName, cSvcExePath)

    End Sub

    ''' <summary>
    ''' Acts on the cServiceName field, which holds the default or the name from the last Install or
    ''' Remove click.
    ''' </summary>
    Private Sub StartServiceBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartServiceBtn.Click
        StartWinService(cServiceName)
    End Sub

    Private Sub StopServiceBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopServiceBtn.Click

        StopWinService(cServiceName)

    End Sub

#Region "Install/Remove/Start/Stop"

    ''测试安装，Install指定名称Windows服务，并等待其正常启动。
    Function InstallWinService(ByVal cSvcName As String, ByVal cSvcExePath As String) As Boolean
        ' The existence check uses cSvcName, but InstallHelper is given only the path, so the name
        ' decides only whether to go ahead. The method returns True only when InstallHelper
        ' completes without throwing.
        Dim bRslt As Boolean = False

        ''查看列表，判断服务是否已经存在。
        If Me.ServiceIsExisted(cSvcName) = False Then

            Try
                ''ManagedInstall
                Dim ar As String() = New String() {cSvcExePath}
                ' A lone path argument makes InstallHelper run the installers of that assembly;
                ' any exception it throws is shown in the Catch below and the method returns
                ' False.
                ManagedInstallerClass.InstallHelper(ar)

                bRslt = True
                MessageBox.Show("安装服务成功。")
            Catch ex As Exception
                bRslt = False
                MessageBox.Show("InstallService Error:" & ex.Message)
            End Try
        Else
            ' A name that is already listed returns False without calling InstallHelper.
            bRslt = False
            MessageBox.Show(cSvcName & "该服务已经存在，不用重复安装。")
        End If

        Return bRslt
    End Function

    ''测试卸载，先确认服务一定必须存在，然后再卸载。
    Function RemoveWinService(ByVal cSvcName As String, ByVal cSvcExePath As String) As Boolean
        ' This mirrors the install path: it proceeds only when the name is listed, and the "/u"
        ' argument makes InstallHelper uninstall using the installers of the assembly at
        ' cSvcExePath.
        Dim bRslt As Boolean = False

        ''查看列表，判断服务是否已经存在。
        If Me.ServiceIsExisted(cSvcName) = True Then

            Try
                ''Remove
                Dim ar As String() = New String() {"/u", cSvcExePath}
                ManagedInstallerClass.InstallHelper(ar)

                ''删除之后才会执行return
                bRslt = True
                MessageBox.Show("卸载服务成功。")
            Catch ex As Exception
                bRslt = False
                MessageBox.Show("RemoveService Error:" & ex.Message)
            End Try
        Else
            bRslt = False
            MessageBox.Show(cSvcName & "不存在。")
        End If

        Return bRslt
    End Function

    ''测试启动
    Function StartWinService(ByVal cSvcName As String) As Boolean
        ' Scans every installed service for the first one whose ServiceName equals cSvcName and
        ' calls Start on it. Success here means Start returned without throwing; the method does
        ' not wait for the service to reach the running state.
        Dim bStarted As Boolean = False

        Try
            Dim myService As System.ServiceProcess.ServiceController
            Dim arrServices() As System.ServiceProcess.ServiceController

            arrServices = System.ServiceProcess.ServiceController.GetServices()
            For Each myService In arrServices

                ''Service Startup test.
                If myService.ServiceName = cSvcName Then
                    myService.Start()

                    bStarted = True
                    Exit For
                End If
            Next

            If bStarted = True Then
                MessageBox.Show(cSvcName & "已成功启动。")
            Else
                ' No match leaves bStarted False, so the method returns False after reporting the
                ' name as missing.
                MessageBox.Show(cSvcName & "不在列表中，未成功启动。")
            End If
        Catch ex As Exception
            bStarted = False
            MessageBox.Show("Start Error：" & ex.Message)

        End Try

        Return bStarted
    End Function

    ''测试停止
    Function StopWinService(ByVal cSvcName As String) As Boolean
        ' Uses the same scan as StartWinService, calls Stop on the first matching service and
        ' likewise does not wait for it to reach the stopped state.
        Dim bStopped As Boolean = False

        Try
            Dim myService As System.ServiceProcess.ServiceController
            Dim arrServices() As System.ServiceProcess.ServiceController

            arrServices = System.ServiceProcess.ServiceController.GetServices()
            For Each myService In arrServices

                ''Service Stopped test.
                If myService.ServiceName = cSvcName Then
                    myService.Stop()

                    bStopped = True
                    Exit For
                End If
            Next

            If bStopped = True Then
                MessageBox.Show(cSvcName & "已成功停止。")
            Else
                MessageBox.Show(cSvcName & "不在列表中，未成功停止。")
            End If
        Catch ex As Exception
            bStopped = False
            MessageBox.Show("Stop Error：" & ex.Message)

        End Try

        Return bStopped
    End Function

    ''检查系统中是否已经存在某个服务，存在返回true,不存在返回false.
    Private Function ServiceIsExisted(ByVal cSvcName As String) As Boolean
        ''取得列出全部已有的服务名称，用于检查要安装的服务是否已经安装过了或者已经有同名的服务存在。
        Try
            Dim myService As System.ServiceProcess.ServiceController
            Dim arrServices() As System.ServiceProcess.ServiceController

            arrServices = System.ServiceProcess.ServiceController.GetServices()
            For Each myService In arrServices
                If (myService.ServiceName = cSvcName) Then
                    Return True
                End If
            Next
        Catch myException As Exception

            ' A failure while listing services counts as not existing, so InstallWinService would
            ' go on to call InstallHelper while RemoveWinService would refuse.
            Return False
        End Try

        Return False
    End Function
#End Region


    Private Sub FileDlgBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileDlgBtn.Click

        OpenFileDialog1.InitialDirectory = Application.StartupPath '打开的初始路径指定为程序所在目录
        OpenFileDialog1.Filter = "exe files (*.exe)|*.exe|All files (*.*)|*.*" '只侦听.exe程序
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = False
        OpenFileDialog1.FileName = "" '默认的打开的文件名为空。

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            cServiceExePathTxt.Text = OpenFileDialog1.FileName
        End If

    End Sub

    ''使用目录浏览弹窗选择服务可执行程序
    ''文字本汇中一般都是服务可执行程序的全路径名称！
    Private Sub FileBrowseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileBrowseBtn.Click

        ' The dialog's selected folder is not used on Cancel, and the box keeps its earlier text.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            ' The box takes the service executable in the selected folder, which Install and Remove
            ' pass unchanged to InstallHelper.
            cServiceExePathTxt.Text = FolderBrowserDialog1.SelectedPath & "\" & ServiceFileName
        End If

    End Sub

    ''查看是否已经自动启动
    Private Sub ChkRegtBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkRegtBtn.Click
        ' An empty box falls back to AutoRunRegName, which follows the current radio selection.
        Dim cRegNm As String = regNameTxt.Text
        If cRegNm = "" Then
            cRegNm = AutoRunRegName
        End If

        ChkExeAutoStartBySystem(cRegNm)
    End Sub

    Private Sub SetAutoStartBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetAutoStartBtn.Click

        ''取得要设置的自启动项目名称
        Dim cRegNm As String = regNameTxt.Text
        If cRegNm = "" Then
            cRegNm = AutoRunRegName
        End If

        ''取得要设置的自启动项目对应的可执行程序路径名称
        If (cAutoRunExePathTxt.Text = "") Or (cAutoRunExePathTxt.Text.IndexOf(ServiceFileName) <> -1) Then
            MsgBox("请输入自启动程序的全路径名称,自启程序不能是NT服务程序。")
            Exit Sub
        End If

        ''调用专用函数设置自启动对应的程序路径名称
        SetExeAutoStartBySystem(cRegNm, cAutoRunExePathTxt.Text)
    End Sub

    Private Sub RemoveAutoStartBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAutoStartBtn.Click
        ' Unlike the check and set clicks, there is no fallback to AutoRunRegName here, so an
        ' empty name stops the removal.
        Dim cRegNm As String = regNameTxt.Text

        ''删除机器系统中设置的自启动项目前，要先准确获取系统中设置的项目名称
        ''比如说希望设置自启动的程序名称是"MyStxwinClient"
        ''此项目名称作为一个key，在自启动系统注册中设置value，value设置为该程序可执行文件的路劲（全路径）。

        ''Check the Value is empty or not.
        If cRegNm = "" Then
            MsgBox("请输入自启动程序设置名称")
            Exit Sub
        End If

        RemoveAutoStartBySystem(cRegNm)
    End Sub

    ''这个函数只用传入设置的自启动项目名称，会自动获取现有的自启动项目相应的程序可执行程序路径名称。
    Public Sub RemoveAutoStartBySystem(ByVal cAppName As String)
        Dim mRegistryKey As Microsoft.Win32.RegistryKey

        ' The WOW6432Node Run key is opened first and is replaced by the native Run key only on a
        ' 32-bit OS; Set and Chk choose the key the same way, so all three methods touch the same
        ' key.
        mRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", True)

        If System.Environment.Is64BitOperatingSystem = False Then
            ' 32位操作系统
            mRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", True)
        End If
        ' 64位操作系统

        ''取得已有的自启项值
        Dim cRegVal As String = mRegistryKey.GetValue(cAppName)

        ' Deletes the value and reads it again until nothing comes back. An empty string compares
        ' equal to Nothing, so a value that is missing or empty ends the loop. Afterwards cRegVal
        ' is empty, and the success message shows no current setting even if nothing was there to
        ' delete.
        While (cRegVal <> Nothing)
            mRegistryKey.DeleteValue(cAppName)

            cRegVal = mRegistryKey.GetValue(cAppName)
        End While
        mRegistryKey.Close()

        MsgBox("成功删除。当前设置：" & cRegVal)

    End Sub

    ''' <summary>
    ''' Any existing value is deleted and written again, so afterwards the name maps to cAppPath
    ''' whether or not it existed before.
    ''' </summary>
    Public Sub SetExeAutoStartBySystem(ByVal cAppName As String, ByVal cAppPath As String)
        ' 这个自启路径要加双斜线

        Dim mRegistryKey As Microsoft.Win32.RegistryKey

        mRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", True)


        If System.Environment.Is64BitOperatingSystem = False Then
            ' 32位操作系统
            mRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", True)
        End If
        ' 64位操作系统

        ''取得自启动的项值。
        Dim cRegVal As String = mRegistryKey.GetValue(cAppName)

        ''改变设置的指定项目的自启对应的程序路径值。
        '把程序加入系统的开机启动设置中
        If (cRegVal = Nothing) Or (cRegVal Is Nothing) Then
            mRegistryKey.SetValue(cAppName, cAppPath)
        Else
            '  先删除值，再新建一个。  DeleteValue RegName1
            '  这里是放入注册表，
            'SetValue (注册表路径, key值, value值)

            ''删除自启动的项目
            mRegistryKey.DeleteValue(cAppName)

            '把程序加入系统的开机启动设置中
            mRegistryKey.SetValue(cAppName, cAppPath)
        End If
        ' If SetValue throws, the exception propagates and the xml flag below is not written, so
        ' "True" under Reg is saved only after the registry write has completed.
        mRegistryKey.Close()

        ''保存设置。
        xml.SaveElement("Reg", "xpath", "True")

        MsgBox("成功设置。当前设置：" & cAppPath)
    End Sub

    Public Sub ChkExeAutoStartBySystem(ByVal cAppName As String)
        ' 这个自启路径要加双斜线

        Dim mRegistryKey As Microsoft.Win32.RegistryKey

        ' The False argument opens the key read-only, since this method only reports the value.
        mRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", False)


        If System.Environment.Is64BitOperatingSystem = False Then
            ' 32位操作系统
            mRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", False)
        End If
        ' 64位操作系统

        ''取得自启动的项值。
        Dim cRegVal As String = mRegistryKey.GetValue(cAppName)
        mRegistryKey.Close()

        ''检查自启动项相应的值。
        If (cRegVal = Nothing) Then
            ' A missing value and an empty value both produce this message.
            MsgBox("当前设置为空。")
        Else
            MsgBox("已设置，当前设置为：" & cRegVal)
        End If

    End Sub

    ''' <summary>
    ''' Shows the password dialog before the form is usable; Cancel at any point closes the form.
    ''' </summary>
    Private Sub FrmSetSve_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim result As System.Windows.Forms.DialogResult
        Dim pwdDlg As FrmDlg

        Me.CenterToScreen()
        pwdDlg = New FrmDlg("请输入密码：", True)
        result = pwdDlg.ShowDialog()

        ''安全校验，如果不输入密码不停的点确认，则直接关闭窗体。
        If result = DialogResult.Cancel Then
            Me.Close()
        Else
            ''如果密码不对，则不停的弹出FrmDlg，要求再次输入
            While (result = DialogResult.OK And pwdDlg.InputText.Text <> "admin")
                pwdDlg.MsgTxt.Text = "密码不正确！"
                result = pwdDlg.ShowDialog
            End While

            If (result = DialogResult.Cancel) Then
                Me.Close()
            End If
        End If

        ' Fills the boxes from the field defaults, so every button starts out on the default
        ' service and client.
        SvcNameTxt.Text = cServiceName
        regNameTxt.Text = AutoRunRegName
        cServiceExePathTxt.Text = ServiceExePath
        cAutoRunExePathTxt.Text = AutoRunExePath
        xml = New CSysXML(Application.StartupPath & "\cAppCfg.xml")

    End Sub

    Private Sub ChkRunBtn_Click(sender As Object, e As EventArgs) Handles ChkRunBtn.Click
        Dim result As MsgBoxResult

        ''查看主程序是否已经启动。
        If CheckMyWinApp(mainFormName) = True Then
            MsgBox("主程序已经运行。")
        Else
            ' Choosing Yes goes through RunApp_Click, so the same path choice and file-exists
            ' check apply.
            result = MsgBox("主程序未运行。要运行吗", vbYesNo)
            If (vbYes = result) Then
                RunApp_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub RunApp_Click(sender As Object, e As EventArgs) Handles RunApp.Click
        Dim exeName As String

        ' A non-empty path box wins over AutoRunExePath; a file that does not exist is reported
        ' with the path that was tried, and nothing is started.
        Dim mTxt As String = cAutoRunExePathTxt.Text
        If mTxt <> "" Then
            exeName = mTxt
        Else
            exeName = AutoRunExePath
        End If

        ''Run the app.
        If FileIO.FileSystem.FileExists(exeName) Then
            Process.Start(exeName)
            MsgBox("已经启动主程序。")
        Else
            MsgBox("主程序不存在。" & exeName)
        End If

    End Sub

    Private Sub CloseApp_Click(sender As Object, e As EventArgs) Handles CloseApp.Click
        ''关闭程序
        CloseMyWinApp(mainFormName, False)
        ' This message appears whether or not a window with that title was found.
        MsgBox("已经关闭主程序。")
    End Sub

    Private Sub LocalIP_Click(sender As Object, e As EventArgs) Handles LocalIP.Click
        ' Shows the address chosen by GetMyComputerIP in the same box that Get_IP and Set_IP use.
        TextBox1.Text = GetMyComputerIP().ToString().Trim()
    End Sub

    Private Function CheckMyWinApp(ByVal cWinTitle As String) As Boolean
        On Error Resume Next
        Dim lngHwnd As Integer
        ' The result stays False unless FindWindow returns a non-zero handle for a window with
        ' this exact title.
        CheckMyWinApp = False
        '''首先获取指定窗体名称的窗体句柄。
        lngHwnd = FindWindow(Nothing, cWinTitle)
        If lngHwnd Then
            ''找到指定名称的窗体时，
            CheckMyWinApp = True
        Else
            CheckMyWinApp = False
        End If

    End Function

    Private Sub CloseMyWinApp(ByVal cWinTitle As String, Optional ByVal UsePost As Boolean = False)
        On Error Resume Next
        Dim lngHwnd As Integer

        ' When no window has this title, nothing is sent and the method returns at once.
        lngHwnd = FindWindow(Nothing, cWinTitle)
        ''尝试向指定窗体发关闭消息，多发次消息，确保窗体关闭。
        If lngHwnd Then
            If UsePost = False Then
                SendMessage(lngHwnd, WM_CLOSE, 0, 0)
            Else
                PostMessage(lngHwnd, WM_CLOSE, 0, 0)

            End If

            lngHwnd = FindWindow(Nothing, cWinTitle)
            ' Repeats until FindWindow returns 0, closing each window with this title in turn, or
            ' until ten seconds have passed, so a window that does not close ends the loop.
            ' SendMessage waits for the window to handle WM_CLOSE on each pass; PostMessage does
            ' not wait.
            Dim aTme As DateTime = Now
            While Not (lngHwnd = 0) And (Now - aTme).TotalSeconds < 10

                If UsePost = False Then
                    SendMessage(lngHwnd, WM_CLOSE, 0, 0)
                Else
                    PostMessage(lngHwnd, WM_CLOSE, 0, 0)

                End If

                lngHwnd = FindWindow(Nothing, cWinTitle)

            End While
        End If

    End Sub

    ''' <summary>
    ''' The loop overwrites the result on each pass, so the last address in the host's list is
    ''' returned; with two addresses, the second one is returned.
    ''' </summary>
    Private Function GetMyComputerIP() As System.Net.IPAddress

        ''获取本机计算机IP
        Dim ips As IPAddress() = Net.Dns.GetHostByName(Net.Dns.GetHostName).AddressList
        Dim i As Integer
        For i = 0 To UBound(ips)
            GetMyComputerIP = ips(i)
        Next

    End Function

    ''选择程序自启项名对应的文件。
    ''使用特定的OpenedFileDialog控件。
    Private Sub selAutoRunExe_Click(sender As Object, e As EventArgs) Handles selAutoRunExe.Click

        OpenFileDialog1.InitialDirectory = Application.StartupPath '打开的初始路径指定为程序所在目录
        OpenFileDialog1.Filter = "exe files (*.exe)|*.exe|All files (*.*)|*.*" '只侦听.exe程序
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = False
        OpenFileDialog1.FileName = "" '默认的打开的文件名为空。

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            cAutoRunExePathTxt.Text = OpenFileDialog1.FileName
        End If
    End Sub
    ''获取当前操作系统版本信息，是否64系统等细节。
    Private Function getCurrentOS() As String
        Dim osVersion As System.Version = Environment.OSVersion.Version
        Dim target As New System.Version("6.2")
        ' CompareTo is zero or positive for version 6.2 and later, for example positive for 10.0,
        ' and negative for earlier versions such as 6.1.
        Dim result As Integer = osVersion.CompareTo(target)

        If result >= 0 Then
            Console.WriteLine("当前系统是WIN8及以上版本系统。")
        Else
            Console.WriteLine("当前系统不是WIN8及以上版本系统。")
        End If

        If Environment.Is64BitOperatingSystem Then
            ' 64位操作系统
        Else
            ' 32位操作系统
        End If

    End Function

    Private Sub Get_IP_Click(sender As Object, e As EventArgs) Handles Get_IP.Click
        ' Shows the decrypted IP, or an empty box when Mcstx.ini is missing.
        TextBox1.Text = GetIPFromMyINI()
    End Sub

    Private Sub Set_IP_Click(sender As Object, e As EventArgs) Handles Set_IP.Click
        Dim cIP As String

        ' The text is trimmed, and an empty result is refused before anything is written.
        cIP = TextBox1.Text.Trim()
        If cIP = "" Then
            MsgBox("请输入侦听IP地址。")
            Exit Sub
        End If

        SetIPToMyINI(cIP)

    End Sub

    ''' <summary>
    ''' This handler fires both when RadioRmc is checked and when it is unchecked, so it also covers
    ''' the switch to Mstx, and the RadioMstx handler stays empty. The three names, the registry
    ''' name box and the main program's path change; the service path box keeps its text.
    ''' </summary>
    Private Sub RadioRmc_CheckedChanged(sender As Object, e As EventArgs) Handles RadioRmc.CheckedChanged
        ''Use Rmc
        If (RadioRmc.Checked = True) Then
            mainFormName = "RmcWinClientMain"
            AutoRunRegName = "RmcWinClient_Svc"
            exeFileName = "RmcWinClient.exe"

        ElseIf RadioMstx.Checked = True Then
            ''Use Mstx
            mainFormName = "FrmCltMain"
            AutoRunRegName = "MstxWinClient_Svc"
            exeFileName = "MstxWinClient.exe"
        End If

        regNameTxt.Text = AutoRunRegName
        AutoRunExePath = Application.StartupPath & "\" & exeFileName
        cAutoRunExePathTxt.Text = AutoRunExePath


    End Sub

    Private Sub RadioMstx_CheckedChanged(sender As Object, e As EventArgs) Handles RadioMstx.CheckedChanged

        ''Use Mstx


    End Sub

    Private Sub SaveSetBtn_Click(sender As Object, e As EventArgs) Handles SaveSetBtn.Click
        Dim cIniPath As String
        cIniPath = Application.StartupPath

        ' Adds a backslash only when one is missing, so C:\App becomes C:\App\Mcstx.ini while C:\
        ' becomes C:\Mcstx.ini.
        If Strings.Right(cIniPath, 1) <> "\" Then
            cIniPath = cIniPath & "\"
        End If

        cIniPath = cIniPath & "Mcstx.ini"

        ''写入可执行程序文件名(带后缀.exe)  exeFileName
        SetMyINI("GuardInfo", "ExeName", exeFileName, cIniPath)
        MsgBox("保存设置成功。当前进程设置为：" & exeFileName)

    End Sub

#Region "INI Config File Setup"
    ''' <summary>
    ''' Reads the IS key of the CntCxIS section from Mcstx.ini in the given folder, or in the
    ''' startup folder by default, and decrypts it with the same key SetIPToMyINI uses.
    ''' </summary>
    Private Function GetIPFromMyINI(Optional ByVal cIniSetDir As String = "") As String
        On Error Resume Next
        Dim cIPStr As String
        Dim cIniPth As String

        cIPStr = ""

        ''Get IP from My INI config file.
        If cIniSetDir = "" Then
            cIniPth = Application.StartupPath
        Else
            cIniPth = cIniSetDir
        End If

        If Strings.Right(cIniPth, 1) <> "\" Then
            cIniPth = cIniPth & "\"
        End If

        cIniPth = cIniPth & "Mcstx.ini"
        If FileIO.FileSystem.FileExists(cIniPth) Then
            cIPStr = Me.GetMyINI("CntCxIS", "IS", cIniPth)
            ' An empty stored value decrypts to an empty string, because CryptED's loop starts at
            ' position 3 and does not run.
            cIPStr = Me.CryptED("D", cIPStr, "DzjkXY")
        Else
            cIPStr = ""
        End If

        Return cIPStr
    End Function

    Private Sub SetIPToMyINI(ByVal cIP As String, Optional ByVal cIniSetDir As String = "")
        On Error GoTo Errh
        Dim cIniPth As String
        cIniPth = ""

        ''Get IP from My INI config file.
        If cIniSetDir = "" Then
            cIniPth = Application.StartupPath
        Else
            cIniPth = cIniSetDir
        End If

        If Strings.Right(cIniPth, 1) <> "\" Then
            cIniPth = cIniPth & "\"
        End If

        cIniPth = cIniPth & "Mcstx.ini"

        ' An empty IP returns silently after the path has been built, and nothing is written.
        If cIP = "" Then
            Exit Sub
        End If

        ''Set IP
        Dim cIPStr As String
        ' Encryption uses a random starting offset, so saving the same IP twice stores different
        ' text, and both decrypt to the same IP.
        cIPStr = Me.CryptED("E", cIP, "DzjkXY")
        SetMyINI("CntCxIS", "IS", cIPStr, cIniPth)
        MsgBox("设置IP成功。")
        Exit Sub

Errh:

        MsgBox("设置IP出错，稍后重试。")
        Exit Sub
    End Sub

#End Region


    'VB6引用别的类库中的ini文件操作函数：
    'GETPRIVATEPROFILESTRING指定键的值， WRITEPRIVATEPROFILESTRING指定键的值
    'GETPROFILESTRING取得所有键值 WRITEPROFILESTRING改写所有键值

    Public Function GetMyINI(ByVal mSection As String, ByVal keyword As String, Optional ByVal MyIni As String = "setup.ini") As String
        On Error Resume Next
        Dim i As Integer
        Dim StrOk As String
        StrOk = Space(256)
        ' The buffer holds 256 characters, so longer values come back cut short; a missing key
        ' returns the empty default with a count of 0, and Left then yields "".
        i = GetPrivateProfileString(mSection, keyword, "", StrOk, StrOk.Length, MyIni)
        GetMyINI = Strings.Left(StrOk, i)
        Exit Function
    End Function
    Public Sub SetMyINI(ByVal mSection As String, ByVal keyword As String, ByVal KeyValue As String, Optional ByVal MyIni As String = "setup.ini")

        ' The return value is ignored, so a failed write is not reported to the caller.
        WritePrivateProfileString(mSection, keyword, KeyValue, MyIni)
        Exit Sub
    End Sub

    ''' <summary>
    ''' "E" writes a random starting offset as two hex digits, then two characters for each source
    ''' character. Each character code is shifted by the running offset modulo 255 and XORed with
    ''' the next key character, and that result becomes the offset for the next character. "D"
    ''' undoes these steps in the same order, and any other action returns the text "null".
    ''' </summary>
    Public Function CryptED(Action As String, Src As String, Optional Key As String = "DzjkXY") As String
        Dim KeyLen As Integer
        Dim KeyPos As Integer
        Dim Offset As Integer
        Dim Dest As String
        Dim SrcPos As Integer
        Dim SrcAsc As Integer
        Dim TmpSrcAsc As Integer

        KeyLen = Len(Key)
        KeyPos = 0
        Dest = ""
        If Action = "E" Then
            Randomize
            ' Mod 255 yields 0 to 254, so the starting offset falls between 1 and 255 and always
            ' fits in two hex digits.
            Offset = Int(Rnd() * 10000) Mod 255 + 1
            Dest = Hex(Offset)

            ' A single hex digit gets a leading zero, so an offset of 10 becomes "0A" and the
            ' decryptor can always read two characters.
            If Len(Dest) = 1 Then Dest = "0" & Dest

            For SrcPos = 1 To Len(Src)
                SrcAsc = (Asc(Mid(Src, SrcPos, 1)) + Offset) Mod 255
                ' KeyPos cycles through 1 to KeyLen; with a six-character key it goes 1 to 6 and
                ' then back to 1.
                If KeyPos < KeyLen Then
                    KeyPos = KeyPos + 1
                Else
                    KeyPos = 1
                End If
                TmpSrcAsc = SrcAsc Xor Asc(Mid(Key, KeyPos, 1))
                Dim p As String

                p = Hex(TmpSrcAsc)
                ' A one-digit value gets a trailing space, so 7 becomes "7 ", which keeps every
                ' encrypted character two wide; the decryptor trims before parsing.
                If Len(p) < 2 Then p = p & Space(2 - Len(p))
                Dest = Dest & p

                ' Chaining each encrypted byte into the next offset means every character depends
                ' on the one before it.
                Offset = TmpSrcAsc
            Next
        ElseIf Action = "D" Then
            ' The first two characters carry the starting offset written by the "E" branch.
            Offset = Val("&H" & Strings.Left(Src, 2))
            For SrcPos = 3 To Len(Src) Step 2
                SrcAsc = Val("&H" & Trim(Mid(Src, SrcPos, 2)))
                If KeyPos < KeyLen Then
                    KeyPos = KeyPos + 1
                Else
                    KeyPos = 1
                End If
                TmpSrcAsc = SrcAsc Xor Asc(Mid(Key, KeyPos, 1))
                ' This reverses the modulo-255 shift. With offset 10 and source code 250,
                ' encryption gives (250+10) Mod 255 = 5, and here 5 is not above 10, so 255+5-10 =
                ' 250. A source code of 255 gives 10, which decodes to 255+10-10 = 255.
                If TmpSrcAsc <= Offset Then
                    TmpSrcAsc = 255 + TmpSrcAsc - Offset
                Else
                    TmpSrcAsc = TmpSrcAsc - Offset
                End If
                Dest = Dest & Chr(TmpSrcAsc)
                ' The next offset is the encrypted byte just read, before the XOR, which matches
                ' what the "E" branch chained.
                Offset = SrcAsc
            Next
        Else
            Dest = "null"
        End If
        CryptED = Dest
    End Function

End Class
