' Chooses how frmMain starts from the command line: a lone DeleteInvalidKeys argument sets a
' public flag and starts it without a taskbar button.
Option Strict On
Option Explicit On

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports Microsoft.VisualBasic.CompilerServices
Imports W10MPCL

Module Module_Main
    Public blnStartDeleteInvalidItems As Boolean

    <STAThread()>
    Sub Main(comArg() As String)
        ' Any other argument count, including none, leaves the flag False and starts normally.
        If comArg.Length = 1 Then
            '检测是否是自动清理
            If comArg(0) = PublicEnum.EnumBootArg.DeleteInvalidKeys.ToString Then
                blnStartDeleteInvalidItems = True
            End If
        End If

        If Not blnStartDeleteInvalidItems Then
            FormSetting.SubMainStart(Of frmMain)()
        Else
            FormSetting.SubMainStartNotShowOnTaskbar(Of frmMain)()
        End If
    End Sub
End Module
