Imports PCL
Public Class frmOptions
    Private strConfigFile As String = Application.StartupPath & "\Config.ini"

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These are the same keys that frmScanning loads into ScanReg.SkipKeys before a scan.
        lstSkipKeys.Items.AddRange(ScanReg.ReadSkipKeys())
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If lstSkipKeys.SelectedItem Is Nothing Then Exit Sub
        ' The file is written before the item leaves the list, because SelectedItem is Nothing
        ' after Remove.
        MyClsAccessINI.INIWrite(strConfigFile, "RegistrySkipKeys", lstSkipKeys.SelectedItem, Nothing)
        lstSkipKeys.Items.Remove(lstSkipKeys.SelectedItem)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
