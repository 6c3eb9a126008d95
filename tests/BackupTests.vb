Imports Microsoft.Win32

Public Class BackupTests
    Private ReadOnly folder As String = IO.Path.Combine(IO.Path.GetTempPath, "waph-backup")

    ' Clicks the toolbar item and chooses the file in the file dialog it opens; the message box texts.
    Private Shared Function ClickChoosing(ByVal F As frmMain, ByVal item As String, ByVal file As String, ByVal reply As DialogResult) As List(Of String)
        ' The handler runs on every timer tick while the dialog stays open, so this flag keeps the
        ' file from being chosen more than once.
        Dim chosen As Boolean
        Return Replying(reply, Sub() ClickItem(F, item),
                        Sub(w)
                            ' Only the two file dialogs, found by their titles, get a file; any
                            ' other window is left for the message-box replies.
                            If chosen OrElse Not {"备份注册表", "恢复注册表"}.Contains(w.Text) Then Return
                            chosen = True
                            ' The backup title means the save dialog; the restore title means the
                            ' open dialog.
                            ChooseFile(If(w.Text = "备份注册表", CType(F.sfdBackupReg, FileDialog), F.ofdResRegistry), file)
                        End Sub)
    End Function

    Public Sub New()
        ' The file dialogs open in the folder used last; it must exist.
        WriteValue(Registry.CurrentUser, "Software\ALLALIX\WAPH", "BackupRegistryDirectory", IO.Path.GetTempPath.TrimEnd("/"c))
        IO.Directory.CreateDirectory(folder)
    End Sub

    <Fact>
    Public Sub RestoreBringsBackWhatTheBackupWrote()
        Dim file As String = IO.Path.Combine(folder, "small.reg")
        WriteValue(Registry.CurrentUser, "Software\WaphBackup", "keep", "original")
        Try
            Dim F As frmMain = NewMain()
            ' This backup file is small, so the test expects the failure message and expects
            ' blnRegBackuped to stay False, even though the file holds the value.
            Assert.Equal({"备份注册表失败！"}, ClickChoosing(F, "BIBackupRegistry", file, DialogResult.OK))
            Assert.False(F.blnRegBackuped)
            Assert.Contains("""keep""=""original""", IO.File.ReadAllText(file))
            WriteValue(Registry.CurrentUser, "Software\WaphBackup", "keep", "changed")
            Assert.Equal({"注册表已恢复！"}, ClickChoosing(F, "BIRestoreRegistry", file, DialogResult.OK))
            Assert.Equal("original", Registry.CurrentUser.OpenSubKey("Software\WaphBackup").GetValue("keep"))
            ' After the restore, the open dialog's start folder is the folder of the file that was
            ' chosen.
            Assert.Equal(folder, F.ofdResRegistry.InitialDirectory)
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\WaphBackup", False)
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ABackupOver30MBCountsAndDeleteNoLongerAsks()
        ' New Byte(6 * 1024 * 1024) holds 6291457 bytes. Each byte is exported as two hex digits
        ' and a comma in UTF-16, so 6 bytes per byte, about 37.7 MB, which is over 30 MB.
        WriteValue(Registry.CurrentUser, "Software\WaphBigBackup", "big", New Byte(6 * 1024 * 1024) {})
        Try
            Dim F As frmMain = NewMain()
            Assert.Equal({"注册表备份完成，是否查看备份文件？"}, ClickChoosing(F, "BIBackupRegistry", IO.Path.Combine(folder, "big.reg"), DialogResult.Yes))
            Assert.True(F.blnRegBackuped)
            AddRow(F, "HKEY_CURRENT_USER", "Software\WaphBigBackup", "", "key")
            ' AddRow checks the row before it is in the list, so the box is toggled once the row
            ' is listed so that the list's check handlers run.
            F.livScanReg.Items(0).Checked = False
            F.livScanReg.Items(0).Checked = True
            ' No message box appears, unlike the backup question in the delete test, because a
            ' backup was already made.
            Assert.Empty(Replying(DialogResult.No, Sub() ClickItem(F, "BIDelete")))
            Assert.Equal(0, F.livScanReg.Items.Count)
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\WaphBigBackup", False)
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub OpenInRegeditRecordsTheRowsKey()
        Dim F As frmMain = NewMain()
        AddRow(F, "HKEY_LOCAL_MACHINE", "SOFTWARE\WaphJump", "", "key")
        AddRow(F, "HKEY_CLASSES_ROOT", ".waphjump", "", "value")
        Dim lastKey As Func(Of Object) = Function() Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Applets\Regedit").GetValue("LastKey")
        F.livScanReg.Items(0).Selected = True
        ClickItem(F, "BIOpenRegistry")
        Assert.Equal("HKEY_LOCAL_MACHINE\SOFTWARE\WaphJump", lastKey())
        F.livScanReg.Items(1).Selected = True
        ' OnDoubleClick is protected, so it is called through reflection to act like a double
        ' click on the selected row.
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.livScanReg, {EventArgs.Empty})
        Assert.Equal("HKEY_CLASSES_ROOT\.waphjump", lastKey())
    End Sub
End Class
