Imports System.IO
Imports System.Environment
Imports Microsoft.Win32
Imports Microsoft.Win32.Registry
Imports PCL

''' <summary>
''' What each scan category finds. Categories are numbered as the children of the tree's root in
''' frmMain_Load; each finding is one checked row of livScanReg.
''' </summary>
Module ScanReg
    ''' <summary>
    ''' Subkey paths for which AddRow adds no row. frmScanning fills the list from Config.ini before
    ''' each scan.
    ''' </summary>
    Public SkipKeys As New List(Of String)

    ''' <summary>
    ''' Explanation shown on each row, indexed by intCategory. The order of these eighteen entries
    ''' has to match the Case numbers 0 to 17 of ScanCategory.
    ''' </summary>
    Private ReadOnly strExplains() As String = {"文件关联指向的文件不存在", "ActiveX/COM组件的文件不存在", "启动项指向的程序不存在",
        "扩展名关联的文件类型不存在", "软件项目指向的文件夹不存在", "反安装信息指向的程序不存在", "共享DLL文件不存在",
        "AppPath指向的程序不存在", "[程序]菜单中的文件夹不存在", "帮助文件不存在", "解码器驱动文件不存在",
        "本地连接对应的网卡不存在", "字体文件不存在", "声音文件不存在", "冗余的国家和地区", "冗余的时区",
        "冗余的窗口配色方案", "冗余的鼠标外观方案"}
    Private Const strWindows As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\"
    Private Const strWindowsNT As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\"
    ''' <summary>
    ''' The same class key name is used under Control\Class and under Control\Network, so case 11
    ''' can match adapters to connections.
    ''' </summary>
    Private Const strNetClass As String = "{4D36E972-E325-11CE-BFC1-08002BE10318}"
    ''' <summary>
    ''' ScanCategory sets this and intCategory before any other call. OpenKey and AddRow read both,
    ''' so those helpers only work while a scan runs through ScanCategory.
    ''' </summary>
    Private objScanning As frmScanning
    Private intCategory As Integer

    ''' <summary>
    ''' The keys of Config.ini's safe list, read as ISRepeat reads them: the element after the last
    ''' Chr(0) is empty.
    ''' </summary>
    Public Function ReadSkipKeys() As String()
        ' INIRead ends every key with Chr(0). For example, "a" & Chr(0) & "b" & Chr(0) splits into
        ' {"a", "b", ""}, and Take drops the last element. An empty section splits into {""}, and
        ' Take(0) gives an empty array.
        Dim strKeys() As String = MyClsAccessINI.INIRead(Application.StartupPath & "\Config.ini", "RegistrySkipKeys").Split(Chr(0))
        Return strKeys.Take(strKeys.Length - 1).ToArray
    End Function

    ''' <summary>
    ''' Each finding goes through AddRow, which labels it with the category set here. After a stop
    ''' request, OpenKey returns Nothing, so the loops below see no subkeys or values and finish at
    ''' once.
    ''' </summary>
    Public Sub ScanCategory(ByVal index As Integer, ByVal frmScan As frmScanning)
        objScanning = frmScan
        intCategory = index
        Select Case index
            Case 0 '文件类型及关联
                For Each strType As String In SubKeyNames(ClassesRoot, "")
                    ' Names starting with "." are extensions, which case 3 checks. CLSID is
                    ' checked by case 1.
                    If strType.StartsWith(".") OrElse strType.ToUpper = "CLSID" Then Continue For
                    For Each strVerb As String In SubKeyNames(ClassesRoot, strType & "\shell")
                        ' Each verb's command is judged by the default value of its command key.
                        CheckDefault(ClassesRoot, strType & "\shell\" & strVerb & "\command", "key")
                    Next
                    CheckDefault(ClassesRoot, strType & "\DefaultIcon", "key")
                Next
            Case 1 'ActiveX和COM
                For Each strCLSID As String In SubKeyNames(ClassesRoot, "CLSID")
                    ' Exit For below gives at most one row per CLSID, even when both server
                    ' entries are invalid.
                    For Each strServer As String In {"\InprocServer32", "\LocalServer32"}
                        Dim strData As String = ValueText(ClassesRoot, "CLSID\" & strCLSID & strServer, "")
                        If FileDirInvalid(strData) Then
                            AddRow(ClassesRoot, "CLSID\" & strCLSID, "", strData, "key")
                            Exit For
                        End If
                    Next
                Next
            Case 2 '启动项
                For Each hive As RegistryKey In {LocalMachine, CurrentUser}
                    ' The data of each Run or RunOnce value is the command line that is tested.
                    CheckValues(hive, "Software\Microsoft\Windows\CurrentVersion\Run", Function(name, data) FileDirInvalid(data))
                    CheckValues(hive, "Software\Microsoft\Windows\CurrentVersion\RunOnce", Function(name, data) FileDirInvalid(data))
                Next
            Case 3 '扩展名
                For Each strExt As String In SubKeyNames(ClassesRoot, "")
                    If Not strExt.StartsWith(".") Then Continue For
                    Dim strType As String = ValueText(ClassesRoot, strExt, "")
                    ' For example, ".abc" whose default is "abcfile", with no "abcfile" key under
                    ' ClassesRoot, gives a value row. An extension with an empty default is
                    ' skipped.
                    If strType <> "" AndAlso OpenKey(ClassesRoot, strType) Is Nothing Then AddRow(ClassesRoot, strExt, "", strType, "value")
                Next
            Case 4 '软件项目
                For Each hive As RegistryKey In {CurrentUser, LocalMachine}
                    Dim strSoftware As String = If(hive Is CurrentUser, "Software", "SOFTWARE")
                    For Each strVendor As String In SubKeyNames(hive, strSoftware)
                        ' Only the direct subkeys of each vendor key are checked. For example,
                        ' Software\Vendor\Product with an invalid InstallDir gives a row for
                        ' Software\Vendor\Product.
                        CheckSubKeys(hive, strSoftware & "\" & strVendor, "InstallDir", "InstallPath", "InstallLocation", "Path")
                    Next
                Next
            Case 5 '反安装信息
                CheckSubKeys(LocalMachine, strWindows & "Uninstall", "UninstallString", "InstallLocation")
            Case 6 '共享DLL
                ' SharedDLLs keeps the file path in the value name, so the rule tests the name
                ' rather than the data.
                CheckValues(LocalMachine, strWindows & "SharedDLLs", Function(name, data) FileDirInvalid(name))
            Case 7 'AppPath
                ' "" selects each App Paths subkey's default value, which holds the program path.
                CheckSubKeys(LocalMachine, strWindows & "App Paths", "")
            Case 8 '[程序]菜单
                Dim strPrograms As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\MenuOrder\Start Menu2\Programs"
                For Each strFolder As String In SubKeyNames(CurrentUser, strPrograms)
                    ' A folder is reported only when it is missing from both the per-user and the
                    ' all-users Programs folder.
                    If Not Directory.Exists(Path.Combine(GetFolderPath(SpecialFolder.Programs), strFolder)) AndAlso
                        Not Directory.Exists(Path.Combine(GetFolderPath(SpecialFolder.CommonPrograms), strFolder)) Then
                        AddRow(CurrentUser, strPrograms & "\" & strFolder, "", "", "key")
                    End If
                Next
            Case 9 '帮助信息
                ' Here the value name is the file and the data its folder. For example, name
                ' "x.hlp" with data "C:\Help" tests "C:\Help\x.hlp".
                CheckValues(LocalMachine, "SOFTWARE\Microsoft\Windows\Help", Function(name, data) FileDirInvalid(data & "\" & name))
                CheckValues(LocalMachine, "SOFTWARE\Microsoft\Windows\HTML Help", Function(name, data) FileDirInvalid(data & "\" & name))
            Case 10 '解码器驱动
                ' Data with a drive is tested as a full path. Other non-empty data goes to
                ' FullPathEnvironmentVariablesExist. Empty data is never reported.
                CheckValues(LocalMachine, strWindowsNT & "Drivers32", Function(name, data) If(data.Contains(":\"), FileDirInvalid(data), data <> "" AndAlso Not FullPathEnvironmentVariablesExist(data)))
            Case 11 '本地连接名称
                Dim lstAdapters As New List(Of String)
                For Each strAdapter As String In SubKeyNames(LocalMachine, "SYSTEM\CurrentControlSet\Control\Class\" & strNetClass)
                    ' Lower-cased so that the Contains test in the next loop ignores case.
                    lstAdapters.Add(ValueText(LocalMachine, "SYSTEM\CurrentControlSet\Control\Class\" & strNetClass & "\" & strAdapter, "NetCfgInstanceId").ToLower)
                Next
                Dim strNetwork As String = "SYSTEM\CurrentControlSet\Control\Network\" & strNetClass
                For Each strGuid As String In SubKeyNames(LocalMachine, strNetwork)
                    ' Only subkeys that have a Connection subkey are treated as connections.
                    ' Others are never reported.
                    If OpenKey(LocalMachine, strNetwork & "\" & strGuid & "\Connection") IsNot Nothing AndAlso Not lstAdapters.Contains(strGuid.ToLower) Then
                        AddRow(LocalMachine, strNetwork & "\" & strGuid, "", "", "key")
                    End If
                Next
            Case 12 '字体
                ' Data without a drive is a file name, looked up in the Fonts folder.
                CheckValues(LocalMachine, strWindowsNT & "Fonts", Function(name, data) If(data.Contains(":\"), FileDirInvalid(data), Not File.Exists(Path.Combine(GetFolderPath(SpecialFolder.Fonts), data))))
            Case 13 '声音
                For Each strApp As String In SubKeyNames(CurrentUser, "AppEvents\Schemes\Apps")
                    For Each strEvent As String In SubKeyNames(CurrentUser, "AppEvents\Schemes\Apps\" & strApp)
                        ' The default value of each event's .Current key is the sound file that is
                        ' tested.
                        CheckDefault(CurrentUser, "AppEvents\Schemes\Apps\" & strApp & "\" & strEvent & "\.Current", "value")
                    Next
                Next
            Case 14 '国家和地区列表
                ' The current user's iCountry is the country kept. Every other subkey is reported.
                CheckRedundantSubKeys(LocalMachine, strWindows & "Telephony\Country List", ValueText(CurrentUser, "Control Panel\International", "iCountry"))
            Case 15 '多国时区
                CheckRedundantSubKeys(LocalMachine, strWindowsNT & "Time Zones", ValueText(LocalMachine, "SYSTEM\CurrentControlSet\Control\TimeZoneInformation", "TimeZoneKeyName"))
            Case 16 '窗口配色方案
                Dim strCurrent As String = ValueText(CurrentUser, "Control Panel\Appearance", "Current")
                ' Without a current scheme nothing is reported. The name comparison is exact and
                ' case-sensitive.
                CheckValues(CurrentUser, "Control Panel\Appearance\Schemes", Function(name, data) strCurrent <> "" AndAlso name <> strCurrent)
            Case 17 '鼠标外观方案
                Dim strCurrent As String = ValueText(CurrentUser, "Control Panel\Cursors", "")
                ' The current scheme comes from HKCU but is compared with HKLM value names,
                ' exactly and case-sensitively.
                CheckValues(LocalMachine, "SYSTEM\CurrentControlSet\Control\Cursors\Schemes", Function(name, data) strCurrent <> "" AndAlso name <> strCurrent)
        End Select
    End Sub

    ''' <summary>
    ''' Opens the key read-only and shows it as being read. Nothing when it is missing, cannot be
    ''' opened, or the scan was stopped.
    ''' </summary>
    Private Function OpenKey(ByVal hive As RegistryKey, ByVal strPath As String) As RegistryKey
        ' The stop test comes first. ShowReading calls Application.DoEvents, which is what lets
        ' frmScanning's btnStop_Click run during a scan.
        If objScanning.blnStop Then Return Nothing
        objScanning.ShowReading(hive.Name & "\" & strPath)
        Try
            ' An empty path stands for the hive root itself, as cases 0 and 3 use it.
            If strPath = "" Then Return hive
            Return hive.OpenSubKey(strPath)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function SubKeyNames(ByVal hive As RegistryKey, ByVal strPath As String) As String()
        Try
            ' When OpenKey gives Nothing, this line throws and the catch returns no names. A
            ' missing key, a stop request or a read failure all look the same to callers.
            Return OpenKey(hive, strPath).GetSubKeyNames
        Catch ex As Exception
            Return New String() {}
        End Try
    End Function

    ''' <summary>The key's values as text by name; none when the key cannot be read.</summary>
    Private Function ValueTexts(ByVal hive As RegistryKey, ByVal strPath As String) As Dictionary(Of String, String)
        ' Ignoring case lets lookups such as "InstallDir" match however the value is spelled. The
        ' default value has the name "".
        Dim dicValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Try
            Dim key As RegistryKey = OpenKey(hive, strPath)
            For Each strName As String In key.GetValueNames
                ' Environment references such as %SystemRoot% are kept unexpanded for the rules.
                Dim objValue As Object = key.GetValue(strName, "", RegistryValueOptions.DoNotExpandEnvironmentNames)
                ' Binary data becomes hex pairs (bytes {1, 171} give "01-AB"). A multi-string is
                ' joined with spaces. Anything else goes through CStr, so a DWORD becomes its
                ' decimal text.
                dicValues(strName) = If(TypeOf objValue Is Byte(), BitConverter.ToString(CType(objValue, Byte())), If(TypeOf objValue Is String(), Join(CType(objValue, String()), " "), CStr(objValue)))
            Next
        Catch ex As Exception
        End Try
        ' Values read before a failure are kept in the result.
        Return dicValues
    End Function

    Private Function ValueText(ByVal hive As RegistryKey, ByVal strPath As String, ByVal strName As String) As String
        Dim strData As String = ""
        ' On a miss, TryGetValue sets strData to Nothing, which VB's = and <> treat like "".
        ValueTexts(hive, strPath).TryGetValue(strName, strData)
        Return strData
    End Function

    Private Sub AddRow(ByVal hive As RegistryKey, ByVal strSubKey As String, ByVal strName As String, ByVal strData As String, ByVal strType As String)
        ' Only the subkey path is compared, ignoring case; the hive is not. A skipped path also
        ' suppresses every value row under that key.
        If SkipKeys.Exists(Function(k) k.ToLower = strSubKey.ToLower) Then Exit Sub
        ' Columns are hive, subkey, value name, data, explanation and row type ("key" or "value"),
        ' with image 0.
        Dim lvi As New ListViewItem(New String() {hive.Name, strSubKey, strName, strData, strExplains(intCategory), strType}, 0)
        lvi.Checked = True
        frmScanning.objFrmMain.livScanReg.Items.Add(lvi)
    End Sub

    ''' <summary>A value row for each value of the key that the rule finds.</summary>
    Private Sub CheckValues(ByVal hive As RegistryKey, ByVal strPath As String, ByVal rule As Func(Of String, String, Boolean))
        For Each kv As KeyValuePair(Of String, String) In ValueTexts(hive, strPath)
            ' The row's subkey is the scanned key itself; its name and data are the failing
            ' value's.
            If rule(kv.Key, kv.Value) Then AddRow(hive, strPath, kv.Key, kv.Value, "value")
        Next
    End Sub

    ''' <summary>A row for the key when its default value is invalid.</summary>
    Private Sub CheckDefault(ByVal hive As RegistryKey, ByVal strPath As String, ByVal strType As String)
        Dim strData As String = ValueText(hive, strPath, "")
        If FileDirInvalid(strData) Then AddRow(hive, strPath, "", strData, strType)
    End Sub

    ''' <summary>A key row for each subkey with one of the named values invalid.</summary>
    Private Sub CheckSubKeys(ByVal hive As RegistryKey, ByVal strPath As String, ByVal ParamArray strNames() As String)
        For Each strSubKey As String In SubKeyNames(hive, strPath)
            For Each kv As KeyValuePair(Of String, String) In ValueTexts(hive, strPath & "\" & strSubKey)
                ' Exit For limits each subkey to one row: the first named value, in dictionary
                ' order, that fails.
                If Array.Exists(strNames, Function(n) n.ToLower = kv.Key.ToLower) AndAlso FileDirInvalid(kv.Value) Then
                    AddRow(hive, strPath & "\" & strSubKey, kv.Key, kv.Value, "key")
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>A key row for each subkey other than the current one; none when no current one is set.</summary>
    Private Sub CheckRedundantSubKeys(ByVal hive As RegistryKey, ByVal strPath As String, ByVal strCurrent As String)
        ' An empty current name means none is set, and without this every subkey would be
        ' reported.
        If strCurrent = "" Then Exit Sub
        For Each strSubKey As String In SubKeyNames(hive, strPath)
            If strSubKey.ToLower <> strCurrent.ToLower Then AddRow(hive, strPath & "\" & strSubKey, "", "", "key")
        Next
    End Sub
End Module
