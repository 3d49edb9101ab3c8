<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UpdateFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DoUpdateBtn = New System.Windows.Forms.Button()
        Me.UpdateBtn = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'DoUpdateBtn
        '
        Me.DoUpdateBtn.Location = New System.Drawing.Point(13, 233)
        Me.DoUpdateBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.DoUpdateBtn.Name = "DoUpdateBtn"
        Me.DoUpdateBtn.Size = New System.Drawing.Size(166, 49)
        Me.DoUpdateBtn.TabIndex = 0
        Me.DoUpdateBtn.Text = "DownLoad 、Close and Update"
        Me.DoUpdateBtn.UseVisualStyleBackColor = True
        '
        'UpdateBtn
        '
        Me.UpdateBtn.Location = New System.Drawing.Point(201, 251)
        Me.UpdateBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.UpdateBtn.Name = "UpdateBtn"
        Me.UpdateBtn.Size = New System.Drawing.Size(155, 31)
        Me.UpdateBtn.TabIndex = 1
        Me.UpdateBtn.Text = "Update Files Test"
        Me.UpdateBtn.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(27, 115)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(329, 23)
        Me.ProgressBar1.TabIndex = 2
        '
        'UpdateFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 328)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.UpdateBtn)
        Me.Controls.Add(Me.DoUpdateBtn)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "UpdateFrm"
        Me.Text = "UpdateFrm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DoUpdateBtn As Button
    Friend WithEvents UpdateBtn As Button
    Friend WithEvents ProgressBar1 As ProgressBar
End Class
