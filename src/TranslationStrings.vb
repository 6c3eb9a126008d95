' Holds the messages shown for invalid system and registry entries, one public string field per
' kind of problem. The fields start as English text, and the constructor passes each one to
' MultiLanguage.StringUpdateLangText with a numeric text id unless the current language is
' English. Callers should create an instance and then read the fields.
Imports WMPCL

Public Class TranslationStrings

    ''' <summary>
    ''' Each field is a public, writable instance field. Every new instance therefore starts again
    ''' from these English literals.
    ''' </summary>
    Public invalidPath As String = "The listed path does not exist."
    Public invalidLaunchedProgram As String = "Launch path is invalid."
    Public invalidOpenWithList As String = "The 'Open With' file association does not exist."
    Public obsoleteSoftware As String = "The folder targeted by this entry does not exist."
    Public invalidUninstall As String = "The software is no longer installed, but references to it remain."
    Public invalidShareDLLs As String = "This file no longer exists, but is still listed in the registry."
    Public invalidAppPath As String = "This application path is invalid or no longer active."
    Public invalidHelp As String = "Help reference is invalid."
    Public invalidCodecDriver As String = "Multimedia codec or driver is unavailable."
    Public invalidFonts As String = "The font does not exist."
    Public invalidFontDrivers As String = "This font driver 'ghost' is no longer present."
    Public invalidSounds As String = "A sound or media event is assigned to a nonexistent file."
    Public invalidLocalConnection As String = "The location provided does not exist."
    Public invalidFirewallInfo As String = "A path-based authorized application is listed in the Windows Firewall with an invalid path."
    Public invalidFileType As String = "Extension is no longer associated with any application, or the path is broken."
    Public invalidServicesOrDrivers As String = "The invalid service list shows software that no longer exists on the system."
    Public invalidComponents As String = "The invalid components list shows software that no longer exists on the system."
    Public invalidNotifyIconSettings As String = "The invalid NotifyIcon settings list shows software that no longer exists on the system."
    Public invalidShellExtension As String = "The invalid shell extension list shows software that no longer exists on the system."

    ''' <summary>
    ''' In VB, field initializers run before this body, so every StringUpdateLangText call below
    ''' receives a field that already holds its English text.
    ''' </summary>
    Public Sub New()
        'If the language is English then we don't have to process the texts here.
        If MultiLanguage.CurrentLanguage = MultiLanguage.LanguageType.English.ToString Then
            ' Returning here leaves every field holding its English literal.
            Exit Sub
        End If

        ' Each field is paired with its own id. The ids are not consecutive (312 to 325, then
        ' 2570, 2571, 2825, 3136, 3234), so a new message needs a new field, a default text and
        ' its own call here.
        MultiLanguage.StringUpdateLangText(invalidPath, 312)
        MultiLanguage.StringUpdateLangText(invalidLaunchedProgram, 313)
        MultiLanguage.StringUpdateLangText(invalidOpenWithList, 314)
        MultiLanguage.StringUpdateLangText(obsoleteSoftware, 315)
        MultiLanguage.StringUpdateLangText(invalidUninstall, 316)
        MultiLanguage.StringUpdateLangText(invalidShareDLLs, 317)
        MultiLanguage.StringUpdateLangText(invalidAppPath, 318)
        MultiLanguage.StringUpdateLangText(invalidHelp, 319)
        MultiLanguage.StringUpdateLangText(invalidCodecDriver, 320)
        MultiLanguage.StringUpdateLangText(invalidFonts, 321)
        MultiLanguage.StringUpdateLangText(invalidFontDrivers, 2570)
        MultiLanguage.StringUpdateLangText(invalidSounds, 322)
        MultiLanguage.StringUpdateLangText(invalidLocalConnection, 323)
        MultiLanguage.StringUpdateLangText(invalidFirewallInfo, 324)
        MultiLanguage.StringUpdateLangText(invalidFileType, 325)
        MultiLanguage.StringUpdateLangText(invalidServicesOrDrivers, 2571)
        MultiLanguage.StringUpdateLangText(invalidComponents, 3136)
        MultiLanguage.StringUpdateLangText(invalidNotifyIconSettings, 2825)
        MultiLanguage.StringUpdateLangText(invalidShellExtension, 3234)
    End Sub

End Class
