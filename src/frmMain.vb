' Main window of a registry cleaner: it gates start-up on Windows version, single instance,
' registration state and a password, then builds a check tree of scan categories. Scan results
' land in the livScanReg list, where checked rows are deleted from the registry under a progress
' dialog and toolbar buttons follow the row and check counts. Scans run in a frmScanning dialog
' that is given this form through frmScanning.objFrmMain. Backups and restores run regedit.exe.
' The last backup folder is remembered under HKEY_CURRENT_USER. When SubMain.blnComArg is set, the
' form hides itself, scans, deletes everything checked and exits with no prompts.
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.Win32.Registry
Imports PCL
Partial Public Class frmMain
    ''' <summary>
    ''' Progress dialog for the current delete run; it is created and disposed within each
    ''' DelListViewItem call.
    ''' </summary>
    Private objPD As ProgressDialog
    ''' <summary>
    ''' Set True only after BackupRegistry sees a large enough export file; StartDelete reads it to
    ''' decide whether to suggest a backup first.
    ''' </summary>
    Public blnRegBackuped As Boolean

    ''' <summary>
    ''' InitRegisterPWD runs after InitializeComponent because it writes Me.Text, and any of its
    ''' checks may end the process before the form is shown.
    ''' </summary>
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        InitRegisterPWD()

    End Sub

#Region "初始化"
    ''' <summary>
    ''' Each failed gate calls End, which stops the whole process at once rather than closing the
    ''' form.
    ''' </summary>
    Private Sub InitRegisterPWD()
        If Not DetectWindowsVersion.WindowsVersionOK Then End
        Me.Text = My.Application.Info.ProductName & " " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor

        If InstanceRunning.prevInstance Then
            MessageBox.Show(Me.Text & " 正在运行！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End
        End If
        Try
            ' The result is either "已注册" (registered), "已过期" (expired) or otherwise treated as a
            ' day count. For example, "12" appends " （未注册 - 剩余 12 天）" to the title, while "已过期"
            ' exits.
            Dim strReturnDays As String = MyClsDetermineRegister.DetermineRegistered("")
            If strReturnDays <> "已注册" Then
                If strReturnDays <> "已过期" Then
                    Me.Text = Me.Text & " （未注册 - 剩余 " & strReturnDays & " 天）"
                Else : End
                End If
            End If
            ' The password check runs in every case that gets this far, registered or not; an
            ' exception from either check is shown and the program ends.
            If Not DeterminePassword.DeterminePWD() Then
                End
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            End
        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' frmScanning receives this form on the next line, and disabling the check lets code on
        ' other threads update these controls without raising an InvalidOperationException.
        Control.CheckForIllegalCrossThreadCalls = False
        frmScanning.objFrmMain = Me
        ' The delete, select, open and skip buttons start disabled because the result list is
        ' empty; proListView and the selection handler turn them on later.
        DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "欢迎使用" & My.Application.Info.ProductName
        DotNetBarManager1.GetItem("BISelectAll").Enabled = False
        DotNetBarManager1.GetItem("BIDeselectAll").Enabled = False
        DotNetBarManager1.GetItem("BIDelete").Enabled = False
        DotNetBarManager1.GetItem("BIOpenRegistry").Enabled = False
        DotNetBarManager1.GetItem("BIAddToSkip").Enabled = False

        ' The second array value is the CheckState for the Checked column. The two numbers
        ' after the parent id pick images from ilTreeList, so extensions use 17 and local
        ' connection names 18.
        Dim nodeRoot As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeList1.AppendNode(New Object() {"注册表项目", CheckState.Checked}, -1, 0, 0, 1)
        ' The last constructor argument, 1, is the image index also given to the root; the two
        ' numbers before it (equal on every row) choose the category icon.
        nodeRoot.TreeList.AppendNode(New Object() {"扫描文件类型及关联", CheckState.Checked}, nodeRoot.Id, 1, 1, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的ActiveX和COM", CheckState.Checked}, nodeRoot.Id, 2, 2, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描注册表中的错误信息", CheckState.Checked}, nodeRoot.Id, 3, 3, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的扩展名", CheckState.Checked}, nodeRoot.Id, 17, 17, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的软件项目", CheckState.Checked}, nodeRoot.Id, 4, 4, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的反安装信息", CheckState.Checked}, nodeRoot.Id, 5, 5, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的共享DLL", CheckState.Checked}, nodeRoot.Id, 6, 6, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的AppPath", CheckState.Checked}, nodeRoot.Id, 7, 7, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描[程序]菜单中的无效信息", CheckState.Checked}, nodeRoot.Id, 8, 8, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描失效的帮助信息", CheckState.Checked}, nodeRoot.Id, 9, 9, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的解码器驱动", CheckState.Checked}, nodeRoot.Id, 10, 10, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描无效的本地连接名称", CheckState.Checked}, nodeRoot.Id, 18, 18, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描失效的字体", CheckState.Checked}, nodeRoot.Id, 11, 11, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描失效的声音", CheckState.Checked}, nodeRoot.Id, 12, 12, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描冗余的国家和地区列表", CheckState.Checked}, nodeRoot.Id, 13, 13, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描冗余的多国时区", CheckState.Checked}, nodeRoot.Id, 14, 14, 1)
        ' The colour-scheme and mouse-scheme categories start unchecked even though the root is
        ' added as Checked.
        nodeRoot.TreeList.AppendNode(New Object() {"扫描冗余的窗口配色方案", CheckState.Unchecked}, nodeRoot.Id, 15, 15, 1)
        nodeRoot.TreeList.AppendNode(New Object() {"扫描冗余的鼠标外观方案", CheckState.Unchecked}, nodeRoot.Id, 16, 16, 1)

        Me.TreeList1.ExpandAll()

        ' Command-line mode: the scan dialog still runs modally, then every checked row is deleted
        ' without a backup prompt, and End exits.
        If SubMain.blnComArg Then
            Me.Hide()
            StartScan()
            StartDelete()
            End
        End If
    End Sub

    ''' <summary>
    ''' Only on maximize: a width of -2 makes a ListView column size itself to fit its header, and
    ''' the last column is forced to zero width so it stays hidden.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Maximized Then
            For i As Byte = 0 To Me.livScanReg.Columns.Count - 2
                Me.livScanReg.Columns(i).Width = -2
            Next
            Me.livScanReg.Columns(Me.livScanReg.Columns.Count - 1).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' The three base keys are closed before End ends the process.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ClassesRoot.Close()
        CurrentUser.Close()
        LocalMachine.Close()
        End
    End Sub

#End Region

#Region "IDE"

    ''' <summary>
    ''' Every toolbar click is dispatched here by the clicked item's Name; system items and unnamed
    ''' items are ignored.
    ''' </summary>
    Private Sub DotNetBarManager1_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.ItemClick
        Dim baseItem As DevComponents.DotNetBar.BaseItem = CType(sender, DevComponents.DotNetBar.BaseItem)
        If baseItem Is Nothing Or baseItem.Name = "" Or baseItem.SystemItem Then Exit Sub
        Dim strClickItem As String = sender.Name.ToString
        If strClickItem = "BIScan" Then    '开始扫描
            StartScan()
        ElseIf strClickItem = "BISelectAll" Then    '全选
            For Each lviTemp As ListViewItem In livScanReg.Items
                lviTemp.Checked = True
            Next
            ' The check counts are updated after the loop so the button states match the new
            ' selection.
            proListView(livScanReg.Items.Count, livScanReg.CheckedItems.Count)
        ElseIf strClickItem = "BIDeselectAll" Then    '全不选
            For Each lviTemp As ListViewItem In livScanReg.Items
                lviTemp.Checked = False
            Next
            proListView(livScanReg.Items.Count, livScanReg.CheckedItems.Count)
        ElseIf strClickItem = "BIDelete" Then    '全部删除
            StartDelete()
        ElseIf strClickItem = "BIBackupRegistry" Then    '备份注册表
            BackupRegistry()
        ElseIf strClickItem = "BIRestoreRegistry" Then    '恢复注册表
            RestoreRegistry()
        ElseIf strClickItem = "BIOpenRegistry" Then    '打开注册表
            openRegistry()
        ElseIf strClickItem = "BIAddToSkip" Then    '加入安全列表
            Try
                ' The second column holds the subkey path. With no selected row, SelectedItems(0)
                ' throws, and the Catch below shows the message.
                If Not ISRepeat(livScanReg.SelectedItems(0).SubItems(1).Text) Then
                    ' The path is written as a key with an empty value in the RegistrySkipKeys
                    ' section of Config.ini next to the executable.
                    MyClsAccessINI.INIWrite(Application.StartupPath & "\Config.ini", "RegistrySkipKeys", livScanReg.SelectedItems(0).SubItems(1).Text, "")
                    MessageBox.Show("已成功将该键加入安全列表，此键不会被扫描！", "加入安全列表", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("此键已存在于安全列表！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        ElseIf strClickItem = "BIOptions" Then    '程序选项
            Dim frmSettings As New frmOptions
            frmSettings.ShowDialog()
        ElseIf strClickItem = "BIExit" Then    '退出程序
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns True when AddedKey matches an existing key in the RegistrySkipKeys section, ignoring
    ''' case.
    ''' </summary>
    Private Function ISRepeat(ByVal AddedKey As String) As Boolean
        Dim ReadKeys As String = MyClsAccessINI.INIRead(Application.StartupPath & "\Config.ini", "RegistrySkipKeys")
        Dim KeysArray() As String
        ' The section's key names come back as one string separated by Chr(0). The loop stops at
        ' Length - 2, so the last piece after the final separator is never compared.
        KeysArray = ReadKeys.Split(Chr(0))
        For i As Short = 0 To KeysArray.Length - 2
            If KeysArray(i).ToLower = AddedKey.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub StartScan()
        ' The root's state reflects its children through SetCheckedParentNodes, so only a fully
        ' unchecked tree is refused; Indeterminate still scans.
        Dim intTempCheckState As CheckState = TreeList1.Nodes.Item(0).GetValue("Checked")
        If intTempCheckState = CheckState.Unchecked Then
            MessageBox.Show("请在左侧选择至少一个要扫描的项目！", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        For i As Short = 0 To TreeList1.Nodes.Item(0).Nodes.Count - 1
            ' Clearing each category's Tag removes the "Completed" green highlight from a previous
            ' run before the new scan starts.
            TreeList1.Nodes.Item(0).Nodes(i).Tag = ""
            Application.DoEvents()
        Next
        Dim frmScan As New frmScanning()
        ' The scan runs modally; the skip list is cleared once it closes so the next scan starts
        ' from an empty list, and the buttons are recalculated for the new rows.
        frmScan.ShowDialog()
        ScanReg.SkipKeys.Clear()
        proListView(livScanReg.Items.Count, livScanReg.CheckedItems.Count)

    End Sub

    ''' <summary>
    ''' Asks about a backup only in interactive mode when no backup has succeeded this session. If
    ''' no prompt is shown, stgWarning keeps its default value, which is not Yes, so deletion goes
    ''' straight ahead.
    ''' </summary>
    Private Sub StartDelete()
        Dim stgWarning As DialogResult
        If Not SubMain.blnComArg AndAlso Not blnRegBackuped Then
            stgWarning = MessageBox.Show("备份注册表很重要，想现在就备份吗？", "警告", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        End If
        If stgWarning = DialogResult.Yes Then
            BackupRegistry()
            Application.DoEvents()
            ' After a backup attempt that did not set blnRegBackuped, the user must explicitly
            ' answer Yes to go on deleting.
            If (Not blnRegBackuped) AndAlso _
                 MessageBox.Show("没有成功备份注册表，还想继续删除这些注册表项目吗？", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        End If
        DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "正在删除，请稍等..."
        Application.DoEvents()
        DelListViewItem(livScanReg)
        DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "所选项目已删除完毕！"
        proListView(livScanReg.Items.Count, livScanReg.CheckedItems.Count)
    End Sub

    Private Sub openRegistry()
        Try
            ' The first column holds the hive name and the second the subkey path, so they join
            ' into a full key path; the third column is passed as the value name. Any failure,
            ' including no selected row, is ignored.
            RegistryJump.RegEditJump(livScanReg.SelectedItems(0).Text & "\" & livScanReg.SelectedItems(0).SubItems(1).Text, livScanReg.SelectedItems(0).SubItems(2).Text)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "删除项目"

    ''' <summary>
    ''' Deletes every checked row's registry key or value, removes each row that succeeded and
    ''' reports progress. The form is disabled for the whole run.
    ''' </summary>
    Public Sub DelListViewItem(ByVal ListViewName As ListView)
        Dim intI As Integer
        Dim lvicc As ListView.CheckedListViewItemCollection
        lvicc = ListViewName.CheckedItems
        ' The total is captured before the loop; it is the denominator for UpdateProgress even
        ' while rows are being removed.
        Dim intCount As Integer = lvicc.Count
        Dim regkLoop As RegistryKey
        Dim strRegKey As String
        Dim strType As String
        Enabled = False
        objPD = New ProgressDialog
        With objPD
            .ProgressAnimation = ProgressDialog.StandardProgressAnimations.actionFolderContent
            ' The call to DoEvents below lets the dialog paint before the first deletion.
            .Show(0, "删除注册表项目", My.Application.Info.ProductName & "正在删除项目...")
        End With

        Application.DoEvents()

        For Each lviLoopTemp As ListViewItem In lvicc
            strRegKey = lviLoopTemp.Text
            Dim strNode As String = lviLoopTemp.SubItems(1).Text
            Dim strKeyNameOrKeyValue As String = lviLoopTemp.SubItems(2).Text
            ' Column 5 holds the row type: "key" deletes the whole subkey tree, and any other text
            ' deletes the single value named in column 2.
            strType = lviLoopTemp.SubItems(5).Text
            ' A True result ends the loop at once; rows already deleted are gone and the rest stay
            ' checked.
            If objPD.UpdateProgress(intI, intCount, "正在删除 " & strRegKey & "\" & strNode & "\" & strKeyNameOrKeyValue) Then
                objPD.Dispose()
                Enabled = True
                Exit Sub
            End If
            regkLoop = Nothing

            ' Only these four hive names are mapped; any other text leaves regkLoop Nothing.
            Select Case strRegKey
                Case "HKEY_CLASSES_ROOT"
                    regkLoop = ClassesRoot
                Case "HKEY_CURRENT_USER"
                    regkLoop = CurrentUser
                Case "HKEY_LOCAL_MACHINE"
                    regkLoop = LocalMachine
                Case "HKEY_USERS"
                    regkLoop = Users
            End Select
            Try
                If strType = "key" Then
                    regkLoop.DeleteSubKeyTree(strNode)
                    lviLoopTemp.Remove()
                    ' Exit Try skips the value-deletion path once a key row has been deleted and
                    ' removed.
                    Exit Try
                End If
                ' Passing False means a value that is already gone raises no error. Any exception
                ' here, including a hive outside the four cases leaving regkLoop Nothing, is
                ' caught before the row is removed, so a row that could not be deleted stays.
                regkLoop.OpenSubKey(strNode, True).DeleteValue(strKeyNameOrKeyValue, False)
                lviLoopTemp.Remove()
            Catch
            End Try
            ' intI counts every processed row, failed ones included, so the progress reaches
            ' intCount at the end.
            intI += 1
            Application.DoEvents()
        Next

        objPD.Dispose()
        
        Application.DoEvents()

        ' Activate returns focus to the main window after the progress dialog closes.
        Me.Activate()

        Enabled = True

    End Sub

#End Region

#Region "备份注册表"
    ''' <summary>
    ''' Exports the whole registry with "regedit /e" to a .reg file the user picks. The default name
    ''' uses today's date (for example BackupRegistry(20240105).reg), and the dialog starts in the
    ''' last backup folder.
    ''' </summary>
    Private Sub BackupRegistry()
        With sfdBackupReg
            .FileName = "BackupRegistry(" & Format(Now(), "yyyyMMdd") & ")"
            .AddExtension = True
            .DefaultExt = "reg"
            .Filter = "注册表文件(*.reg)|*.reg"
            .InitialDirectory = BackupRegistryDirectory
            .OverwritePrompt = True
            .Title = "备份注册表"
            If .ShowDialog() = DialogResult.OK Then
                Dim strFilePath As String = .FileName
                ' The chosen folder is saved before the export so the next backup or restore
                ' dialog opens there.
                BackupRegistryDirectory = IO.Path.GetDirectoryName(strFilePath)
                .Dispose()
                DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "正在备份注册表，请稍等..."
                Application.DoEvents()
                Cursor = Cursors.WaitCursor
                Try
                    ' With Wait set to True and a timeout of -1, Shell blocks until regedit exits.
                    ' After that the code still sleeps 5 seconds before checking the file.
                    Shell("regedit /e """ & strFilePath & """", AppWinStyle.NormalFocus, True, -1)
                    Threading.Thread.Sleep(5000)
                    Dim fileReg As New IO.FileInfo(strFilePath)
                    ' Success means the file exists and is over 30 MB. For example, 31,457,280
                    ' bytes gives 31457280 / 1024 / 1024 = 30, which is not greater than 30, so
                    ' that file counts as a failure.
                    If fileReg.Exists AndAlso (fileReg.Length / 1024 / 1024) > 30 Then
                        blnRegBackuped = True
                        DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "注册表备份完成！"
                        Dim stgIfOpenDir As DialogResult = MessageBox.Show("注册表备份完成，是否查看备份文件？", "完成", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If stgIfOpenDir = DialogResult.Yes Then
                            ' Opens Explorer with the backup file selected.
                            Process.Start("explorer", "/e, /select, " & strFilePath)
                        End If
                    Else
                        MessageBox.Show("备份注册表失败！", "完成", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Catch ex As Exception
                    DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "备份注册表失败！"
                    MessageBox.Show(ex.Message)
                End Try
                Cursor = Cursors.Default
            End If
        End With
    End Sub
#End Region

#Region "恢复注册表"
    ''' <summary>
    ''' Imports the chosen .reg file silently with "regedit.exe /s" and waits for regedit to exit.
    ''' Success is reported whenever Shell itself does not throw, since regedit's own result is not
    ''' checked.
    ''' </summary>
    Private Sub RestoreRegistry()
        With ofdResRegistry
            .Filter = "注册表文件(*.reg)|*.reg"
            .Title = "恢复注册表"
            .InitialDirectory = BackupRegistryDirectory
            If .ShowDialog() = DialogResult.OK Then
                Dim strFilePath As String = .FileName
                .Dispose()
                DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "正在恢复注册表,请稍等..."
                Application.DoEvents()
                Cursor = Cursors.WaitCursor
                Try
                    Shell("regedit.exe /s """ & strFilePath & """", AppWinStyle.NormalFocus, True, -1)
                    MessageBox.Show("注册表已恢复！", "完成", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DotNetBarManager1.Bars("statusBar1").Items("LIStatus").Text = "注册表已恢复！"
                Catch
                    MessageBox.Show("未能恢复注册表！", "失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                Cursor = Cursors.Default
            End If
        End With
    End Sub
#End Region

#Region "记忆上次备份位置"
    ''' <summary>
    ''' Stored as a string value under HKEY_CURRENT_USER\Software\&lt;company&gt;\&lt;product&gt;.
    ''' The getter returns an empty string if the key is missing, because the Nothing from
    ''' OpenSubKey throws and is caught. The setter creates the key if needed and ignores errors.
    ''' </summary>
    Private Property BackupRegistryDirectory() As String

        Get
            Try
                Return CStr(CurrentUser.OpenSubKey("Software\" & SoftwareInfo.CompanyName & "\" & SoftwareInfo.ProductName).GetValue("BackupRegistryDirectory", ""))
            Catch ex As Exception
            End Try
            Return ""
        End Get

        Set(ByVal value As String)
            Try
                CurrentUser.CreateSubKey("Software\" & SoftwareInfo.CompanyName & "\" & SoftwareInfo.ProductName).SetValue("BackupRegistryDirectory", value)
            Catch ex As Exception
            End Try
        End Set

    End Property
#End Region

#Region "ListView排列"

    Private Sub livScanReg_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles livScanReg.ColumnClick
        ' Sorting is handed to clsListViewItemSorter with the clicked column.
        clsListViewItemSorter.sortListView(livScanReg, e)
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so CheckedItems.Count is still the old count
    ''' and is adjusted by one. For example, 5 checked rows and one being unchecked gives 4.
    ''' </summary>
    Private Sub livScanReg_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles livScanReg.ItemCheck
        If e.CurrentValue = CheckState.Checked Then
            proListView(livScanReg.Items.Count, livScanReg.CheckedItems.Count - 1)
        Else
            proListView(livScanReg.Items.Count, livScanReg.CheckedItems.Count + 1)
        End If
    End Sub

    ''' <summary>
    ''' Open Registry is enabled for any selected row, but Add to Skip only for HKEY_CURRENT_USER,
    ''' HKEY_LOCAL_MACHINE or HKEY_USERS rows, never HKEY_CLASSES_ROOT.
    ''' </summary>
    Private Sub livScanReg_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles livScanReg.SelectedIndexChanged
        Try
            If livScanReg.SelectedItems.Count > 0 Then
                DotNetBarManager1.GetItem("BIOpenRegistry").Enabled = True
                If livScanReg.SelectedItems(0).Text = "HKEY_CURRENT_USER" Or _
                    livScanReg.SelectedItems(0).Text = "HKEY_LOCAL_MACHINE" Or _
                     livScanReg.SelectedItems(0).Text = "HKEY_USERS" Then DotNetBarManager1.GetItem("BIAddToSkip").Enabled = True
            Else
                DotNetBarManager1.GetItem("BIOpenRegistry").Enabled = False
                DotNetBarManager1.GetItem("BIAddToSkip").Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deselecting on focus loss raises SelectedIndexChanged with no selection, which disables the
    ''' Open Registry and Add to Skip buttons again.
    ''' </summary>
    Private Sub livScanReg_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles livScanReg.LostFocus
        If livScanReg.SelectedItems.Count > 0 Then
            livScanReg.SelectedItems(0).Selected = False
        End If
    End Sub

    Private Sub livScanReg_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles livScanReg.DoubleClick
        openRegistry()
    End Sub

    ''' <summary>
    ''' Sets the three bulk buttons from the row and check counts. With no rows all are off. With
    ''' none checked only Select All is on. With all checked only Deselect All and Delete are on.
    ''' Any other count turns all three on.
    ''' </summary>
    Private Sub proListView(ByVal itemCounts As Integer, ByVal checkedItemCounts As Integer)
        If itemCounts = 0 Then
            DotNetBarManager1.GetItem("BISelectAll").Enabled = False
            DotNetBarManager1.GetItem("BIDeselectAll").Enabled = False
            DotNetBarManager1.GetItem("BIDelete").Enabled = False
        Else
            If checkedItemCounts = 0 Then
                DotNetBarManager1.GetItem("BISelectAll").Enabled = True
                DotNetBarManager1.GetItem("BIDeselectAll").Enabled = False
                DotNetBarManager1.GetItem("BIDelete").Enabled = False
            ElseIf itemCounts = checkedItemCounts Then
                DotNetBarManager1.GetItem("BISelectAll").Enabled = False
                DotNetBarManager1.GetItem("BIDeselectAll").Enabled = True
                DotNetBarManager1.GetItem("BIDelete").Enabled = True
            ElseIf 0 < checkedItemCounts < itemCounts Then
                DotNetBarManager1.GetItem("BISelectAll").Enabled = True
                DotNetBarManager1.GetItem("BIDeselectAll").Enabled = True
                DotNetBarManager1.GetItem("BIDelete").Enabled = True
            End If
        End If

    End Sub
#End Region
    '选项树///////////////////////////////////////////////////////////////////////////////
#Region "选项树"
    '树视图国旗修改
    Private Sub treeList1_GetStateImage(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetStateImageEventArgs) Handles TreeList1.GetStateImage
        ' State image 0, 1 and 2 mean unchecked, checked and indeterminate, matching the
        ' ilTreeList images used as check boxes.
        Dim state As CheckState = e.Node.GetValue("Checked")
        If state = CheckState.Unchecked Then
            e.NodeImageIndex = 0
        ElseIf state = CheckState.Checked Then
            e.NodeImageIndex = 1
        Else
            e.NodeImageIndex = 2
        End If
    End Sub
    ''' <summary>
    ''' Only a left click on the state image toggles a node; clicks on text or row select it without
    ''' changing its check.
    ''' </summary>
    Private Sub treeList1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeList1.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim hi As DevExpress.XtraTreeList.TreeListHitInfo = TreeList1.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))
            If hi.HitInfoType = DevExpress.XtraTreeList.HitInfoType.StateImage Then
                SetCheckedNode(hi.Node)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Indeterminate and Unchecked both become Checked, and Checked becomes Unchecked. The change
    ''' then goes down to every descendant and up through every ancestor inside one
    ''' BeginUpdate/EndUpdate so the tree repaints once.
    ''' </summary>
    Private Sub SetCheckedNode(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim state As CheckState = node.GetValue("Checked")
        If state = CheckState.Indeterminate Or state = CheckState.Unchecked Then
            state = CheckState.Checked
        Else
            state = CheckState.Unchecked
        End If
        TreeList1.BeginUpdate()
        node("Checked") = state

        SetCheckedChildNodes(node, state)
        SetCheckedParentNodes(node, state)
        TreeList1.EndUpdate()
    End Sub
    ''' <summary>
    ''' Recursively gives every descendant the same state as the clicked node.
    ''' </summary>
    Private Sub SetCheckedChildNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        Dim i As Integer = 0
        Do While i < node.Nodes.Count
            node.Nodes(i)("Checked") = check
            SetCheckedChildNodes(node.Nodes(i), check)
            i += 1
        Loop
    End Sub
    ''' <summary>
    ''' The parent becomes the clicked state if all its children share it, and Indeterminate
    ''' otherwise. For example, checking one category while another stays unchecked makes the root
    ''' Indeterminate. The recursion keeps passing the original state up, not the parent's new one.
    ''' </summary>
    Private Sub SetCheckedParentNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        If Not (node.ParentNode Is Nothing) Then
            Dim b As Boolean = False
            Dim i As Integer = 0
            Do While i < node.ParentNode.Nodes.Count
                If Not check.Equals(node.ParentNode.Nodes(i)("Checked")) Then
                    b = Not b
                    Exit Do
                End If
                i += 1
            Loop
            node.ParentNode("Checked") = IIf(b, CheckState.Indeterminate, check)
            SetCheckedParentNodes(node.ParentNode, check)
        End If
    End Sub

    Public Sub TreeList1_NodeCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs) Handles TreeList1.NodeCellStyle
        ' The focused node is left alone so its selection colour shows. Other nodes are green when
        ' their Tag is "Completed" and white otherwise.
        If e.Node Is Me.TreeList1.FocusedNode Then
            Return
        End If
        If e.Node.Tag = "Completed" Then
            e.Appearance.BackColor = Color.LightGreen
        Else
            e.Appearance.BackColor = Color.White
        End If

    End Sub
#End Region

End Class
