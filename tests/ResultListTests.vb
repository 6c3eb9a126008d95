Imports Microsoft.Win32

Public Class ResultListTests
    ''' <summary>
    ''' The enabled buttons are joined by commas, so a single assert checks all three buttons.
    ''' </summary>
    Private Shared Function Enabled(ByVal F As frmMain) As String
        Return String.Join(",", {"BISelectAll", "BIDeselectAll", "BIDelete"}.Where(Function(n) ToolbarItem(F, n).Enabled))
    End Function

    <Fact>
    Public Sub SelectAllAndDeselectAllSetTheBoxesAndTheButtons()
        Dim F As frmMain = NewMain()
        For Each name As String In {"Software\A", "Software\B", "Software\C"}
            AddRow(F, "HKEY_CURRENT_USER", name, "", "key")
        Next
        ' With 3 rows and 1 of them unchecked, the test expects select all, deselect all and
        ' delete all to be enabled.
        F.livScanReg.Items(0).Checked = False
        Assert.Equal("BISelectAll,BIDeselectAll,BIDelete", Enabled(F))
        ClickItem(F, "BISelectAll")
        Assert.Equal(3, F.livScanReg.CheckedItems.Count)
        Assert.Equal("BIDeselectAll,BIDelete", Enabled(F))
        ClickItem(F, "BIDeselectAll")
        Assert.Equal(0, F.livScanReg.CheckedItems.Count)
        Assert.Equal("BISelectAll", Enabled(F))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheCheckedKeysAndValuesAfterTheBackupQuestion()
        ' KeyRow gets a subkey, so deleting that row must remove a key that is not empty.
        Dim test As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\WaphDelete")
        test.CreateSubKey("KeyRow\Below").SetValue("x", "y")
        test.CreateSubKey("Unchecked").SetValue("x", "y")
        Dim values As RegistryKey = test.CreateSubKey("Values")
        values.SetValue("gone", "1")
        values.SetValue("kept", "2")
        Try
            Dim F As frmMain = NewMain()
            AddRow(F, "HKEY_CURRENT_USER", "Software\WaphDelete\KeyRow", "", "key")
            AddRow(F, "HKEY_CURRENT_USER", "Software\WaphDelete\Values", "gone", "value")
            ' The unchecked row must survive both the deletion and the list cleanup.
            AddRow(F, "HKEY_CURRENT_USER", "Software\WaphDelete\Unchecked", "", "key").Checked = False
            ' The answer No goes to the question about making a backup, so the deletion goes ahead
            ' without one.
            Dim texts As List(Of String) = Replying(DialogResult.No, Sub() ClickItem(F, "BIDelete"))
            Assert.Equal({"备份注册表很重要，想现在就备份吗？"}, texts)
            Assert.Equal("Software\WaphDelete\Unchecked", F.livScanReg.Items.Cast(Of ListViewItem).Single.SubItems(1).Text)
            ' The expected names are lower case, unlike the names the keys were created with, as
            ' this registry returns them.
            Assert.Equal({"unchecked", "values"}, test.GetSubKeyNames.OrderBy(Function(n) n))
            Assert.Equal({"kept"}, test.OpenSubKey("Values").GetValueNames)
            Assert.Equal("所选项目已删除完毕！", Status(F))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\WaphDelete", False)
        End Try
    End Sub

    <Fact>
    Public Sub CancelInTheProgressWindowStopsTheDeletion()
        Dim F As frmMain = NewMain()
        ' 300 rows keep the deletion running long enough for the progress window to be open when
        ' cancel is pressed.
        For i As Integer = 1 To 300
            Registry.CurrentUser.CreateSubKey("Software\WaphCancel\" & i).Close()
            AddRow(F, "HKEY_CURRENT_USER", "Software\WaphCancel\" & i, "", "key")
        Next
        F.livScanReg.Items(0).Checked = False
        F.livScanReg.Items(0).Checked = True
        Try
            Replying(DialogResult.No, Sub() ClickItem(F, "BIDelete"),
                     Sub(w) If w.Text = "删除注册表项目" Then w.Controls.OfType(Of Button).Single.PerformClick())
            ' The run stopped partway: some rows remain, all of them still checked, and the last
            ' row is still number 300.
            Assert.NotEqual(0, F.livScanReg.Items.Count)
            Assert.Equal(F.livScanReg.Items.Count, F.livScanReg.CheckedItems.Count)
            Assert.Equal("Software\WaphCancel\300", F.livScanReg.Items(F.livScanReg.Items.Count - 1).SubItems(1).Text)
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\WaphCancel", False)
        End Try
    End Sub

    <Fact>
    Public Sub AColumnClickSortsAndASecondClickReverses()
        Dim F As frmMain = NewMain()
        For Each name As String In {"Software\B", "Software\A", "Software\C"}
            AddRow(F, "HKEY_CURRENT_USER", name, "", "key")
        Next
        Dim clickColumn As Action = Sub() GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.livScanReg, {New ColumnClickEventArgs(1)})
        ' Substring(9) drops the nine characters of "Software\", so only A, B and C are compared.
        Dim order As Func(Of String) = Function() String.Join(",", F.livScanReg.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text.Substring(9)))
        ' Both clicks are on column 1, the key path. The first click sorts in ascending order and
        ' the second reverses it.
        clickColumn()
        Assert.Equal("A,B,C", order())
        clickColumn()
        Assert.Equal("C,B,A", order())
    End Sub

    <Fact>
    Public Sub TheSafeListTakesASelectedKeyOnceAndOptionsRemoveIt()
        ' The config file is deleted so the safe list starts empty.
        IO.File.Delete(ConfigFile)
        Dim F As frmMain = NewMain()
        ' A value row in HKEY_CLASSES_ROOT can be opened in regedit but not added to the safe
        ' list, while the key row below it can be added.
        AddRow(F, "HKEY_CLASSES_ROOT", ".waphsafe", "", "value")
        AddRow(F, "HKEY_LOCAL_MACHINE", "SOFTWARE\WaphSafe", "", "key")
        F.livScanReg.Items(0).Selected = True
        Assert.True(ToolbarItem(F, "BIOpenRegistry").Enabled)
        Assert.False(ToolbarItem(F, "BIAddToSkip").Enabled)
        F.livScanReg.Items(0).Selected = False
        Assert.False(ToolbarItem(F, "BIOpenRegistry").Enabled)
        F.livScanReg.Items(1).Selected = True
        Assert.True(ToolbarItem(F, "BIAddToSkip").Enabled)
        ' The second click on the same key must report that it is already listed, not add it
        ' again.
        Dim texts As List(Of String) = Replying(DialogResult.OK, Sub()
                                                                     ClickItem(F, "BIAddToSkip")
                                                                     ClickItem(F, "BIAddToSkip")
                                                                 End Sub)
        Assert.Equal({"已成功将该键加入安全列表，此键不会被扫描！", "此键已存在于安全列表！"}, texts)
        Assert.Contains("SOFTWARE\WaphSafe=", IO.File.ReadAllText(ConfigFile))
        Dim listed As New List(Of String)
        ' The handler records the listed keys, removes the first one and closes the options
        ' window. The file must then no longer hold the key.
        Replying(DialogResult.OK, Sub() ClickItem(F, "BIOptions"),
                 Sub(w)
                     If TypeOf w IsNot frmOptions Then Return
                     Dim options As frmOptions = CType(w, frmOptions)
                     listed.AddRange(options.lstSkipKeys.Items.Cast(Of String))
                     options.lstSkipKeys.SelectedIndex = 0
                     options.btnRemove.PerformClick()
                     options.btnClose.PerformClick()
                 End Sub)
        Assert.Equal({"SOFTWARE\WaphSafe"}, listed)
        Assert.DoesNotContain("WaphSafe", IO.File.ReadAllText(ConfigFile))
        IO.File.Delete(ConfigFile)
    End Sub
End Class
