<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScanning
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents pbScan As System.Windows.Forms.ProgressBar
    Friend WithEvents btnStop As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCategory = New System.Windows.Forms.Label
        Me.lblKey = New System.Windows.Forms.Label
        Me.pbScan = New System.Windows.Forms.ProgressBar
        Me.btnStop = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblCategory
        '
        Me.lblCategory.Location = New System.Drawing.Point(12, 12)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(396, 18)
        '
        'lblKey
        '
        Me.lblKey.AutoEllipsis = True
        Me.lblKey.Location = New System.Drawing.Point(12, 36)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(396, 18)
        '
        'pbScan
        '
        Me.pbScan.Location = New System.Drawing.Point(12, 62)
        Me.pbScan.Name = "pbScan"
        Me.pbScan.Size = New System.Drawing.Size(396, 20)
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(333, 92)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 25)
        Me.btnStop.Text = "停止"
        '
        'frmScanning
        '
        Me.ClientSize = New System.Drawing.Size(420, 128)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.lblKey)
        Me.Controls.Add(Me.pbScan)
        Me.Controls.Add(Me.btnStop)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmScanning"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "正在扫描注册表"
        Me.ResumeLayout(False)

    End Sub
End Class
