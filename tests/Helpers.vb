Imports System.Reflection
Imports Microsoft.Win32
Imports DevExpress.XtraTreeList.Nodes

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the program's windows as a user would.</summary>
Module UI
    Public ReadOnly ConfigFile As String = IO.Path.Combine(Application.StartupPath, "Config.ini")

    ''' <summary>The main window, made and shown as SubMain makes it.</summary>
    Function NewMain() As frmMain
        SubMain.blnComArg = False
        Dim F As New frmMain
        F.Show()
        Application.DoEvents()
        Return F
    End Function

    Function ToolbarItem(ByVal F As frmMain, ByVal name As String) As ToolStripItem
        Return CType(F.barTopDockSite.Controls(0), ToolStrip).Items(name)
    End Function

    Sub ClickItem(ByVal F As frmMain, ByVal name As String)
        ToolbarItem(F, name).PerformClick()
        Application.DoEvents()
    End Sub

    Function Status(ByVal F As frmMain) As String
        Return CType(F.barBottomDockSite.Controls(0), ToolStrip).Items("LIStatus").Text
    End Function

    ''' <summary>A left click on the node's check image: rows are 20 px under a header row, 16 px deeper a level.</summary>
    Sub ClickCheckImage(ByVal F As frmMain, ByVal node As TreeListNode)
        Dim row As Integer = If(node.ParentNode Is Nothing, 1, 2 + node.ParentNode.Nodes.IndexOf(node))
        Dim x As Integer = If(node.ParentNode Is Nothing, 8, 24)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.TreeList1, {New MouseEventArgs(MouseButtons.Left, 1, x, row * 20 + 10, 0)})
    End Sub

    ''' <summary>Sets the value and writes it out at once, for another process to read.</summary>
    Sub WriteValue(ByVal hive As RegistryKey, ByVal path As String, ByVal name As String, ByVal value As Object)
        Using key As RegistryKey = hive.CreateSubKey(path)
            key.SetValue(name, value)
            key.Flush()
        End Using
    End Sub

    ''' <summary>A row as the scan adds it.</summary>
    Function AddRow(ByVal F As frmMain, ByVal hive As String, ByVal subKey As String, ByVal valueName As String, ByVal type As String) As ListViewItem
        Dim lvi As New ListViewItem(New String() {hive, subKey, valueName, "", "", type}, 0)
        lvi.Checked = True
        Return F.livScanReg.Items.Add(lvi)
    End Function

    ''' <summary>
    ''' Runs the action and answers each message box shown meanwhile with the reply; other open
    ''' windows go to the handler. Returns the texts of the message boxes, which are also printed.
    ''' </summary>
    Function Replying(ByVal reply As DialogResult, ByVal action As Action, Optional ByVal handler As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim answer As New Timer With {.Interval = 20}
        AddHandler answer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                    If Not f.Visible OrElse f.DialogResult <> DialogResult.None Then Continue For
                    Dim text As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If text IsNot Nothing Then
                        texts.Add(CStr(text.GetValue(f)))
                        Console.WriteLine(texts.Last)
                        f.DialogResult = reply
                    ElseIf handler IsNot Nothing Then
                        handler(f)
                    End If
                Next
            End Sub
        answer.Start()
        Try
            action()
        Finally
            answer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>Types the path into an open file dialog and presses its open or save button.</summary>
    Sub ChooseFile(ByVal dialog As FileDialog, ByVal path As String)
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = path
        CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
    End Sub

    ''' <summary>Runs a program of the test folder under mono: its exit code, or -1 if it still ran after the seconds.</summary>
    Function RunProgram(ByVal exe As String, ByVal args As String, ByVal seconds As Integer, Optional ByRef output As String = "") As Integer
        Using p As Process = StartProgram(exe, args)
            Dim read As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync
            If Not p.WaitForExit(seconds * 1000) Then
                p.Kill()
                Return -1
            End If
            output = read.Result
            Return p.ExitCode
        End Using
    End Function

    Function StartProgram(ByVal exe As String, ByVal args As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Return Process.Start(info)
    End Function
End Module

''' <summary>
''' Started by the tests in a process of its own: makes the main window as SubMain does and, with
''' "exit", clicks 退出程序. Message boxes are answered OK and their texts printed. Exit code 3 means
''' the program did not end. The window title is this assembly's product and version, not the program's.
''' </summary>
Module Harness
    Sub Main(ByVal args() As String)
        Console.OutputEncoding = Text.Encoding.UTF8
        Replying(DialogResult.OK,
            Sub()
                Dim F As frmMain = NewMain()
                If args.Length > 0 AndAlso args(0) = "exit" Then ClickItem(F, "BIExit")
            End Sub)
        Environment.Exit(3)
    End Sub
End Module
