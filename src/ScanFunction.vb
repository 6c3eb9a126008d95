' Decides whether a command line or path string points to a file or folder that is missing, and
' returns True only in that case. FileDirInvalid expands environment variables and collapses
' doubled backslashes. For rundll32 command lines it uses ExeFromRundll to pull out the target
' file, then checks that file by its full path or by searching each PATH directory. Other strings
' with one drive-style separator are cut down to the part that regexFile matches, with trailing "
' -" or " /" arguments removed, and tested through FileOrDirIsExist. Strings that none of the
' branches decide return the default False.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Environment

Module ScanFunction
    ''' <summary>
    ''' Matches a drive letter or a \\server\share prefix, then one or more backslash-separated
    ''' segments, then a dot and an extension that stops at spaces, digits, hyphens and several
    ''' punctuation marks.
    ''' </summary>
    Private regexFile As String = "([a-zA-Z]\:|\\\\[^\/\\:*^,?""<>|]+\\[^\/\\:*^,?""<>|]+)(\\[^\/\\:*^,?""<>|]+)+(\.[^\/\\:(0-9)*^[? %!;,""<>|-]+)"

    Public Function FileDirInvalid(ByVal strValue As String) As Boolean
        ' Empty strings, and strings containing "%s" or "thpsrv" in any letter case, are never
        ' reported as invalid.
        If strValue = "" Then Return False
        If strValue.ToLower.Contains("%s") OrElse strValue.ToLower.Contains("thpsrv") Then Return False
        If strValue.Contains("%") Then
            strValue = ExpandEnvironmentVariables(strValue)
        End If
        ' Collapses doubled separators inside a path, e.g. "C:\\a\\b.exe" to "C:\a\b.exe"; the
        ' leading "\\" of a network path (at the start or after a space or quote) stays.
        If strValue.Contains("\\") Then strValue = Regex.Replace(strValue, "(?<=[^\s""])\\\\", "\")
        ' For rundll32 commands the value is replaced by the extracted target. A target with a
        ' full path is judged directly, an empty result goes to the PATH search, and a bare file
        ' name falls through to the checks below. Any exception here is swallowed.
        If strValue.ToLower.Contains("rundll32") Then
            Try
                strValue = ExeFromRundll(strValue)
                If strValue <> "" Then
                    If Trim(Regex.Match(strValue, regexFile).ToString) <> "" Then
                        Return Not FileOrDirIsExist(strValue)
                    End If
                Else
                    Return Not FullPathEnvironmentVariablesExist(strValue)
                End If
            Catch ex As Exception

            End Try

        End If
        ' Requires exactly one ":\" or ":^" separator. "C:\a\b.exe" splits into two parts, while a
        ' string with no drive path or with two of them skips this block and returns False.
        If Regex.Split(strValue, "[:][\^\\]").Length = 2 Then
            ' Values of three characters or fewer, such as "C:\", return the default False.
            If strValue.Length <= 3 Then Exit Function
            If FileOrDirIsExist(strValue) Then Return False
            Dim strLastValue As String = Regex.Match(strValue, regexFile).ToString
            strLastValue = Trim(strLastValue)
            If FileOrDirIsExist(strLastValue) Then Return False
            Try
                ' A value with no dot skips this block. Counting the dot-separated parts into a
                ' Byte overflows past 255 parts; that exception is swallowed, and in both cases
                ' the drive-letter block below runs.
                Dim intLength As Byte = strValue.Split(".").Length
                Dim temp As String
                If intLength > 1 Then
                    temp = Trim(strValue.Split(".")(intLength - 1))
                    ' A backslash after the last dot means the dot belongs to a folder name, as in
                    ' "C:\a.b\c", so the value is not judged invalid.
                    If Not temp.Contains("\") Then
                        ' Arguments starting with " -" or " /" are cut from the matched path and
                        ' the path is matched again. If nothing path-like remains, the value
                        ' counts as valid.
                        If strLastValue.Contains(" -") Then
                            strLastValue = Regex.Split(strLastValue, " -")(0)
                            strLastValue = Trim(Regex.Match(strLastValue, regexFile).ToString)
                        End If
                        If strLastValue.Contains(" /") Then
                            strLastValue = Regex.Split(strLastValue, " /")(0)
                            strLastValue = Trim(Regex.Match(strLastValue, regexFile).ToString)
                        End If
                        If strLastValue = "" Then Return False
                        If FileOrDirIsExist(strLastValue) Then Return False
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                ' A drive path that ends in "\" or has no extension is cut at " /" and at ";", and
                ' is reported invalid only if the result does not exist. Comma-separated values
                ' are left valid.
                If Regex.IsMatch(strValue, "^[A-Za-z][:][\^\\]") Then ' XP
                    If strValue.EndsWith("\") OrElse Not Path.HasExtension(strValue) Then
                        If Not strValue.Contains(",") Then
                            strValue = Regex.Split(strValue, " /")(0)
                            strValue = strValue.Split(";")(0)
                            If FileOrDirIsExist(strValue) Then Return False
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception

            End Try
        End If
    End Function
    ''' <summary>
    ''' True when a file or directory exists at the path; a missing path and any exception give
    ''' False.
    ''' </summary>
    Private Function FileOrDirIsExist(ByVal FileOrDirName As String) As Boolean
        Try
            If File.Exists(FileOrDirName) OrElse Directory.Exists(FileOrDirName) Then Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lowercases the command and strips one of several rundll32 prefixes: bare, with .exe, quoted,
    ''' or under the system directory with or without its drive letter. It then keeps the text
    ''' before the first comma, and returns "" when no prefix matches or on error. For example,
    ''' "rundll32.exe shell32.dll,Control_RunDLL" gives "shell32.dll".
    ''' </summary>
    Private Function ExeFromRundll(ByVal strRundll As String) As String
        Try
            If strRundll <> "" Then
                strRundll = strRundll.ToLower
                If Not strRundll.Contains("rundll32.exe") AndAlso strRundll.StartsWith("rundll32") AndAlso strRundll <> "rundll32" Then
                    strRundll = Trim(Regex.Split(strRundll, "rundll32")(1))
                ElseIf strRundll.StartsWith("rundll32.exe") AndAlso strRundll <> "rundll32.exe" Then
                    strRundll = Trim(Regex.Split(strRundll, "rundll32.exe")(1))
                ElseIf strRundll.StartsWith("""rundll32.exe""") AndAlso strRundll <> """rundll32.exe""" Then
                    strRundll = strRundll.Replace("""", "")
                    strRundll = Trim(Regex.Split(strRundll, "rundll32.exe")(1))
                ElseIf strRundll.StartsWith(SystemDirectory.ToLower + "\rundll32.exe") AndAlso strRundll <> SystemDirectory.ToLower + "\rundll32.exe" Then
                    strRundll = Trim(Regex.Split(strRundll, "rundll32.exe")(1))
                ElseIf strRundll.StartsWith(SystemDirectory.Remove(0, 1).ToLower + "\rundll32.exe") AndAlso strRundll <> SystemDirectory.Remove(0, 1).ToLower + "\rundll32.exe" Then
                    strRundll = Trim(Regex.Split(strRundll, "rundll32.exe")(1))
                ElseIf strRundll.StartsWith("""" + SystemDirectory.ToLower + "\rundll32.exe""") AndAlso strRundll <> """" + SystemDirectory.ToLower + "\rundll32.exe""" Then
                    strRundll = strRundll.Replace("""", "")
                    strRundll = Trim(Regex.Split(strRundll, "rundll32.exe")(1))
                ElseIf strRundll.StartsWith("""" + SystemDirectory.Remove(0, 1).ToLower + "\rundll32.exe""") AndAlso strRundll <> """" + SystemDirectory.Remove(0, 1).ToLower + "\rundll32.exe""" Then
                    strRundll = strRundll.Replace("""", "")
                    strRundll = Trim(Regex.Split(strRundll, "rundll32.exe")(1))
                Else
                    Return ""
                End If
                Dim strExeFile As String = Trim(strRundll.Split(",")(0))
                If strExeFile.StartsWith("""") AndAlso strExeFile.EndsWith("""") Then
                    strExeFile = strExeFile.Split("""")(1)
                End If
                ' Prefixes the first character of the system root; with a system directory of
                ' "C:\Windows\System32" this turns ":\cleanmgr.exe" into "C:\cleanmgr.exe".
                If strExeFile.StartsWith(":\") Then strExeFile = GetSystemRoot()(0) + strExeFile 'bonus.pif中调用rundll32 c:\cleanmgr.exe
                ' A target with no dot, such as "foo" taken from "rundll32 foo,Entry", becomes
                ' "foo.dll".
                If Not strExeFile.Contains(".") Then strExeFile = strExeFile + ".dll"
                Return strExeFile
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Joins fileName to each PATH directory, adding a backslash only when the directory lacks one,
    ''' and returns True at the first path that exists. The variable name is compared
    ''' case-insensitively and the last matching entry wins. An empty PATH yields one empty entry,
    ''' so "\" + fileName is tried.
    ''' </summary>
    Public Function FullPathEnvironmentVariablesExist(ByVal fileName As String) As Boolean
        Dim strPathValue As String = ""
        Dim fileWithFullPath As String
        Dim item As DictionaryEntry
        Dim envvars As IDictionary = Environment.GetEnvironmentVariables()
        For Each item In envvars
            If item.Key.ToString.ToLower = "path" Then
                strPathValue = item.Value
            End If
        Next

        For Each k As String In strPathValue.Split(";")
            If k.EndsWith("\") Then
                fileWithFullPath = k + fileName
            Else
                fileWithFullPath = k + "\" + fileName
            End If

            If FileOrDirIsExist(fileWithFullPath) Then
                Return True
            End If

        Next
        Return False
    End Function


    ''' <summary>
    ''' Climbs two levels from the system directory, e.g. "C:\Windows\System32" to "C:\Windows" to
    ''' "C:\".
    ''' </summary>
    Private Function GetSystemRoot() As String
        Return Directory.GetParent(Directory.GetParent(SystemDirectory).ToString).ToString
    End Function

End Module
