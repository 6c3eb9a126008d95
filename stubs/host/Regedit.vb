' Stand-in for regedit: "/e FILE" exports the registry that Mono holds as .reg text, "/s FILE"
' imports such a file, and with no arguments it prints the LastKey that RegistryJump recorded and
' that key's values.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Module Regedit
    Private ReadOnly hives() As RegistryKey = {Registry.ClassesRoot, Registry.CurrentUser, Registry.LocalMachine, Registry.Users}

    Sub Run(ByVal args() As String)
        If args.Length = 0 Then
            ShowLastKey()
        ElseIf args(0).ToLower = "/e" Then
            Using w As New StreamWriter(args(1), False, Encoding.Unicode)
                w.WriteLine("Windows Registry Editor Version 5.00")
                For Each hive As RegistryKey In hives
                    ExportKey(w, hive)
                Next
            End Using
        ElseIf args(0).ToLower = "/s" Then
            Import(args(1))
        End If
    End Sub

    ' Opens HIVE\path; the hive alone when there is no path.
    Private Function OpenKey(ByVal strKey As String, ByVal blnCreate As Boolean) As RegistryKey
        Dim parts() As String = strKey.Split(New Char() {"\"c}, 2)
        Dim hive As RegistryKey = Array.Find(hives, Function(h) h.Name = parts(0).ToUpper)
        If hive Is Nothing OrElse parts.Length = 1 Then Return hive
        Return If(blnCreate, hive.CreateSubKey(parts(1)), hive.OpenSubKey(parts(1)))
    End Function

    Private Sub ShowLastKey()
        Dim applet As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Applets\Regedit")
        Dim strLastKey As String = If(applet Is Nothing, "", CStr(applet.GetValue("LastKey", "")))
        Console.WriteLine("LastKey: " & strLastKey)
        Dim key As RegistryKey = OpenKey(strLastKey, False)
        If key Is Nothing Then Return
        For Each strName As String In key.GetValueNames
            Console.WriteLine(If(strName = "", "@", strName) & " = " & ValueText(key, strName))
        Next
    End Sub

    Private Sub ExportKey(ByVal w As TextWriter, ByVal key As RegistryKey)
        w.WriteLine()
        w.WriteLine("[" & key.Name & "]")
        For Each strName As String In key.GetValueNames
            w.WriteLine(If(strName = "", "@", Quote(strName)) & "=" & ValueText(key, strName))
        Next
        For Each strSub As String In key.GetSubKeyNames
            ExportKey(w, key.OpenSubKey(strSub))
        Next
    End Sub

    Private Function Quote(ByVal s As String) As String
        Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    ' The value as .reg data: "text", dword:xxxxxxxx, or hex(kind): bytes.
    Private Function ValueText(ByVal key As RegistryKey, ByVal strName As String) As String
        Dim value As Object = key.GetValue(strName, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
        Dim bytes() As Byte
        Dim strKind As String
        Select Case key.GetValueKind(strName)
            Case RegistryValueKind.String
                Return Quote(CStr(value))
            Case RegistryValueKind.DWord
                Return "dword:" & CInt(value).ToString("x8")
            Case RegistryValueKind.ExpandString
                bytes = Encoding.Unicode.GetBytes(CStr(value) & Chr(0))
                strKind = "hex(2):"
            Case RegistryValueKind.MultiString
                bytes = Encoding.Unicode.GetBytes(String.Join(Chr(0), CType(value, String())) & Chr(0) & Chr(0))
                strKind = "hex(7):"
            Case RegistryValueKind.QWord
                bytes = BitConverter.GetBytes(CLng(value))
                strKind = "hex(b):"
            Case Else
                bytes = CType(value, Byte())
                strKind = "hex:"
        End Select
        ' All bytes go on one line, while regedit wraps long hex data onto continuation lines that
        ' end in a backslash.
        Return strKind & BitConverter.ToString(bytes).Replace("-", ",").ToLower
    End Function

    Private Sub Import(ByVal strFile As String)
        Dim key As RegistryKey = Nothing
        For Each strLine As String In File.ReadAllLines(strFile)
            ' A "[-KEY]" line matches no hive here, so the key stays Nothing and the lines under
            ' it are skipped; regedit deletes that key instead.
            If strLine.StartsWith("[") Then
                key = OpenKey(strLine.Substring(1, strLine.Length - 2), True)
            ElseIf key IsNot Nothing AndAlso (strLine.StartsWith("@=") OrElse strLine.StartsWith("""")) Then
                Dim intPos As Integer = 2
                Dim strName As String = If(strLine.StartsWith("@"), "", Unquote(strLine, intPos))
                Dim strData As String = strLine.Substring(intPos)
                If strData.StartsWith("""") Then
                    key.SetValue(strName, Unquote(strData, 1))
                ElseIf strData.StartsWith("dword:") Then
                    key.SetValue(strName, Convert.ToInt32(strData.Substring(6), 16), RegistryValueKind.DWord)
                Else
                    SetHexValue(key, strName, strData)
                End If
            End If
        Next
    End Sub

    ' Reads a quoted text from after its opening quote; intPos ends past the "=" that follows it.
    Private Function Unquote(ByVal s As String, ByRef intPos As Integer) As String
        Dim sb As New StringBuilder
        intPos = If(s.StartsWith(""""), 1, intPos)
        Do While s(intPos) <> """"c
            If s(intPos) = "\"c Then intPos += 1
            sb.Append(s(intPos))
            intPos += 1
        Loop
        intPos += 2
        Return sb.ToString
    End Function

    Private Sub SetHexValue(ByVal key As RegistryKey, ByVal strName As String, ByVal strData As String)
        Dim strKind As String = strData.Substring(0, strData.IndexOf(":"c))
        Dim strHex As String = strData.Substring(strKind.Length + 1)
        Dim bytes() As Byte = If(strHex = "", New Byte() {}, Array.ConvertAll(strHex.Split(","c), Function(h) Convert.ToByte(h, 16)))
        Select Case strKind
            Case "hex(2)"
                key.SetValue(strName, Encoding.Unicode.GetString(bytes).TrimEnd(Chr(0)), RegistryValueKind.ExpandString)
            Case "hex(7)"
                key.SetValue(strName, Encoding.Unicode.GetString(bytes).TrimEnd(Chr(0)).Split(Chr(0)), RegistryValueKind.MultiString)
            Case "hex(b)"
                key.SetValue(strName, BitConverter.ToInt64(bytes, 0), RegistryValueKind.QWord)
            Case Else
                key.SetValue(strName, bytes, RegistryValueKind.Binary)
        End Select
    End Sub
End Module
