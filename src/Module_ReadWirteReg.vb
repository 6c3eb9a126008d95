' Keeps the program's per-user settings under one HKEY_CURRENT_USER key taken from
' SoftwareInfo.SubProgramRegistryConfigKey. Skipped registry paths are stored as value names with
' empty data in a SkippedRegistry subkey. Per-item disable flags are DWORD values in a DisableItem
' subkey, and the backup folder is a string value on the main key. Readers return an empty list or
' a default when a key is missing.
Option Strict On
Option Explicit On

Imports Microsoft.Win32
Imports W10MPCL

Module Module_ReadWirteReg
    Public appTitle As String = My.Application.Info.Title

    Public configKeyName As String = SoftwareInfo.SubProgramRegistryConfigKey
    ''' <summary>
    ''' Both subkey paths are built once when the module initialises, so later changes to the public
    ''' configKeyName do not move them.
    ''' </summary>
    Private configSkipKeyName As String = configKeyName & "\SkippedRegistry"
    Private configDisableItemKeyName As String = configKeyName & "\DisableItem"

    ''' <summary>
    ''' 获取跳过的列表
    ''' </summary>
    ''' <param name="LowerString"></param>
    ''' <returns></returns>
    Public Function GetSkippedKeys(Optional LowerString As Boolean = False) As List(Of String)
        Dim SkippedKeys As New List(Of String)
        Dim RegKey As RegistryKey
        RegKey = Registry.CurrentUser.OpenSubKey(configSkipKeyName)
        If Not RegKey Is Nothing Then
            Dim vList() As String
            vList = RegKey.GetValueNames
            For Each SingleItem In vList
                ' Skips the unnamed default value, which GetValueNames reports as an empty name.
                If SingleItem <> "" Then
                    If LowerString Then
                        SkippedKeys.Add(SingleItem.ToLower)
                    Else
                        SkippedKeys.Add(SingleItem)
                    End If
                End If
            Next
            RegKey.Close()
        End If
        Return SkippedKeys
    End Function

    ''' <summary>
    ''' 写入一个跳过的路径（项目)
    ''' </summary>
    ''' <param name="KeyName"></param>
    ''' <returns></returns>
    Public Function WriteOneSkippedKey(KeyName As String) As Boolean
        Dim RegKey As RegistryKey
        RegKey = Registry.CurrentUser.CreateSubKey(configSkipKeyName)

        If RegKey IsNot Nothing Then
            ' Only the value name matters; writing the same path twice just overwrites the empty
            ' data, so no duplicate appears.
            RegKey.SetValue(KeyName, "")
            RegKey.Close()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 删除一个跳过的路径
    ''' </summary>
    ''' <param name="KeyName"></param>
    ''' <returns></returns>
    Public Function DeleteOneSkippedKey(KeyName As String) As Boolean
        Dim RegKey As RegistryKey
        ' Opened writable for DeleteValue; True is returned even when the name was not present,
        ' because DeleteValue is told not to throw.
        RegKey = Registry.CurrentUser.OpenSubKey(configSkipKeyName, True)

        If RegKey IsNot Nothing Then
            RegKey.DeleteValue(KeyName, False)
            RegKey.Close()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 获取或者设置是否禁用项目
    ''' </summary>
    ''' <param name="ItemName">例如:HKEY_CLASSES_ROOT\jpegfile\shell\openwith_secure\command</param>
    ''' <returns></returns>
    Public Property DisableItemScanned(ItemName As String) As Boolean
        Get
            Return OperateRegistry.REG_DWORD_Boolean_GetValue(Registry.CurrentUser, configDisableItemKeyName, ItemName)
        End Get
        Set(value As Boolean)
            OperateRegistry.REG_DWORD_Boolean_SetValue(Registry.CurrentUser, configDisableItemKeyName, ItemName, value, True)
        End Set
    End Property

    Public Property BackupRegistryDirectory As String
        Get
            ' Falls back to the program's startup folder when no directory has been saved.
            Return OperateRegistry.REG_SZ_GetValue(Registry.CurrentUser, configKeyName, NameOf(BackupRegistryDirectory), Application.StartupPath)
        End Get
        Set(value As String)
            OperateRegistry.REG_SZ_SetValue(Registry.CurrentUser, configKeyName, NameOf(BackupRegistryDirectory), value)
        End Set
    End Property
End Module
