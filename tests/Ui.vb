Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the dialogs that the code under test opens, in turn, as a user would, and keeps what
''' each one said. A reply is the caption of the button to press ("OK", "Yes", "No", "取消"), or
''' else the text to type into the dialog's box, or the folder to pick in its tree, before its
''' accept button is pressed; no reply left closes the dialog.
''' </summary>
Public Class Answers
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly replies As Queue(Of String)
    Private WithEvents Clock As New Timer With {.Interval = 100, .Enabled = True}

    Public Sub New(ParamArray replies As String())
        Me.replies = New Queue(Of String)(replies)
    End Sub

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        Dim dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If dialog Is Nothing Then Return
        Dim said = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Seen.Add(If(said?.GetValue(dialog), dialog.Controls.OfType(Of Label).FirstOrDefault()?.Text))
        If replies.Count = 0 Then dialog.Close() : Return
        Dim reply As String = replies.Dequeue()
        Dim pressed As Button = dialog.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = reply)
        If pressed Is Nothing Then
            Dim box As Control = dialog.Controls.Cast(Of Control).OrderBy(Function(c) c.TabIndex).FirstOrDefault(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is ComboBox)
            If box IsNot Nothing Then
                box.Text = reply
            Else ' A folder dialog: the folder is picked in its tree.
                Dim tree As TreeView = dialog.Controls.OfType(Of TreeView).First()
                tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = reply)
            End If
            pressed = dialog.AcceptButton
        End If
        pressed.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
    End Sub
End Class

Public Module Ui
    ''' <summary>The program's folder, where the panels keep their files.</summary>
    Public ReadOnly ProgramDir As String = Application.StartupPath & "/"
    ''' <summary>The test's own folder, where the build puts the programs and the stand-ins.</summary>
    Public ReadOnly Built As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Public Const RunKey As String = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"

    ''' <summary>Shows the form; its password dialog is answered with the replies.</summary>
    Public Function Opened(Of T As {Form, New})(ParamArray replies As String()) As T
        Dim frm As New T
        Using New Answers(If(replies.Length = 0, {"admin"}, replies))
            frm.Show()
        End Using
        Return frm
    End Function

    ''' <summary>Runs one of the form's event handlers, answers its dialogs, and gives what they said.</summary>
    Public Function Click(frm As Form, handler As String, ParamArray replies As String()) As List(Of String)
        Using dialogs As New Answers(replies)
            Run(frm, handler, frm, EventArgs.Empty)
            Return dialogs.Seen
        End Using
    End Function

    ''' <summary>Calls one of the form's own methods.</summary>
    Public Function Run(frm As Form, method As String, ParamArray args As Object()) As Object
        Return frm.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(frm, args)
    End Function

    ''' <summary>Waits up to ten seconds for the form to see a window with this title, or none.</summary>
    Public Function SeesWindow(frm As Form, title As String, Optional shown As Boolean = True) As Boolean
        For i As Integer = 1 To 100
            If CBool(Run(frm, "CheckMyWinApp", title)) = shown Then Return shown
            Threading.Thread.Sleep(100)
        Next
        Return Not shown
    End Function

    ''' <summary>
    ''' Runs the action while the main program's stand-in from this file hangs: its process is
    ''' stopped, so that its window stays and takes no close. The stand-in is killed after the
    ''' action, or after a minute; True when the action ended first.
    ''' </summary>
    Public Function EndsWhileHung(exe As String, action As Action) As Boolean
        Dim program As Process = Process.Start("mono", """" & exe & """")
        Threading.Thread.Sleep(3000)
        Process.Start("kill", "-STOP " & program.Id).WaitForExit()
        Task.Delay(60000).ContinueWith(Sub(t) program.Kill())
        Try
            action()
            Return Not program.HasExited
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Function

    ''' <summary>Puts the main program's and the service's stand-ins in the program's folder.</summary>
    Public Sub LayOutStandIns()
        For Each name In {"MstxWinClient.exe", "RmcWinClient.exe"}
            File.Copy(Built & "ClientStub.exe", ProgramDir & name, True)
        Next
        File.Copy(Built & "Mstx_Service_CS.exe", ProgramDir & "Mstx_Service_CS.exe", True)
        ' Windows always has the Run key; Mono's registry starts without it.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RunKey)
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RunKey.Replace("Wow6432Node\", ""))
    End Sub
End Module

''' <summary>A panel opened past its password, with the stand-ins in place and a new cAppCfg.xml.</summary>
Public MustInherit Class OpenPanel(Of T As {Form, New})
    Implements IDisposable

    Protected ReadOnly frm As T

    Public Sub New()
        LayOutStandIns()
        File.Delete(ProgramDir & "cAppCfg.xml")
        frm = Opened(Of T)()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub
End Class
