' Provides a password-gated maintenance form for a separate client program. It moves the files
' listed in a Setup.ini in the current directory into the startup folder, starts, checks and
' closes the client by window title, stores an encrypted server IP in Mcstx.ini, and adds or
' removes an autostart value under the machine Run key. Load must run first: it adds trailing
' backslashes to the paths and creates the xml object that the autostart handlers write to.
' CopyFile_Click fills the shared cFileCount and cFiles before CopyFiles reads them. The IP text
' goes through CryptED on its way into and out of the INI file.
Imports System.Runtime.InteropServices
Imports System.IO

Public Class FrmUtl


    ''' <summary>
    ''' Numeric value of the Windows close message, sent or posted to the client window to ask it to
    ''' close.
    ''' </summary>
    Public Const WM_CLOSE As Integer = 16


    Const AutoRunRegName = "mstxsvc"
    Const exeFileName = "MstxWinClient.exe"
    ''' <summary>
    ''' Used as a window title in FindWindow lookups, not as a .NET type name.
    ''' </summary>
    Const mainFormName = "FrmCltMain"

    Private xml As CSysXML

    Declare Function GetPrivateProfileString% _
    Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
        ByVal lpApplicationName$, ByVal lpKeyName$, _
        ByVal lpDefault$, ByVal lpReturnedString$, _
        ByVal nSize%, ByVal lpFileName$)


    Declare Function WritePrivateProfileString% Lib "kernel32" _
       Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As _
       String, ByVal lpKeyName As String, ByVal lpString As String, _
       ByVal lpFileName As String)

    Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd As IntPtr, ByVal hWnd1 As IntPtr, ByVal lpsz As String, ByVal lpsz1 As String) As IntPtr
    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lclassName As String, ByVal windowTitle As String) As Integer

    ''' <summary>
    ''' Source folder for CopyFiles and the folder holding Setup.ini. The trailing backslash is
    ''' added only in CopyFile_Click.
    ''' </summary>
    Private LocalPath As String = System.Environment.CurrentDirectory
    ''' <summary>
    ''' Destination folder for copied files and the place where the client exe and cAppCfg.xml are
    ''' expected. Load appends the trailing backslash that later concatenations depend on.
    ''' </summary>
    Private TargetPath As String = Application.StartupPath

    Private cWinSysPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.SystemX86)

    ''' <summary>
    ''' Number of file entries read from Setup.ini. It is zero until CopyFile_Click runs.
    ''' </summary>
    Private cFileCount As Integer
    Private cFiles() As String

    Private Sub FrmUtl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()

        ' The paths are later joined to bare file names by plain concatenation, so each must end
        ' in a backslash.
        If Strings.Right(cWinSysPath, 1) <> "\" Then cWinSysPath = cWinSysPath & "\"

        If Strings.Right(TargetPath, 1) <> "\" Then TargetPath = TargetPath & "\"


        Dim frm As FrmDlg
        frm = New FrmDlg("请输入密码：", True)
        Dim result = frm.ShowDialog()
        If result = DialogResult.Cancel Then
            Me.Close()
        Else
            ' The dialog is shown again with an error message for as long as the user presses OK
            ' with the wrong text. Only Cancel ends the loop without a match.
            Do While (result = DialogResult.OK) And (frm.InputText.Text <> "admin")
                frm.MsgTxt.Text = "密码不正确！"
                result = frm.ShowDialog()
            Loop

            If result = DialogResult.Cancel Then
                Me.Close()
            End If
        End If

        xml = New CSysXML(TargetPath & "cAppCfg.xml")

    End Sub

    ''' <summary>
    ''' Copies each listed file from LocalPath to TargetPath, then deletes the source. Files are
    ''' moved, so a second run finds nothing. An error stops the loop at that file, and files
    ''' already moved stay moved.
    ''' </summary>
    Public Sub CopyFiles(ByVal cPrBar As ProgressBar)
        Try
            Dim cTargetFileNames((cFileCount)) As String
            Dim cSourceFileNames((cFileCount)) As String

            Dim infos((cFileCount)) As FileInfo
            Dim i As Integer

            ' The loop runs to cFileCount - 1 because entries are FILE0 to FILE(n-1). A count of 0
            ' skips the loop and just fills the bar.
            For i = 0 To cFileCount - 1
                cTargetFileNames(i) = TargetPath & cFiles(i)
                cSourceFileNames(i) = LocalPath & cFiles(i)
                infos(i) = New FileInfo(cSourceFileNames(i))

                ' Two names get special handling, matched case-insensitively after trimming. One
                ' goes to the system folder under a new name; the other keeps the target folder
                ' but is renamed, e.g. "IONICZ~1.DLL" becomes TargetPath & "Ionic.Zip.dll".
                If cFiles(i).Trim.ToLower = "snethttp.dll" Then
                    infos(i).CopyTo(cWinSysPath & "System.Net.Http.dll", True)
                ElseIf cFiles(i).Trim.ToLower = "ionicz~1.dll" Then
                    infos(i).CopyTo(Replace(cTargetFileNames(i), "IONICZ~1.DLL", "Ionic.Zip.dll", Compare:=CompareMethod.Text), True)
                Else

                    infos(i).CopyTo(cTargetFileNames(i), True)
                End If

                ' The source is deleted only after its copy has succeeded. If CopyTo throws, the
                ' file stays in LocalPath.
                infos(i).Delete()

                ' The bar only reaches Maximum - 1 inside the loop. The line after the loop sets
                ' it to full.
                cPrBar.Value = i
            Next
            cPrBar.Value = cPrBar.Maximum
        Catch ex As Exception
            MsgBox("CopyFiles Err:" & ex.ToString)
        End Try

    End Sub

    Function GetMyINI(ByVal mSection As String, ByVal keyword As String, Optional ByVal MyIni As String = "setup.ini") As String
        On Error Resume Next
        Dim keyvalue As String
        ' Creates a 256-character buffer for the API to fill. The call returns how many characters
        ' it wrote, and Left trims the unused padding. A value longer than the buffer is cut
        ' short.
        keyvalue = Space(256)
        Dim i As Integer
        i = GetPrivateProfileString(mSection, keyword, "", keyvalue, keyvalue.Length, MyIni)
        GetMyINI = Strings.Left(keyvalue, i)
    End Function


    Sub SetMyINI(ByVal mSection As String, ByVal keyword As String, ByVal KeyValue As String, Optional ByVal MyIni As String = "setup.ini")
        WritePrivateProfileString(mSection, keyword, KeyValue, MyIni)
    End Sub

    ''' <summary>
    ''' Finds windows by title only, since the class name is Nothing. It returns when no window with
    ''' this title is left, or after ten seconds. SendMessage waits for each close to be handled;
    ''' PostMessage does not.
    ''' </summary>
    Private Sub CloseMyWinApp(ByVal cWinTitle As String, Optional UsePost As Boolean = False)
        On Error Resume Next
        ' A zero handle means no top-level window has this title, and then nothing is sent.
        Dim lngHwnd As Integer = FindWindow(Nothing, cWinTitle)

        If lngHwnd <> 0 Then
            If UsePost = False Then
                SendMessage(lngHwnd, WM_CLOSE, 0, 0)
            Else
                PostMessage(lngHwnd, WM_CLOSE, 0, 0)
            End If
            ' Checks again after the first close request, because the window may persist or
            ' another window may have the same title. The loop below keeps requesting closes while
            ' any remains.
            lngHwnd = FindWindow(Nothing, cWinTitle)

            Dim aTme As DateTime = Now
            Do While lngHwnd <> 0 And (Now - aTme).TotalSeconds < 10
                If UsePost = False Then
                    SendMessage(lngHwnd, WM_CLOSE, 0, 0)
                Else
                    PostMessage(lngHwnd, WM_CLOSE, 0, 0)
                End If
                lngHwnd = FindWindow(Nothing, cWinTitle)
            Loop

        End If

    End Sub

    Private Function CheckMyWinApp(ByVal cWinTitle As String) As Boolean
        On Error Resume Next
        CheckMyWinApp = False
        Dim lngHwnd As Integer = FindWindow(Nothing, cWinTitle)
        If lngHwnd <> 0 Then
            CheckMyWinApp = True
        Else
            CheckMyWinApp = False
        End If

    End Function
    ''' <summary>
    ''' Reversible text cipher. On "E" it picks a random starting offset from 1 to 255 and writes it
    ''' as two hex digits. Each character is shifted by the offset mod 255, XORed with the key
    ''' characters in turn, and written as two hex characters. The offset for the next character is
    ''' the previous cipher byte. "D" reverses this, and any other Action returns the text "null".
    ''' Example with offset 16 and key char "0" (48): "A" (65) gives 81, and 81 XOR 48 gives 97,
    ''' written "61". Decoding computes 97 XOR 48 = 81, then 81 - 16 = 65.
    ''' </summary>
    Public Function CryptED(ByVal Action As String, ByVal Src As String, Optional ByVal Key As String = "DzjkXY") As String
        Dim KeyLen, KeyPos, SrcPos, SrcAsc, TmpSrcAsc, Offset As Integer
        Dim Dest As String
        KeyPos = 0
        KeyLen = Len(Key)
        Dest = ""

        If Action = "E" Then
            Randomize()
            Offset = Int(Rnd() * 10000) Mod 255 + 1

            Dest = Hex(Offset)
            ' The offset prefix must always be two characters, because decoding reads exactly the
            ' first two.
            If Len(Dest) = 1 Then Dest = "0" & Dest

            For SrcPos = 1 To Len(Src)
                SrcAsc = (Asc(Mid(Src, SrcPos, 1)) + Offset) Mod 255
                If KeyPos < KeyLen Then KeyPos = KeyPos + 1 Else KeyPos = 1
                TmpSrcAsc = SrcAsc Xor Asc(Mid(Key, KeyPos, 1))

                Dim dd As String
                dd = Hex(TmpSrcAsc)
                ' Values below 16 are padded with a trailing space, not a leading zero, so each
                ' byte still takes two characters. Decoding trims the space before parsing.
                If Len(dd) < 2 Then dd = dd & Space(2 - Len(dd))
                Dest = Dest & dd
                ' Chaining: each cipher byte becomes the offset for the next character, so
                ' identical characters encrypt differently.
                Offset = TmpSrcAsc
            Next

        ElseIf Action = "D" Then
            Offset = Val("&H" & Strings.Left(Src, 2))
            For SrcPos = 3 To Len(Src) Step 2
                SrcAsc = Val("&H" & Trim(Mid(Src, SrcPos, 2)))
                If KeyPos < KeyLen Then KeyPos = KeyPos + 1 Else KeyPos = 1
                TmpSrcAsc = SrcAsc Xor Asc(Mid(Key, KeyPos, 1))
                ' Reverses the mod-255 addition. A result at or below the offset wrapped during
                ' encryption, so 255 is added back.
                If TmpSrcAsc <= Offset Then
                    TmpSrcAsc = 255 + TmpSrcAsc - Offset
                Else
                    TmpSrcAsc = TmpSrcAsc - Offset
                End If
                Dest = Dest & Chr(TmpSrcAsc)
                ' Uses the raw cipher byte, before XOR, as the next offset, to match the
                ' encryption chain.
                Offset = SrcAsc
            Next
        Else
            Dest = "null"
        End If

        CryptED = Dest

    End Function

    Private Function GetIPFromMyINI(Optional ByVal cIniSetDir As String = "") As String
        On Error Resume Next
        Dim cIPInfo As String
        cIPInfo = ""
        Dim cINISetFile As String
        If cIniSetDir = "" Then
            cINISetFile = Application.StartupPath
        Else
            cINISetFile = cIniSetDir
        End If

        If Strings.Right(cINISetFile, 1) <> "\" Then cINISetFile = cINISetFile & "\"
        cINISetFile += "Mcstx.ini"

        ' A missing Mcstx.ini yields an empty string. A present file whose key is absent passes an
        ' empty string to CryptED, which also returns empty.
        If FileIO.FileSystem.FileExists(cINISetFile) Then
            cIPInfo = GetMyINI("CntCxIS", "IS", cINISetFile)
            cIPInfo = CryptED("D", cIPInfo)
        Else
            cIPInfo = ""
        End If

        GetIPFromMyINI = cIPInfo
    End Function

    Private Sub SetIPToMyINI(ByVal cIP As String, Optional ByVal cIniSetDir As String = "")
        On Error GoTo L0
        Dim Ecstr As String
        Dim cINISetFile As String
        If cIniSetDir = "" Then
            cINISetFile = Application.StartupPath
        Else
            cINISetFile = cIniSetDir
        End If

        If Strings.Right(cINISetFile, 1) <> "\" Then cINISetFile = cINISetFile & "\"
        cINISetFile += "Mcstx.ini"

        ' An empty IP returns silently without a message. The caller checks for empty text first.
        If cIP = "" Then Exit Sub

        Ecstr = CryptED("E", cIP)
        Call SetMyINI("CntCxIS", "IS", Ecstr, cINISetFile)
        MsgBox("设置IP成功。")
        Exit Sub
' Any error from the encryption or the INI write lands here.
L0:     MsgBox("设置IP出错，稍后重试。")

    End Sub

    Private Sub CloseApp_Click(sender As Object, e As EventArgs) Handles CloseApp.Click
        CloseMyWinApp(mainFormName)
        MsgBox("已经关闭主程序。")
    End Sub

    Private Sub RunApp_Click(sender As Object, e As EventArgs) Handles RunApp.Click
        If FileIO.FileSystem.FileExists(TargetPath & exeFileName) Then
            ' Starts the client by its full path. It is not checked whether the client is already
            ' running.
            Process.Start(TargetPath & exeFileName)
            MsgBox("已经启动主程序。")
        Else
            MsgBox("主程序不存在。" & TargetPath & exeFileName)
        End If

    End Sub

    Private Sub CopyFile_Click(sender As Object, e As EventArgs) Handles CopyFile.Click
        If Strings.Right(LocalPath, 1) <> "\" Then LocalPath = LocalPath & "\"


        ' Val of a missing or non-numeric FileCount gives 0, so nothing is copied.
        cFileCount = Val(GetMyINI("Options", "FileCount", LocalPath & "Setup.ini"))
        ReDim cFiles(cFileCount)

        Dim i As Integer
        For i = 0 To cFileCount - 1
            ' Keys are FILE0, FILE1, and so on, matching the zero-based loop in CopyFiles.
            cFiles(i) = GetMyINI("Files", "FILE" & i.ToString.Trim, LocalPath & "Setup.ini")
        Next

        ' The bar's scale is the file count, matching the index values CopyFiles writes into it.
        ProgressBar1.Maximum = cFileCount

        CopyFiles(ProgressBar1)
        MsgBox("文件复制完毕。")
    End Sub

    Private Sub Get_IP_Click(sender As Object, e As EventArgs) Handles Get_IP.Click
        TextBox1.Text = GetIPFromMyINI()
    End Sub

    Private Sub Set_IP_Click(sender As Object, e As EventArgs) Handles Set_IP.Click
        Dim svrIP As String = TextBox1.Text.Trim

        If svrIP = "" Then
            MsgBox("请输入侦听IP地址。")
            Exit Sub
        End If

        SetIPToMyINI(svrIP)
    End Sub

    Private Sub SetAutoStart_Click(sender As Object, e As EventArgs) Handles SetAutoStart.Click

        SetMeAutoStartBySystem(AutoRunRegName, TargetPath & exeFileName)
    End Sub

    Private Sub CancelAutoStart_Click(sender As Object, e As EventArgs) Handles CancelAutoStart.Click

        CancelMeAutoStartBySystem(AutoRunRegName, TargetPath & exeFileName)
    End Sub

    Private Sub SetMeAutoStartBySystem(ByVal cAppName As String, ByVal cAppPath As String)
        On Error GoTo L0
        Dim mregkey As Microsoft.Win32.RegistryKey
        'SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run
        'SOFTWARE\Microsoft\Windows\CurrentVersion\Run
        mregkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", True)
        Dim x64 As Boolean = System.Environment.Is64BitOperatingSystem

        If x64 = False Then
            mregkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", True)
        End If

        ' Three outcomes. The value is absent and gets written. It already matches, compared
        ' case-insensitively, and is only recorded. Or it differs and is deleted and rewritten.
        ' Each outcome stores "True" under Reg/xpath through xml.
        If mregkey.GetValue(cAppName) Is Nothing Then
            mregkey.SetValue(cAppName, cAppPath)
            xml.SaveElement("Reg", "xpath", "True")
            MsgBox("成功设置自启动（原来未设置）。当前设置为：" & cAppPath)
        Else
            Dim cPath As String
            cPath = mregkey.GetValue(cAppName).ToString()
            If cPath.ToLower = cAppPath.ToLower Then
                xml.SaveElement("Reg", "xpath", "True")
                MsgBox("已经设置了自启动。当前设置为：" & cAppPath)
            Else
                mregkey.DeleteValue(cAppName)
                mregkey.SetValue(cAppName, cAppPath)
                xml.SaveElement("Reg", "xpath", "True")
                MsgBox("重新成功设置自启动（原来已设置，但和现在不同）。当前设置：" & cAppPath)
            End If
        End If
        mregkey.Close()
        Exit Sub
L0:     MsgBox("设置自启动出错：" & Err.Description)
    End Sub

    Private Sub CancelMeAutoStartBySystem(ByVal cAppName As String, ByVal cAppPath As String)
        On Error GoTo L0
        Dim mregkey As Microsoft.Win32.RegistryKey
        'SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run
        'SOFTWARE\Microsoft\Windows\CurrentVersion\Run
        mregkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", True)
        Dim x64 As Boolean = System.Environment.Is64BitOperatingSystem

        If x64 = False Then
            mregkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", True)
        End If

        ' No value means autostart is already off. "False" is still recorded, so the stored flag
        ' follows the registry.
        If mregkey.GetValue(cAppName) Is Nothing Then
            xml.SaveElement("Reg", "xpath", "False")
            MsgBox("当前未设置自启动。")
            mregkey.Close()
            Exit Sub
        End If

        Dim cPath As String
        cPath = mregkey.GetValue(cAppName).ToString()
        Dim mChkVar As DialogResult
        ' The value is deleted only after the user confirms. Answering No leaves both the registry
        ' and the stored flag unchanged.
        mChkVar = MsgBox("当前设置：" & cPath & "，确实要取消自启动吗？", vbYesNo)
        If mChkVar = DialogResult.Yes Then
            mregkey.DeleteValue(cAppName)
            xml.SaveElement("Reg", "xpath", "False")
            MsgBox("成功取消自启动。")
        End If
        mregkey.Close()
        Exit Sub
L0:     MsgBox("取消自启动出错：" & Err.Description)
    End Sub
    Public Sub ChkExeAutoStartBySystem(ByVal cAppName As String)
        Dim mregkey As Microsoft.Win32.RegistryKey
        ' Opened read-only, since this only reports the current value.
        mregkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", False)
        Dim x64 As Boolean = System.Environment.Is64BitOperatingSystem

        If x64 = False Then
            mregkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", False)
        End If

        Dim keyvalue$
        keyvalue = mregkey.GetValue(cAppName)
        mregkey.Close()

        ' A missing value returns Nothing. In VB string comparison that equals vbNullString, so a
        ' missing entry and an empty one both report empty.
        If keyvalue = vbNullString Then
            MsgBox("当前设置为空。")
            Exit Sub
        Else
            MsgBox("已设置，当前设置为：" & keyvalue)
        End If


    End Sub

    Private Function GetCfgXml(Optional ByVal cSection As String = "Reg") As String
        On Error Resume Next

        Dim cReturn As String
        Dim cValue As String
        ' For "Reg", anything other than the exact text "True", including an empty or failed read,
        ' is reported as "False". "IP" returns the stored text as is, and any other section
        ' returns an empty string.
        If cSection = "Reg" Then
            cValue = xml.GetElement("Reg", "xpath")
            If cValue = "True" Then
                cReturn = "True"
            Else
                cReturn = "False"
            End If
        ElseIf cSection = "IP" Then
            cValue = xml.GetElement("IS", "num")
            cReturn = cValue
        Else
            cReturn = ""
        End If

        GetCfgXml = cReturn
    End Function

    Private Sub LocalIP_Click(sender As Object, e As EventArgs) Handles LocalIP.Click
        TextBox1.Text = GetMyComputerIP().ToString.Trim
    End Sub

    Private Function GetMyComputerIP() As System.Net.IPAddress
        Dim ip As System.Net.IPAddress

        Dim ips As System.Net.IPAddress() = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName).AddressList
        ' The loop keeps overwriting ip, so the last entry in the host's address list is returned.
        For index As Integer = 0 To UBound(ips)
            ip = ips(index)
        Next

        Return ip

    End Function

    Private Sub ChkRunBtn_Click(sender As Object, e As EventArgs) Handles ChkRunBtn.Click
        ' Detection is by the window title in mainFormName, so any window with that title counts
        ' as running.
        If CheckMyWinApp(mainFormName) = True Then
            MsgBox("主程序已经运行。")
        Else
            Dim nRet As MsgBoxResult = MsgBox("主程序未运行。要运行吗", vbYesNo)
            If (nRet = MsgBoxResult.Yes) Then
                ' Reuses the Run button handler, including its existence check and messages.
                RunApp_Click(sender, e)
            End If
        End If

    End Sub

    Private Sub ChkRegtBtn_Click(sender As Object, e As EventArgs) Handles ChkRegtBtn.Click
        ChkExeAutoStartBySystem(AutoRunRegName)
    End Sub


End Class
