' Holds the descriptions of invalid-entry categories as module-level strings. The first call to
' Initialize passes each one to StringUpdateLangText with a numeric text identifier, but only when
' the current language is not English. The English literals below are the values that stay in
' place when that localization does not run.
Imports WMPCL.MultiLanguage

Public Module CommonTranslationStrings

	''' <summary>
	''' Starts False and is set once by Initialize and never reset, so the localization step runs at
	''' most once per process.
	''' </summary>
	Dim _initialized As Boolean

	''' <summary>
	''' Public fields hold English text by default, and Initialize passes each one to the
	''' localization routine.
	''' </summary>
	Public invalidPath As String = "Invalid network path (applications, browser DLLs, drivers, sharing, etc.)"
	Public invalidOpenWithList As String = "Invalid ""OpenWithList"" (file extensions that can be opened by an application)"
	Public obsoleteSoftware As String = "Invalid entries for uninstalled software (application data)"
	Public invalidUninstall As String = "Invalid uninstall/install information (application data)"
	Public invalidShareDLLs As String = "Invalid ""SharedDLLs"" (libraries possibly shared by applications)"
	Public invalidAppPath As String = "Invalid ""App paths"" (paths related to application location)"
	Public invalidHelp As String = "Invalid ""Help"" (Windows help)"
	Public invalidCodecDriver As String = "Invalid codec/driver"
	Public invalidFonts As String = "Invalid library path and associated extension (fonts)"
	Public invalidFontDrivers As String = "Invalid library path for external fonts (drivers)"
	Public invalidSounds As String = "Invalid application sound paths (sounds)"
	Public invalidLocalConnection As String = "Invalid local file connection (connections)"
	Public invalidFirewallInfo As String = "Invalid rules for firewall private/guest/public profile"
	Public invalidFileType As String = "Invalid extension type"
	Public invalidServicesOrDrivers As String = "Invalid services and drivers (services)"
	Public invalidComponents	As String = "Invalid installed component (components)"
	Public invalidNotifyIconSettings As String = "Invalid notification area settings (tray)"
	Public invalidShellExtension As String = "Invalid shell extension"
	Public invalidMrtMuiCache As String = "Invalid ""MrtMuiCache"" (application data)"
	Public invalidInstallerAssemblies As String = "Invalid profile assemblies or components installer references"

	Public Sub Initialize()
		If _initialized Then Return
		' Set before the language check, so a later call returns at once even if the first call
		' found English. Changing CurrentLanguage afterwards does not run the localization again.
		_initialized = True

		' CurrentLanguage is compared with the enum member's name as text, so only an exact match
		' with that name keeps the English literals.
		If CurrentLanguage = LanguageType.English.ToString() Then Return

		'Localization
		StringUpdateLangText(invalidPath, 312)
		' Identifiers do not follow field order, since 2570 sits between 321 and 322. Each field
		' must stay paired with its own number, not with a position.
		StringUpdateLangText(invalidOpenWithList, 314)
		StringUpdateLangText(obsoleteSoftware, 315)
		StringUpdateLangText(invalidUninstall, 316)
		StringUpdateLangText(invalidShareDLLs, 317)
		StringUpdateLangText(invalidAppPath, 318)
		StringUpdateLangText(invalidHelp, 319)
		StringUpdateLangText(invalidCodecDriver, 320)
		StringUpdateLangText(invalidFonts, 321)
		StringUpdateLangText(invalidFontDrivers, 2570)
		StringUpdateLangText(invalidSounds, 322)
		StringUpdateLangText(invalidLocalConnection, 323)
		StringUpdateLangText(invalidFirewallInfo, 324)
		StringUpdateLangText(invalidFileType, 325)
		StringUpdateLangText(invalidServicesOrDrivers, 2571)
		StringUpdateLangText(invalidComponents, 3136)
		StringUpdateLangText(invalidNotifyIconSettings, 2825)
		StringUpdateLangText(invalidShellExtension, 3234)
		StringUpdateLangText(invalidMrtMuiCache, 3350)
		' This closes the list; a new description field needs its own StringUpdateLangText call
		' here to be localized.
		StringUpdateLangText(invalidInstallerAssemblies, 3351)
	End Sub

End Module
