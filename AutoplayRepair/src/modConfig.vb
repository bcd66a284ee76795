''' <summary>
''' Keeps the program's settings in module-level variables and moves them to and from Settings.xml
''' in the startup folder. LoadSettings and SaveSettings both first point XML.CurrXML at that file,
''' since the read and write helpers act on whatever file it names. Values are stored as strings
''' under the Settings section.
''' </summary>
Module modConfig
    Public ConfigXML As String = Application.StartupPath & "\Settings.xml"
    Public ConfigRecentLanguageFile As String = Application.StartupPath & "\Lang\English.xml"
    Public ConfigDefaultLanguageFile As String = Application.StartupPath & "\Lang\English.xml" 'By default.
    Public ConfigFrmMainLeft As Integer
    Public ConfigFrmMainTop As Integer
    Public ConfigAllowAutoUpdate As Boolean

    Public Sub LoadSettings()
        XML.CurrXML = ConfigXML

        ConfigRecentLanguageFile = XML.GetXMLVal("Settings", "LanguageFile", "")
        ConfigAllowAutoUpdate = XML.GetXMLVal("Settings", "AllowAutoUpdate", True)

        ' When no position is saved, the fallback is computed: a 1920x1040 working area gives Left
        ' 644 and Top 284.
        ConfigFrmMainLeft = XML.GetXMLVal("Settings", "FrmMainLeft", CStr(Screen.PrimaryScreen.WorkingArea.Width / 2 - 316))
        ConfigFrmMainTop = XML.GetXMLVal("Settings", "FrmMainTop", CStr(Screen.PrimaryScreen.WorkingArea.Height / 2 - 236))
    End Sub

    Public Sub SaveSettings()
        XML.CurrXML = ConfigXML

        XML.SaveXMLVal("Settings", "LanguageFile", ConfigRecentLanguageFile)
        XML.SaveXMLVal("Settings", "AllowAutoUpdate", CStr(ConfigAllowAutoUpdate))
        XML.SaveXMLVal("Settings", "FrmMainTop", CStr(ConfigFrmMainTop))
        XML.SaveXMLVal("Settings", "FrmMainLeft", CStr(ConfigFrmMainLeft))
    End Sub
End Module
