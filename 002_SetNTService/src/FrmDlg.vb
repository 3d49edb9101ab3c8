''' <summary>
''' 输入对话框：MsgTxt 显示提示，InputText 接收输入（isPassword 时掩码显示）。
''' 确定返回 DialogResult.OK，取消返回 DialogResult.Cancel；可以反复 ShowDialog。
''' </summary>
Public Class FrmDlg
    Public Sub New(ByVal cPrompt As String, ByVal isPassword As Boolean)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        MsgTxt.Text = cPrompt
        If isPassword Then InputText.PasswordChar = "*"c
    End Sub
End Class
