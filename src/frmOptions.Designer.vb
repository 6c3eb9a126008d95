<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblSkipKeys As System.Windows.Forms.Label
    Friend WithEvents lstSkipKeys As System.Windows.Forms.ListBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSkipKeys = New System.Windows.Forms.Label
        Me.lstSkipKeys = New System.Windows.Forms.ListBox
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblSkipKeys
        '
        Me.lblSkipKeys.Location = New System.Drawing.Point(12, 12)
        Me.lblSkipKeys.Name = "lblSkipKeys"
        Me.lblSkipKeys.Size = New System.Drawing.Size(396, 18)
        Me.lblSkipKeys.Text = "安全列表（这些键不会被扫描）："
        '
        'lstSkipKeys
        '
        Me.lstSkipKeys.Location = New System.Drawing.Point(12, 34)
        Me.lstSkipKeys.Name = "lstSkipKeys"
        Me.lstSkipKeys.Size = New System.Drawing.Size(396, 200)
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(252, 244)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 25)
        Me.btnRemove.Text = "删除"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(333, 244)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.Text = "关闭"
        '
        'frmOptions
        '
        Me.ClientSize = New System.Drawing.Size(420, 280)
        Me.Controls.Add(Me.lblSkipKeys)
        Me.Controls.Add(Me.lstSkipKeys)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "程序选项"
        Me.ResumeLayout(False)

    End Sub
End Class
