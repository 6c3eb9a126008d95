' Decides whether a path taken from a registry entry points to something that no longer exists,
' returning True for an invalid item. The text is normalised step by step: a MaxVersion prefix is
' rewritten, environment variables are expanded, a known-folder GUID prefix is swapped for its
' path, and rundll32 command lines are reduced to the file they load. What remains is tested
' against the file system, trying PATH folders and PATHEXT extensions where needed. Swallowed
' exceptions and unrecognised shapes fall through to later checks and finally to False.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Text.RegularExpressions
Imports W10MPCL

Module Moudle_ScanFunction
    ''' <summary>
    ''' PATHEXT extensions, read once at module start and appended to extensionless paths near the
    ''' end of FileDirInvalid.
    ''' </summary>
    Private sysPathEXT As ArrayList = ParseFilePath.GetPATHEXT()

    ''' <summary>
    ''' 判断目录是无效的
    ''' </summary>
    ''' <param name="strValue">文件或者目录的路径</param>
    ''' <returns></returns>
    Public Function FileDirInvalid(strValue As String) As Boolean
        ' An empty value has nothing to check, so it counts as valid.
        If strValue = "" Then
            Return False
        End If

        '' 转换MaxVerX
        If strValue.StartsWith("MaxVersion\") Then
            ' Example: "MaxVersion\open\command" becomes
            ' "HKEY_classes_root\mscfile\shell\open\command".
            strValue = strValue.Replace("MaxVersion\", "HKEY_classes_root\mscfile\shell\")
        End If

        '将环境变量替换成实际路径
        strValue = Environment.ExpandEnvironmentVariables(strValue)

        '跳过IE文件夹
        If strValue.ToLower.Contains("\windows\system32\iecompatappihelper.dll") OrElse strValue.ToLower.Contains("\windows\system32\ielowutil.exe") Then
            Return False
        End If

        '' 替换关键句
        If strValue.Contains("regsvr32/s") Then
            strValue = strValue.Replace("regsvr32/s", "\")
        End If

        '' 判断是否是文件夹GUID并尝试转换
        If strValue.StartsWith("::{") AndAlso strValue.Contains("\") Then
            Try
                ' Example: "::{guid}\sub" gives "::{guid}" here and "guid" after the Replace
                ' calls, compared case-insensitively with every public static Guid field of
                ' KnownFolderIdentifier.
                Dim strGUID As String = strValue.Split("\"c)(0)
                If strGUID.StartsWith("::{") AndAlso strGUID.EndsWith("}") Then
                    Dim guidText As String = strGUID.Replace("::{", "")
                    guidText = guidText.Replace("}", "")

                    Dim FieldList As FieldInfo() = GetType(KnownFolderIdentifier).GetFields(BindingFlags.Public Or BindingFlags.Static)
                    For Each finfo As FieldInfo In FieldList
                        If finfo.FieldType Is GetType(Guid) Then
                            If finfo.GetValue(Nothing).ToString.Equals(guidText, StringComparison.OrdinalIgnoreCase) Then
                                Dim knownFolderPath = KnownFolderManager.GetKnownFolder(New Guid(guidText)).Path
                                ' An empty known-folder path leaves the GUID text in place for the
                                ' later checks.
                                If knownFolderPath = "" Then
                                    Exit For
                                Else
                                    strValue = strValue.Replace(strGUID, knownFolderPath)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        End If

        '将ExeFromRundll处理的串赋值回去再判断
        If strValue.ToLower.Contains("rundll32") Then
            Try
                ' Yields the file named after rundll32, or an empty string.
                strValue = ExeFromRundll(strValue) '取出指令
                If strValue <> "" Then
                    Dim FilePath As String = MyClsRegex.GetMatchedFilePath(strValue) '匹配路径
                    ' Exit Try drops this branch and lets the value fall through to the directory
                    ' and MaxVersion checks.
                    If FilePath = "" Then Exit Try
                    Return Not FileOrDirIsExist(FilePath)
                Else
                    ' With an empty string each PATH folder itself is tested, so any existing PATH
                    ' folder makes the item valid.
                    Return Not FullPathEnvironmentVariablesExist(strValue)
                End If
            Catch ex As Exception
            End Try
        End If

        ' 特殊目录直接跳过
        If MyClsRegex.IsDirectoryWithBackslash(strValue) Then
            ' A value that MyClsRegex.IsDirectoryWithBackslash accepts is decided only by whether
            ' it exists.
            If FileOrDirIsExist(strValue) Then
                Return False
            Else
                Return True
            End If
        End If

        '并处理带宏的MaxVerX
        If Regex.Split(strValue, "\\MaxVersion\\").Length = 2 AndAlso strValue.Length > 3 Then
            '执行操作
            If FileOrDirIsExist(strValue) Then Return False '判断带扩展名的完整是否存在
            ' When the whole value is missing, the path portion that MyClsRegex.GetMatchedFilePath
            ' extracts is tried next.
            Dim strInvalid As String = MyClsRegex.GetMatchedFilePath(strValue)
            If FileOrDirIsExist(strInvalid) Then Return False
            '如果带扩展名的完整不存在,且不带扩展名的完整也不存在
            '处理特殊情况 -1： HKEY_CLASSES_ROOT\Interface\{00020420-0000-0000-C000-000000000046}\TypeLib
            Try
                ' The branch needs a dot whose trailing text has no backslash, as in "...\hh.exe"
                ' %1", which excludes keys like the TypeLib case; CByte throws above 255 parts and
                ' the Catch moves on.
                Dim len As Byte = CByte(strValue.Split("."c).Length)
                If len > 1 AndAlso Trim(strValue.Split("."c)(len - 1)).Contains("\") = False Then
                    '处理特殊情况 -2: HKEY_CLASSES_ROOT\hhtFile\shell\open\command\"C:\WINDOWS\hh.exe" %1
                    If strInvalid.Contains(" """) Then
                        strInvalid = Regex.Split(strInvalid, " """)(0)
                        strInvalid = MyClsRegex.GetMatchedFilePath(strInvalid)
                    End If
                    '处理特殊情况 -3: HKEY_CLASSES_ROOT\igmofile\shell\edit\command\C:\Program Files (x86)\Symantec\Sygate Security Agent\sshelper.exe %1
                    If strInvalid.Contains(".exe ") Then
                        ' Each cut keeps the text before the marker and matches the path again;
                        ' e.g. "C:\a b\s.exe %1" becomes "C:\a b\s" here.
                        strInvalid = Regex.Split(strInvalid, ".exe ")(0)
                        strInvalid = MyClsRegex.GetMatchedFilePath(strInvalid)
                    End If
                    '处理特殊情况 ?-4: HKEY_CLASSES_ROOT\rhpfile\shell\反病毒分析\command=>C:\Program Files\Rising\Rav\sysinfo.dll=>C:\Program Files\Rising\Rav\sysinfo.dll |xx.xxx.xxx
                    If strInvalid.Contains(" |") Then
                        strInvalid = Regex.Split(strInvalid, " \|")(0)
                        strInvalid = MyClsRegex.GetMatchedFilePath(strInvalid)
                    End If
                    '判断是否是空
                    If strInvalid = "" Then Return False
                    ' A non-empty trimmed path decides the result directly.
                    If FileOrDirIsExist(strInvalid) Then Return False
                    Return True
                End If
            Catch ex As Exception
            End Try

            '处理特殊情况2：HKEY_CLASSES_ROOT\MaxVersion\\beidaOffice\\bdOffice.VisioCheck.VisioBDWindows\CLSID 前者为文件夹path,后者为key
            Try
                ' Reached when the dot test fails or throws; only a value that
                ' MyClsRegex.IsDirectory accepts and that has no extension is checked further.
                If MyClsRegex.IsDirectory(strValue) Then
                    If Not IO.Path.HasExtension(strValue) Then
                        ' Cuts trailing arguments at " |", ".exe ", a space-quote or a semicolon
                        ' before testing existence.
                        strValue = Regex.Split(strValue, " \|")(0)
                        strValue = Regex.Split(strValue, ".exe ")(0)
                        strValue = Regex.Split(strValue, " """)(0)
                        strValue = strValue.Split(";"c)(0)
                        If FileOrDirIsExist(strValue) Then Return False

                        '加上扩展名
                        For Each extension As String In sysPathEXT
                            ' Example: "C:\Tools\app" is valid if "C:\Tools\app.EXE" or another
                            ' PATHEXT variant exists.
                            If FileOrDirIsExist(strValue & extension) Then Return False
                        Next
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
            End Try
        End If

        ' Values without exactly one "\MaxVersion\" segment that reach here count as valid.
        Return False

    End Function


    ''' <summary>
    ''' 文件或者目录是否存在
    ''' </summary>
    ''' <param name="FileOrDirName"></param>
    ''' <returns></returns>
    Private Function FileOrDirIsExist(FileOrDirName As String) As Boolean
        Try
            ' Exceptions are swallowed, so a path that cannot be tested counts as missing.
            If IO.File.Exists(FileOrDirName) OrElse IO.Directory.Exists(FileOrDirName) Then
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 把rundll路径转成exe路径
    ''' </summary>
    ''' <param name="strRundll"></param>
    ''' <returns></returns>
    Private Function ExeFromRundll(strRundll As String) As String
        Try
            If strRundll <> "" Then
                strRundll = strRundll.ToLower
                If Not strRundll.Contains("rundll32 ") Then
                    ' Without a following space, the text after "rundll32" or "rundll32.exe" is kept.
                    ' For example, "rundll32.exe x.dll,F" becomes "x.dll,F".
                    strRundll = Trim(Regex.Split(strRundll, "rundll32(?:\.exe)?")(1))
                ElseIf strRundll.Contains("rundll32 ") Then
                    ' Keeps what follows "rundll32 "; e.g. "rundll32 shell32.dll,Control_RunDLL"
                    ' gives "shell32.dll,Control_RunDLL".
                    strRundll = Trim(Regex.Split(strRundll, "rundll32 ")(1))
                Else
                    Return ""
                End If
                ' The text before the first comma is the loaded file; quotes are stripped from it.
                Dim tmp As String = strRundll.Split(","c)(0)
                If tmp <> "" Then
                    If tmp.Contains("""") Then
                        tmp = Trim(tmp.Replace("""", ""))
                    End If
                    If tmp.StartsWith("\") Then
                        ' A rooted path without a drive gets the system drive, e.g. "\x.dll"
                        ' becomes "C:\x.dll" when Windows is on C.
                        tmp = GetSystemRoot()(0) & ":" & tmp
                    End If
                    'rundll32 user32.dll Sleep
                    If Not tmp.Contains("\") Then
                        ' A bare name such as "notepad" becomes "notepad.exe".
                        tmp = tmp & ".exe"
                    End If
                End If
                Return tmp
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 检查系统环境变量是有效的
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <returns></returns>
    Public Function FullPathEnvironmentVariablesExist(FileName As String) As Boolean
        Dim strPath As String = ""
        Dim finalPath As String
        ' Finds PATH case-insensitively; without it strPath stays empty and only "\" & FileName is
        ' tested.
        For Each sysEnvir As DictionaryEntry In Environment.GetEnvironmentVariables()
            If sysEnvir.Key.ToString.ToLower = "path" Then
                strPath = sysEnvir.Value.ToString
            End If
        Next

        ' Each folder is joined with exactly one backslash, so "C:\Windows" and "C:\Windows\" both
        ' give "C:\Windows\name".
        For Each subDir As String In strPath.Split(";"c)
            If subDir.EndsWith("\") Then
                finalPath = subDir & FileName
            Else
                finalPath = subDir & "\" & FileName
            End If
            If FileOrDirIsExist(finalPath) Then Return True
        Next

        '对64位系统检查SysWOW64文件夹
        If Environment.Is64BitOperatingSystem Then
            finalPath = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86) & "\" & FileName
            If FileOrDirIsExist(finalPath) Then Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' 获取系统盘符,仅限Windows
    ''' </summary>
    ''' <returns></returns>
    Private Function GetSystemRoot() As String
        ' Returns a root such as "C:\", whose first character ExeFromRundll uses as the drive
        ' letter.
        Return IO.Directory.GetDirectoryRoot(Environment.SystemDirectory)
    End Function

End Module
