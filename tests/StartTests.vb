Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports DevExpress.XtraTreeList.Nodes

Public Class StartTests
    <Fact>
    Public Sub WindowOpensWithTrialDaysCategoriesAndStatus()
        Dim F As frmMain = NewMain()
        ' The title must carry the unregistered notice with the remaining day count captured as a
        ' number.
        Dim days As Match = Regex.Match(F.Text, "^WAPH 0\.0 （未注册 - 剩余 (\d+) 天）$")
        Assert.True(days.Success, F.Text)
        Assert.InRange(CInt(days.Groups(1).Value), 1, 30)
        Dim root As TreeListNode = F.TreeList1.Nodes(0)
        Assert.Equal("注册表项目", root.GetValue("Options"))
        ' There are 18 categories, and the last one is unchecked by default.
        Assert.Equal(18, root.Nodes.Count)
        Assert.Equal("扫描冗余的鼠标外观方案", root.Nodes(17).GetValue("Options"))
        Assert.Equal(CheckState.Unchecked, CType(root.Nodes(17).GetValue("Checked"), CheckState))
        Assert.Equal("欢迎使用WAPH", Status(F))
        ' Every tool except Scan stays disabled until a scan produces rows.
        For Each name As String In {"BISelectAll", "BIDeselectAll", "BIDelete", "BIOpenRegistry", "BIAddToSkip"}
            Assert.False(ToolbarItem(F, name).Enabled, name)
        Next
        Assert.True(ToolbarItem(F, "BIScan").Enabled)
    End Sub

    <Fact>
    Public Sub CheckImageClicksToggleCategoriesAndTheRootFollows()
        Dim F As frmMain = NewMain()
        Dim root As TreeListNode = F.TreeList1.Nodes(0)
        ' Categories 16 and 17 start unchecked. Checking 16 still leaves the root mixed, and
        ' checking 17 makes it fully checked.
        ClickCheckImage(F, root.Nodes(16))
        Assert.Equal(CheckState.Indeterminate, CType(root.GetValue("Checked"), CheckState))
        ClickCheckImage(F, root.Nodes(17))
        Assert.Equal(CheckState.Checked, CType(root.GetValue("Checked"), CheckState))
        ' Clicking a fully checked root unchecks all children. Checking one child afterwards makes
        ' the root mixed again.
        ClickCheckImage(F, root)
        Assert.True(root.Nodes.TrueForAll(Function(n) CType(n.GetValue("Checked"), CheckState) = CheckState.Unchecked))
        ClickCheckImage(F, root.Nodes(3))
        Assert.Equal(CheckState.Indeterminate, CType(root.GetValue("Checked"), CheckState))
        ' A click beside the check image, on the text, changes nothing.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.TreeList1, {New MouseEventArgs(MouseButtons.Left, 1, 100, 5 * 20 + 10, 0)})
        Assert.Equal(CheckState.Checked, CType(root.Nodes(3).GetValue("Checked"), CheckState))
    End Sub

    <Fact>
    Public Sub ExpiredTrialEndsTheProgram()
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\ALLALIX\WAPH")
        Dim firstStart As Object = key.GetValue("FirstStart")
        Try
            ' FirstStart is set 30 days back so the trial counts as expired, and the program is
            ' expected to end with exit code 0.
            key.SetValue("FirstStart", Today.AddDays(-30).ToString("yyyy-MM-dd"))
            ' Flush writes the value to the registry before the separate process starts and reads
            ' it.
            key.Flush()
            Assert.Equal(0, RunProgram("RegistryCleaner.exe", "", 30))
        Finally
            ' The original FirstStart is restored, or removed if none existed, so later tests see
            ' the real trial state.
            If firstStart Is Nothing Then key.DeleteValue("FirstStart") Else key.SetValue("FirstStart", firstStart)
            key.Flush()
        End Try
    End Sub

    <Fact>
    Public Sub SecondStartSaysItIsRunningAndEnds()
        Dim first As Process = StartProgram("RegistryCleaner.exe", "")
        Try
            ' The pause gives the first instance time to start before the second launch.
            Threading.Thread.Sleep(3000)
            Dim output As String = ""
            Assert.Equal(0, RunProgram("RegistryCleaner.Tests.exe", "", 30, output))
            ' The second instance must report that the program is already running and exit with
            ' code 0.
            Assert.EndsWith(" 正在运行！", output.Trim)
        Finally
            ' The first instance is killed even when an assertion fails.
            first.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ExitEndsTheProcess()
        Dim output As String = ""
        ' With the exit argument, the process ends with code 0 and without the already-running
        ' message.
        Assert.Equal(0, RunProgram("RegistryCleaner.Tests.exe", "exit", 30, output))
        Assert.DoesNotContain("正在运行", output)
    End Sub
End Class
