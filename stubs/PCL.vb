' Stand-in for PCL, the maker's own library, which is not to be had. Only the members that src/
' uses, written from what src/ expects of them. The trial check never finds a licence.
Imports System.Reflection
Imports Microsoft.Win32

Namespace Global.PCL

    ''' <summary>Company and product from the program's assembly attributes.</summary>
    Public Class SoftwareInfo
        Public Shared ReadOnly Property CompanyName As String
            Get
                Return CType(Assembly.GetExecutingAssembly.GetCustomAttribute(GetType(AssemblyCompanyAttribute)), AssemblyCompanyAttribute).Company
            End Get
        End Property

        Public Shared ReadOnly Property ProductName As String
            Get
                Return CType(Assembly.GetExecutingAssembly.GetCustomAttribute(GetType(AssemblyProductAttribute)), AssemblyProductAttribute).Product
            End Get
        End Property

        ' HKCU\Software\<company>\<product>, created when missing.
        Friend Shared Function SettingsKey() As RegistryKey
            Return Registry.CurrentUser.CreateSubKey("Software\" & CompanyName & "\" & ProductName)
        End Function
    End Class

    Public Class DetectWindowsVersion
        ''' <summary>Windows XP (5.1) or later, or the Unix host that Mono runs on.</summary>
        Public Shared Function WindowsVersionOK() As Boolean
            Dim os As OperatingSystem = Environment.OSVersion
            Return os.Platform = PlatformID.Unix OrElse (os.Platform = PlatformID.Win32NT AndAlso os.Version >= New Version(5, 1))
        End Function
    End Class

    Public Class InstanceRunning
        ''' <summary>True when another process of this program runs.</summary>
        Public Shared Function prevInstance() As Boolean
            Dim current As Process = Process.GetCurrentProcess
            Dim strExe As String = IO.Path.GetFileName(Assembly.GetExecutingAssembly.Location)
            For Each p As Process In Process.GetProcesses
                If p.Id = current.Id Then Continue For
                If p.ProcessName = current.ProcessName Then Return True
                ' Under Mono another program's process is named mono; its command line names the assembly.
                Try
                    If p.ProcessName.StartsWith("mono") AndAlso Array.Exists(IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(Chr(0)), Function(a) IO.Path.GetFileName(a) = strExe) Then Return True
                Catch ex As Exception
                End Try
            Next
            Return False
        End Function
    End Class

    Public Class MyClsDetermineRegister
        Private Const TrialDays As Integer = 30

        ''' <summary>
        ''' No licence is ever found: counts a 30-day trial from the first start, kept under the
        ''' program's settings key, and answers the days left, or "已过期" when they are gone.
        ''' </summary>
        Public Shared Function DetermineRegistered(ByVal registerCode As String) As String
            Using key As RegistryKey = SoftwareInfo.SettingsKey()
                Dim firstStart As Date
                If Not Date.TryParseExact(CStr(key.GetValue("FirstStart", "")), "yyyy-MM-dd", Nothing, Globalization.DateTimeStyles.None, firstStart) Then
                    firstStart = Today
                    key.SetValue("FirstStart", firstStart.ToString("yyyy-MM-dd"))
                End If
                Dim daysLeft As Integer = TrialDays - CInt((Today - firstStart).TotalDays)
                If daysLeft <= 0 Then Return "已过期"
                Return CStr(daysLeft)
            End Using
        End Function
    End Class

    Public Class DeterminePassword
        ''' <summary>True when no start password is stored; otherwise asks for it and compares.</summary>
        Public Shared Function DeterminePWD() As Boolean
            Using key As RegistryKey = SoftwareInfo.SettingsKey()
                Dim strPassword As String = CStr(key.GetValue("Password", ""))
                If strPassword = "" Then Return True
                Return InputBox("请输入启动密码：", SoftwareInfo.ProductName) = strPassword
            End Using
        End Function
    End Class

    Public Class RegistryJump
        ''' <summary>Records the key as regedit's LastKey and starts regedit.</summary>
        Public Shared Sub RegEditJump(ByVal keyPath As String, ByVal valueName As String)
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Applets\Regedit")
                key.SetValue("LastKey", keyPath)
                ' Written out now, so that the regedit process reads it.
                key.Flush()
            End Using
            Process.Start("regedit")
        End Sub
    End Class

    ''' <summary>An INI file: [section] lines followed by key=value lines.</summary>
    Public Class MyClsAccessINI
        ''' <summary>Sets the key's value; a value of Nothing deletes the key.</summary>
        Public Shared Sub INIWrite(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As String)
            Dim lines As New List(Of String)
            If IO.File.Exists(fileName) Then lines.AddRange(IO.File.ReadAllLines(fileName))
            Dim intSection As Integer = lines.FindIndex(Function(l) l.Trim.ToLower = "[" & section.ToLower & "]")
            If intSection < 0 Then
                If value Is Nothing Then Exit Sub
                lines.Add("[" & section & "]")
                intSection = lines.Count - 1
            End If
            Dim intEnd As Integer = lines.FindIndex(intSection + 1, Function(l) l.Trim.StartsWith("["))
            If intEnd < 0 Then intEnd = lines.Count
            Dim intKey As Integer = lines.FindIndex(intSection + 1, intEnd - intSection - 1, Function(l) KeyOf(l) = key.ToLower)
            If intKey >= 0 Then lines.RemoveAt(intKey) Else intKey = intEnd
            If value IsNot Nothing Then lines.Insert(intKey, key & "=" & value)
            IO.File.WriteAllLines(fileName, lines)
        End Sub

        ''' <summary>The key names of the section, each followed by Chr(0).</summary>
        Public Shared Function INIRead(ByVal fileName As String, ByVal section As String) As String
            Dim strKeys As String = ""
            Dim blnInSection As Boolean
            If Not IO.File.Exists(fileName) Then Return ""
            For Each l As String In IO.File.ReadAllLines(fileName)
                If l.Trim.StartsWith("[") Then
                    blnInSection = l.Trim.ToLower = "[" & section.ToLower & "]"
                ElseIf blnInSection AndAlso KeyOf(l) <> "" Then
                    strKeys &= l.Split("="c)(0).Trim & Chr(0)
                End If
            Next
            Return strKeys
        End Function

        Private Shared Function KeyOf(ByVal line As String) As String
            If Not line.Contains("=") Then Return ""
            Return line.Split("="c)(0).Trim.ToLower
        End Function
    End Class

    ''' <summary>Sorts a ListView by the clicked column; a second click on it reverses the order.</summary>
    Public Class clsListViewItemSorter
        Implements IComparer
        Private ReadOnly intColumn As Integer
        Private ReadOnly sortOrder As SortOrder

        Private Sub New(ByVal column As Integer, ByVal order As SortOrder)
            intColumn = column
            sortOrder = order
        End Sub

        Public Shared Sub sortListView(ByVal lv As ListView, ByVal e As ColumnClickEventArgs)
            Dim last As clsListViewItemSorter = TryCast(lv.ListViewItemSorter, clsListViewItemSorter)
            Dim order As SortOrder = SortOrder.Ascending
            If last IsNot Nothing AndAlso last.intColumn = e.Column AndAlso last.sortOrder = SortOrder.Ascending Then order = SortOrder.Descending
            lv.ListViewItemSorter = New clsListViewItemSorter(e.Column, order)
            lv.Sort()
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim result As Integer = String.Compare(CType(x, ListViewItem).SubItems(intColumn).Text, CType(y, ListViewItem).SubItems(intColumn).Text)
            Return If(sortOrder = SortOrder.Descending, -result, result)
        End Function
    End Class

    ''' <summary>A small window with a title, a text, a progress bar and a cancel button.</summary>
    Public Class ProgressDialog
        Implements IDisposable

        Public Enum StandardProgressAnimations
            actionFolderContent
        End Enum

        Public Property ProgressAnimation As StandardProgressAnimations
        Private ReadOnly frm As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .ClientSize = New Size(400, 110), .StartPosition = FormStartPosition.CenterScreen, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
        Private ReadOnly lblText As New Label With {.Location = New Point(10, 10), .Size = New Size(380, 36)}
        Private ReadOnly pbProgress As New ProgressBar With {.Location = New Point(10, 48), .Size = New Size(380, 20)}
        Private ReadOnly btnCancel As New Button With {.Text = "取消", .Location = New Point(315, 76)}
        Private blnCancelled As Boolean

        Public Sub New()
            frm.Controls.AddRange(New Control() {lblText, pbProgress, btnCancel})
            AddHandler btnCancel.Click, Sub() blnCancelled = True
        End Sub

        Public Sub Show(ByVal hwndParent As Integer, ByVal title As String, ByVal text As String)
            frm.Text = title
            lblText.Text = text
            frm.Show()
        End Sub

        ''' <summary>Shows the progress; True once cancel was pressed.</summary>
        Public Function UpdateProgress(ByVal value As Integer, ByVal maximum As Integer, ByVal text As String) As Boolean
            pbProgress.Maximum = Math.Max(maximum, 1)
            pbProgress.Value = Math.Min(value, pbProgress.Maximum)
            lblText.Text = text
            Application.DoEvents()
            Return blnCancelled
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            frm.Dispose()
        End Sub
    End Class

End Namespace
