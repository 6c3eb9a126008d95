Imports Microsoft.Win32
Imports DevExpress.XtraTreeList.Nodes

Public Class ScanTests
    Private Const Windows As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\"
    Private Const Clsid As String = "CLSID\{0a0a0a0a-0000-0000-0000-00000000000a}"

    ' hive|subkey|value name|explanation|type of each row
    Private Shared Function Rows(ByVal F As frmMain) As List(Of String)
        ' Builds one string per result row from columns 0, 1, 2, 4 and 5, skipping column 3, so
        ' each assertion matches a whole row at once. A row with no value name keeps an empty
        ' field, for example "HKEY_CLASSES_ROOT|waphtest.gone\shell\open\command||…|key".
        Return F.livScanReg.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.Text, i.SubItems(1).Text, i.SubItems(2).Text, i.SubItems(4).Text, i.SubItems(5).Text)).ToList
    End Function

    ''' <summary>
    ''' Writes pairs of entries in several categories. The scan is expected to report the entries
    ''' whose targets sit under C:\gone and to leave the "ok" entries alone.
    ''' </summary>
    Private Shared Sub MakeEntries()
        WriteValue(Registry.ClassesRoot, "waphtest.gone\shell\open\command", "", "C:\gone\app.exe ""%1""")
        WriteValue(Registry.ClassesRoot, "waphtest.ok\shell\open\command", "", "/usr/bin/mono ""%1""")
        WriteValue(Registry.ClassesRoot, Clsid & "\InprocServer32", "", "C:\gone\x.dll")
        WriteValue(Registry.ClassesRoot, ".waphgone", "", "waphtest.missing")
        WriteValue(Registry.ClassesRoot, ".waphok", "", "waphtest.ok")
        WriteValue(Registry.LocalMachine, Windows & "App Paths\waphgone.exe", "", "C:\gone\waphgone.exe")
        ' This App Paths entry is invalid too, but the test excludes it through the skip list
        ' written in the test below.
        WriteValue(Registry.LocalMachine, Windows & "App Paths\waphskipped.exe", "", "C:\gone\waphskipped.exe")
        WriteValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Run", "WaphGone", "C:\gone\run.exe /start")
        WriteValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Run", "WaphOk", "\usr\bin\mono")
        ' Three country codes are written under Telephony\Country List.
        For Each code As String In {"9991", "9992", "9993"}
            WriteValue(Registry.LocalMachine, Windows & "Telephony\Country List\" & code, "Name", code)
        Next
        ' iCountry selects 9992, so the scan is expected to report only 9991 and 9993 as
        ' redundant.
        WriteValue(Registry.CurrentUser, "Control Panel\International", "iCountry", "9992")
    End Sub

    ''' <summary>
    ''' Passing False to DeleteSubKeyTree makes a missing key a no-op, so cleanup also runs after a
    ''' partial setup. The Run, International and Telephony trees are removed whole, not just the
    ''' test values.
    ''' </summary>
    Private Shared Sub RemoveEntries()
        For Each path As String In {"waphtest.gone", "waphtest.ok", Clsid, ".waphgone", ".waphok"}
            Registry.ClassesRoot.DeleteSubKeyTree(path, False)
        Next
        For Each path As String In {Windows & "App Paths\waphgone.exe", Windows & "App Paths\waphskipped.exe", Windows & "Telephony"}
            Registry.LocalMachine.DeleteSubKeyTree(path, False)
        Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Windows\CurrentVersion\Run", False)
        Registry.CurrentUser.DeleteSubKeyTree("Control Panel\International", False)
    End Sub

    <Fact>
    Public Sub ScanListsTheInvalidEntriesOfTheCheckedCategories()
        MakeEntries()
        IO.File.WriteAllText(ConfigFile, "[RegistrySkipKeys]" & vbCrLf & Windows.ToLower & "app paths\WAPHSKIPPED.EXE=" & vbCrLf)
        Try
            Dim F As frmMain = NewMain()
            ClickItem(F, "BIScan")
            Dim found As List(Of String) = Rows(F)
            Assert.Contains("HKEY_CLASSES_ROOT|waphtest.gone\shell\open\command||文件关联指向的文件不存在|key", found)
            Assert.Contains("HKEY_CLASSES_ROOT|" & Clsid & "||ActiveX/COM组件的文件不存在|key", found)
            Assert.Contains("HKEY_CURRENT_USER|Software\Microsoft\Windows\CurrentVersion\Run|WaphGone|启动项指向的程序不存在|value", found)
            Assert.Contains("HKEY_CLASSES_ROOT|.waphgone||扩展名关联的文件类型不存在|value", found)
            Assert.Contains("HKEY_LOCAL_MACHINE|" & Windows & "App Paths\waphgone.exe||AppPath指向的程序不存在|key", found)
            Assert.Contains("HKEY_LOCAL_MACHINE|" & Windows & "Telephony\Country List\9991||冗余的国家和地区|key", found)
            Assert.Contains("HKEY_LOCAL_MACHINE|" & Windows & "Telephony\Country List\9993||冗余的国家和地区|key", found)
            ' None of the valid entries, the in-use country code or the skipped App Path may
            ' appear in any row.
            Assert.DoesNotContain(found, Function(r) r.Contains("waphtest.ok") OrElse r.Contains(".waphok") OrElse r.Contains("WaphOk") OrElse r.Contains("9992") OrElse r.Contains("waphskipped"))
            ' Every reported row starts out checked, which is why Select All is expected to be
            ' disabled and Deselect All enabled.
            Assert.True(F.livScanReg.Items.Cast(Of ListViewItem).All(Function(i) i.Checked))
            Dim root As TreeListNode = F.TreeList1.Nodes(0)
            ' The scanned category's node is tagged Completed. Node 17 starts unchecked, so it is
            ' not scanned and gets no such tag.
            Assert.Equal("Completed", root.Nodes(0).Tag)
            Assert.NotEqual("Completed", root.Nodes(17).Tag)
            Assert.False(ToolbarItem(F, "BISelectAll").Enabled)
            Assert.True(ToolbarItem(F, "BIDeselectAll").Enabled)
            Assert.True(ToolbarItem(F, "BIDelete").Enabled)
        Finally
            IO.File.Delete(ConfigFile)
            RemoveEntries()
        End Try
    End Sub

    <Fact>
    Public Sub ScanWithNoCategoryChosenAsksForOne()
        Dim F As frmMain = NewMain()
        AddRow(F, "HKEY_CURRENT_USER", "Software\Earlier", "", "key")
        ' The root starts in a mixed state because categories 16 and 17 are unchecked. One click
        ' on its check image leaves every category unchecked.
        ClickCheckImage(F, F.TreeList1.Nodes(0))
        ' The reply OK is passed to Replying, and the test expects exactly one message: the
        ' request to choose a category.
        Dim texts As List(Of String) = Replying(DialogResult.OK, Sub() ClickItem(F, "BIScan"))
        Assert.Equal({"请在左侧选择至少一个要扫描的项目！"}, texts)
        Assert.Equal(1, F.livScanReg.Items.Count)
    End Sub

    <Fact>
    Public Sub RedundantWindowSchemesAreListedOnlyBesideACurrentOne()
        Dim schemes As RegistryKey = Registry.CurrentUser.CreateSubKey("Control Panel\Appearance\Schemes")
        schemes.SetValue("WaphA", New Byte() {1})
        schemes.SetValue("WaphB", New Byte() {2})
        Try
            Dim F As frmMain = NewMain()
            ' Category 16 is off by default, so this click turns on only the window-scheme scan.
            ClickCheckImage(F, F.TreeList1.Nodes(0).Nodes(16))
            ' Current is written after the window opens, so the scan has to read it at scan time.
            WriteValue(Registry.CurrentUser, "Control Panel\Appearance", "Current", "WaphA")
            ClickItem(F, "BIScan")
            Assert.Contains("HKEY_CURRENT_USER|Control Panel\Appearance\Schemes|WaphB|冗余的窗口配色方案|value", Rows(F))
            ' The scheme named by Current is never reported. Only the other scheme, WaphB, is
            ' reported.
            Assert.DoesNotContain(Rows(F), Function(r) r.Contains("WaphA"))
            ' Once Current is removed, a second scan reports no scheme at all, so schemes are
            ' judged only against an existing current one.
            Registry.CurrentUser.OpenSubKey("Control Panel\Appearance", True).DeleteValue("Current")
            ClickItem(F, "BIScan")
            Assert.DoesNotContain(Rows(F), Function(r) r.Contains("Schemes"))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Control Panel\Appearance", False)
        End Try
    End Sub

    <Fact>
    Public Sub AutoModeDeletesWhatItFindsAndEnds()
        MakeEntries()
        Try
            ' /AUTO runs the scan and deletion without the window and must exit with code 0.
            Assert.Equal(0, RunProgram("RegistryCleaner.exe", "/AUTO", 60))
            ' The checks below expect only the invalid entries to be gone and the valid sibling of
            ' each to remain.
            Assert.DoesNotContain("waphgone.exe", Registry.LocalMachine.OpenSubKey(Windows & "App Paths").GetSubKeyNames)
            Assert.Equal({"9992"}, Registry.LocalMachine.OpenSubKey(Windows & "Telephony\Country List").GetSubKeyNames)
            Assert.Equal({"WaphOk"}, Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run").GetValueNames)
            Assert.Equal("waphtest.ok", Registry.ClassesRoot.OpenSubKey(".waphok").GetValue(""))
        Finally
            RemoveEntries()
        End Try
    End Sub
End Class
