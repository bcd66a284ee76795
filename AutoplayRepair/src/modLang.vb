''' <summary>
''' Interface text with built-in English defaults, which LoadLanguageFile overwrites from a language
''' XML file.
''' </summary>
Public Module modLang

    ''' <summary>
    ''' Set once when the module initialises, from Application.StartupPath. The trailing backslash
    ''' lets a caller append a bare file name, e.g. "de.xml" gives StartupPath\Lang\de.xml, without
    ''' adding a separator.
    ''' </summary>
    Public LanguageDir As String = Application.StartupPath & "\Lang\"
    ''' <summary>
    ''' Stays Nothing until LoadLanguageFile runs. After that it holds the argument of the most
    ''' recent call, so after a second load it names only the second file.
    ''' </summary>
    Public LanguageXML As String

    ''' <summary>
    ''' LoadLanguageFile never assigns App_Title or App_Version, so both keep these values whichever
    ''' language file is loaded.
    ''' </summary>
    Public App_Title As String = "Autoplay Repair"
    ''' <summary>
    ''' Must stay declared above LngFile_Version, which copies it when the module initialises.
    ''' </summary>
    Public App_Version As String = "2.2.2"

    ''' <summary>
    ''' These stand in when a language file has no Main or Author entries.
    ''' </summary>
    Public LngFile_Language As String = "English"
    ''' <summary>
    ''' Starts as a copy of App_Version and is then overwritten by the Main/Version entry of a
    ''' loaded file. Afterwards the two can differ, and reassigning either one leaves the other
    ''' unchanged.
    ''' </summary>
    Public LngFile_Version As String = App_Version
    ''' <summary>
    ''' AboutBy reads this default when the module initialises. A later change to this field, from a
    ''' language file or from code, does not reach AboutBy.
    ''' </summary>
    Public LngFile_Author_Name As String = "Jordan Sample"
    Public LngFile_Author_Location As String = "Germany"
    Public LngFile_Author_Mail As String = "jordan@sample.example"
    Public LngFile_Author_Website As String = "http://www.sample.example"

    ''' <summary>
    ''' Read back from the General section under keys spelled exactly like these two field names.
    ''' </summary>
    Public Tasks As String = "Tasks"
    Public Details As String = "Details"

    ''' <summary>
    ''' Each Task_ caption is looked up in General under a key equal to its field name. A rename
    ''' here must be matched by the key passed in LoadLanguageFile.
    ''' </summary>
    Public Task_AutoplayManager As String = "Autoplay Manager"
    Public Task_DisableAutoplay As String = "Disable Autoplay"
    Public Task_AutorunCleanup As String = "Autorun Cleanup"
    Public Task_RestoreBackup As String = "Restore Backup"
    Public Task_Settings As String = "Settings"
    Public Task_About As String = "About"

    ''' <summary>
    ''' The tips follow the same rule, with the key equal to the field name, for example
    ''' "Task_Settings_Tip".
    ''' </summary>
    Public Task_AutoplayManager_Tip As String = "Create, modify or remove unwanted or corrupted Autoplay Handlers."
    Public Task_DisableAutoplay_Tip As String = "Autoplay is enabled for these drives:"
    Public Task_AutorunCleanup_Tip As String = "Simply use Drag & Drop to move entries into different sections."
    Public Task_RestoreBackup_Tip As String = "Restore Backups of Registry sections if needed."
    Public Task_Settings_Tip As String = "Customize Autoplay Repair."
    Public Task_About_Tip As String = "Some information on Autoplay Repair."

    ''' <summary>
    ''' The category labels, Unused included, also come from General, not from a section of their
    ''' own.
    ''' </summary>
    Public Handler_Category_DVD As String = "DVD"
    Public Handler_Category_AudioCD As String = "Audio CD"
    Public Handler_Category_BlankDisc As String = "Blank Disc"
    Public Handler_Category_VideoFiles As String = "Video Files"
    Public Handler_Category_AudioFiles As String = "Audio Files"
    Public Handler_Category_Images As String = "Images"
    Public Handler_Category_MixedContent As String = "Mixed Content"
    Public Handler_Category_Unused As String = "Unused"

    ''' <summary>
    ''' The two-digit suffix is part of the key, so these seven are read from
    ''' "Details_AutoplayManager_01" through "Details_AutoplayManager_07".
    ''' </summary>
    Public Details_AutoplayManager_01 As String = "Autoplay Handler created by Autoplay Repair."
    Public Details_AutoplayManager_02 As String = "Microsoft 'Open folder' Autoplay Handler."
    Public Details_AutoplayManager_03 As String = "Microsoft Autoplay Handler."
    Public Details_AutoplayManager_04 As String = "Third party Autoplay Handler."
    Public Details_AutoplayManager_05 As String = "This Autoplay Handler is not assigned to any category."
    Public Details_AutoplayManager_06 As String = "(Default Handler - Will be selected everytime the autoplay dialog appears.)"
    Public Details_AutoplayManager_07 As String = "No Autoplay Handlers assigned to this category."

    ''' <summary>
    ''' The /n markers are part of the stored text; translations should keep them where the English
    ''' text has them.
    ''' </summary>
    Public Details_DisableAutoplay_General As String = "Note: Drives which have been detected on your system are marked bold./n/nBy default Autoplay is enabled on all drives."

    ''' <summary>
    ''' Read from General, not from Messages, even though it is a note rather than a label.
    ''' </summary>
    Public Details_AutorunCleanup_General As String = "Note: All changes are applied directly to the Registry./n/nYou can create a Backup of these Autorun sections."

    ''' <summary>
    ''' Link captions for the About page, each looked up in General under its full field name.
    ''' </summary>
    Public Details_About_Website As String = "Visit Website"
    Public Details_About_Forum As String = "Visit Forum"
    Public Details_About_Feedback As String = "Give Feedback"
    Public Details_About_Donation As String = "Make a Donation"
    Public Details_About_Update As String = "Check for Updates"

    ''' <summary>
    ''' Kept apart from sDefault: this one is read from key "AutoplayHandler_Default", that one from
    ''' key "Default". A translation therefore sets each text separately.
    ''' </summary>
    Public AutoplayHandler_Default As String = "(Standard)"
    Public AutoplayHandler_New As String = "New Autoplay Handler"
    ''' <summary>
    ''' sLanguage is read from General key "Language", while LngFile_Language uses Main key
    ''' "Language". The same key name in two sections keeps the two values apart.
    ''' </summary>
    Public sCreateBackup As String = "Create Backup"
    Public sAutoUpdater As String = "Auto Updater"
    Public sApply As String = "Apply"
    Public sOK As String = "OK"
    Public sCancel As String = "Cancel"
    Public sClose As String = "Close"
    Public sDefault As String = "Default"
    Public sIcon As String = "Icon"
    Public sLanguage As String = "Language"
    Public sEdit As String = "Edit"

    ''' <summary>
    ''' File-type names, read from General keys such as "AllFiles" and "IconLibraries", each being
    ''' the field name without its leading s.
    ''' </summary>
    Public sExecutables As String = "Executables"
    Public sAllFiles As String = "All Files"
    Public sIcons As String = "Icons"
    Public sIconLibraries As String = "Icon Libraries"
    Public sLibraries As String = "Libraries"

    ''' <summary>
    ''' Read from key "General" inside section "General". CheckForUpdatesOnStartup, which has no s
    ''' prefix, keeps its whole name as the key.
    ''' </summary>
    Public sGeneral As String = "General"
    Public CheckForUpdatesOnStartup As String = "Check for Updates on start up"

    ''' <summary>
    ''' An ampersand marks the access key letter in a menu caption, so translated captions carry
    ''' their own ampersand.
    ''' </summary>
    Public mnuHandler_Edit As String = "&Modify..."
    ''' <summary>
    ''' In the default text the access key letter is S. A translation may move the ampersand to any
    ''' letter of its own caption.
    ''' </summary>
    Public mnuHandler_Default As String = "&Set as Default"
    Public mnuHandler_SendTo As String = "Send &to"
    ''' <summary>
    ''' Strings holding %s get a name filled in where they are shown, so translations must keep the
    ''' %s.
    ''' </summary>
    Public mnuHandler_New As String = "Create New in '%s'..."
    ''' <summary>
    ''' Like mnuHandler_New, this caption carries %s inside quotes but no ampersand, so the default
    ''' has no access key.
    ''' </summary>
    Public mnuHandler_Remove As String = "Remove From '%s'..."
    Public mnuHandler_Erase As String = "&Erase Completely..."

    ''' <summary>
    ''' mnuBackup_Delete and mnuAutorun_Delete share the same English default but are read from
    ''' different keys. Each menu can therefore be translated differently.
    ''' </summary>
    Public mnuBackup_Restore As String = "&Restore..."
    Public mnuBackup_View As String = "&View"
    Public mnuBackup_Delete As String = "&Delete..."
    Public mnuBackup_Explorer As String = "&Explorer"
    Public mnuBackup_Refresh As String = "Re&fresh"

    Public mnuAutorun_New As String = "&Add new..."
    Public mnuAutorun_Edit As String = "&Edit..."
    Public mnuAutorun_Delete As String = "&Delete..."
    Public mnuAutorun_Refresh As String = "&Refresh"
    Public mnuAutorun_Run As String = "&Run"
    Public mnuAutorun_Explorer As String = "E&xplorer..."
    Public mnuAutorun_CopyPath As String = "Copy Path"
    Public mnuAutorun_Properties As String = "&Properties..."
    Public mnuAutorun_Regedit As String = "Reg&edit..."
    Public mnuAutorun_Google As String = "&Google..."

    ''' <summary>
    ''' The Name and Value labels end with a colon in the default text. A translation supplies its
    ''' own colon, because nothing here appends one.
    ''' </summary>
    Public frmRegEdit_Title As String = "Edit entry"
    Public frmRegEdit_Name As String = "Name:"
    Public frmRegEdit_Value As String = "Value:"

    ''' <summary>
    ''' Title1 is the caption used when creating a handler and Title2 the one used when modifying
    ''' it. They are read from keys "Title1" and "Title2" in frmEditHandler.
    ''' </summary>
    Public frmHandlerEdit_Title1 As String = "Create new Autoplay Handler"
    Public frmHandlerEdit_Title2 As String = "Modify Autoplay Handler"
    Public frmHandlerEdit_Action As String = "Action"
    Public frmHandlerEdit_Provider As String = "Provider"
    Public frmHandlerEdit_Application As String = "Application"
    Public frmHandlerEdit_Arguments As String = "Arguments"
    Public frmHandlerEdit_ArgDrive As String = "Current drive"

    ''' <summary>
    ''' Unlike AboutBy, this %s is left unfilled here, both by default and after LoadLanguageFile.
    ''' </summary>
    Public AboutCompiled As String = "Compiled on %s"
    ''' <summary>
    ''' The Replace binds only to the "%s" literal, so this becomes "by", a new line, the default
    ''' author name and a new line, all fixed when the module initialises.
    ''' </summary>
    Public AboutBy As String = "by " & vbNewLine & "%s".Replace("%s", LngFile_Author_Name) & vbNewLine
    ''' <summary>
    ''' The double vbNewLine after the third sentence leaves one empty line before the freeware
    ''' notice. A translated AboutText must carry its own line breaks.
    ''' </summary>
    Public AboutText As String = _
    "A tool for managing Windows XP's Autoplay Handlers." & _
    vbNewLine & _
    "Note: It is highly recommend to create a backup of your registry before applying changes!" & _
    vbNewLine & _
    "Therefore use Autoplay Repair's internal backup facility." & _
    vbNewLine & _
    vbNewLine & _
    "This program is freeware and may be distributed freely without any limitations." & _
    vbNewLine & _
    "For personal use only."

    ''' <summary>
    ''' Marks its break before %s with /n, whereas Msg_NoSuchFile and Msg_RegKeyExists use
    ''' vbNewLine. The two styles are mixed across these messages.
    ''' </summary>
    Public Msg_ErrorOccurred As String = "An unexcepted error has occured:/n%s"
    ''' <summary>
    ''' The %s sits inside single quotes, so the filled-in name appears quoted in the message.
    ''' </summary>
    Public Msg_DeletePermanently As String = "Delete '%s' from this section permanently?"
    Public Msg_ClearDeletedEntries As String = "Clear '%s'?"
    Public Msg_HandlerErase As String = "Delete Autoplay Handler from ALL categories?"
    Public Msg_HandlerDelete As String = "Remove Autoplay Handler from '%s'?"
    ''' <summary>
    ''' Multi-line defaults join their lines with vbNewLine; a language file supplies the whole
    ''' message text instead.
    ''' </summary>
    Public Msg_RegKeyExists As String = "The Registrykey '%s' already exists!" & vbNewLine & _
                                        "Overwrite it anyway?"
    ''' <summary>
    ''' Msg_LoadingIcons, Msg_NoIconsInFile, Msg_BackupCreated, Msg_HandlerErase and
    ''' Msg_RestoreFailed contain no %s, so they are shown as stored.
    ''' </summary>
    Public Msg_LoadingIcons As String = "Loading Icons..."
    Public Msg_NoSuchFile As String = "File does not exist:" & vbNewLine & _
                                      "%s"
    Public Msg_NoIconsInFile As String = "No icons found in file."
    Public Msg_RestoreBackup As String = "Restore '%s'?"
    Public Msg_BackupCreated As String = "A backup of all relevant sections has been created."
    Public Msg_UpdateFailed As String = "Auto Update failed! Could not find '%s'." & vbNewLine & _
                                        "Please reinstall Autoplay Repair to install all missing components."
    ''' <summary>
    ''' Read back from Messages under its own name, like every Msg_ field.
    ''' </summary>
    Public Msg_RestoreFailed As String = "Could not restore entry. No information about origin available."

    ''' <summary>
    ''' Each lookup passes the field's current value as its default, so any key missing from the
    ''' file keeps the text it had. Loading a second file therefore keeps values from the first
    ''' where the second is silent, not the English defaults.
    ''' </summary>
    Public Sub LoadLanguageFile(ByVal LngFile As String)

        ' The lookups below run against this file, so it is assigned before any of them.
        LanguageXML = LngFile
        ' Main and Author hold the file's own details, separate from the interface text in
        ' General, Menus and Messages.
        LngFile_Language = XML.GetXMLValLng("Main", "Language", LngFile_Language)
        ' On the first load the default is App_Version. A file without Main/Version therefore
        ' reports the program's own version number.
        LngFile_Version = XML.GetXMLValLng("Main", "Version", LngFile_Version)
        ' AboutBy was built from the default name when the module initialised, so the author name
        ' read here never appears in AboutBy.
        LngFile_Author_Name = XML.GetXMLValLng("Author", "Name", LngFile_Author_Name)
        LngFile_Author_Location = XML.GetXMLValLng("Author", "Location", LngFile_Author_Location)
        LngFile_Author_Mail = XML.GetXMLValLng("Author", "Mail", LngFile_Author_Mail)
        LngFile_Author_Website = XML.GetXMLValLng("Author", "Website", LngFile_Author_Website)

        ' From here down to AutoplayHandler_New, every General key equals the field name it fills.
        Tasks = XML.GetXMLValLng("General", "Tasks", Tasks)
        Details = XML.GetXMLValLng("General", "Details", Details)

        Task_AutoplayManager = XML.GetXMLValLng("General", "Task_AutoplayManager", Task_AutoplayManager)
        Task_DisableAutoplay = XML.GetXMLValLng("General", "Task_DisableAutoplay", Task_DisableAutoplay)
        Task_AutorunCleanup = XML.GetXMLValLng("General", "Task_AutorunCleanup", Task_AutorunCleanup)
        Task_RestoreBackup = XML.GetXMLValLng("General", "Task_RestoreBackup", Task_RestoreBackup)
        Task_Settings = XML.GetXMLValLng("General", "Task_Settings", Task_Settings)
        Task_About = XML.GetXMLValLng("General", "Task_About", Task_About)

        Task_AutoplayManager_Tip = XML.GetXMLValLng("General", "Task_AutoplayManager_Tip", Task_AutoplayManager_Tip)
        Task_DisableAutoplay_Tip = XML.GetXMLValLng("General", "Task_DisableAutoplay_Tip", Task_DisableAutoplay_Tip)
        Task_AutorunCleanup_Tip = XML.GetXMLValLng("General", "Task_AutorunCleanup_Tip", Task_AutorunCleanup_Tip)
        Task_RestoreBackup_Tip = XML.GetXMLValLng("General", "Task_RestoreBackup_Tip", Task_RestoreBackup_Tip)
        Task_Settings_Tip = XML.GetXMLValLng("General", "Task_Settings_Tip", Task_Settings_Tip)
        Task_About_Tip = XML.GetXMLValLng("General", "Task_About_Tip", Task_About_Tip)

        ' A file lacking one of these categories keeps the English label, or the label from an
        ' earlier loaded file, for that category alone.
        Handler_Category_DVD = XML.GetXMLValLng("General", "Handler_Category_DVD", Handler_Category_DVD)
        Handler_Category_AudioCD = XML.GetXMLValLng("General", "Handler_Category_AudioCD", Handler_Category_AudioCD)
        Handler_Category_BlankDisc = XML.GetXMLValLng("General", "Handler_Category_BlankDisc", Handler_Category_BlankDisc)
        Handler_Category_VideoFiles = XML.GetXMLValLng("General", "Handler_Category_VideoFiles", Handler_Category_VideoFiles)
        Handler_Category_AudioFiles = XML.GetXMLValLng("General", "Handler_Category_AudioFiles", Handler_Category_AudioFiles)
        Handler_Category_Images = XML.GetXMLValLng("General", "Handler_Category_Images", Handler_Category_Images)
        Handler_Category_MixedContent = XML.GetXMLValLng("General", "Handler_Category_MixedContent", Handler_Category_MixedContent)
        Handler_Category_Unused = XML.GetXMLValLng("General", "Handler_Category_Unused", Handler_Category_Unused)

        ' A file that supplies only some of the seven details leaves the others at their previous
        ' text.
        Details_AutoplayManager_01 = XML.GetXMLValLng("General", "Details_AutoplayManager_01", Details_AutoplayManager_01)
        Details_AutoplayManager_02 = XML.GetXMLValLng("General", "Details_AutoplayManager_02", Details_AutoplayManager_02)
        Details_AutoplayManager_03 = XML.GetXMLValLng("General", "Details_AutoplayManager_03", Details_AutoplayManager_03)
        Details_AutoplayManager_04 = XML.GetXMLValLng("General", "Details_AutoplayManager_04", Details_AutoplayManager_04)
        Details_AutoplayManager_05 = XML.GetXMLValLng("General", "Details_AutoplayManager_05", Details_AutoplayManager_05)
        Details_AutoplayManager_06 = XML.GetXMLValLng("General", "Details_AutoplayManager_06", Details_AutoplayManager_06)
        Details_AutoplayManager_07 = XML.GetXMLValLng("General", "Details_AutoplayManager_07", Details_AutoplayManager_07)

        ' Values read here replace the defaults that carry /n markers; the markers stay in
        ' whatever text the file supplies.
        Details_DisableAutoplay_General = XML.GetXMLValLng("General", "Details_DisableAutoplay_General", Details_DisableAutoplay_General)
        Details_AutorunCleanup_General = XML.GetXMLValLng("General", "Details_AutorunCleanup_General", Details_AutorunCleanup_General)

        Details_About_Website = XML.GetXMLValLng("General", "Details_About_Website", Details_About_Website)
        Details_About_Forum = XML.GetXMLValLng("General", "Details_About_Forum", Details_About_Forum)
        Details_About_Feedback = XML.GetXMLValLng("General", "Details_About_Feedback", Details_About_Feedback)
        Details_About_Donation = XML.GetXMLValLng("General", "Details_About_Donation", Details_About_Donation)
        Details_About_Update = XML.GetXMLValLng("General", "Details_About_Update", Details_About_Update)

        ' Read under its full field name, unlike sDefault below, which drops the s.
        AutoplayHandler_Default = XML.GetXMLValLng("General", "AutoplayHandler_Default", AutoplayHandler_Default)
        AutoplayHandler_New = XML.GetXMLValLng("General", "AutoplayHandler_New", AutoplayHandler_New)
        ' From here the keys drop the field's leading s, e.g. sCreateBackup is read from
        ' "CreateBackup".
        sCreateBackup = XML.GetXMLValLng("General", "CreateBackup", sCreateBackup)
        ' Each lookup in this block passes the field name minus its leading s as the key, e.g.
        ' sAutoUpdater is read from "AutoUpdater".
        sAutoUpdater = XML.GetXMLValLng("General", "AutoUpdater", sAutoUpdater)
        sApply = XML.GetXMLValLng("General", "Apply", sApply)
        sOK = XML.GetXMLValLng("General", "OK", sOK)
        sCancel = XML.GetXMLValLng("General", "Cancel", sCancel)
        sClose = XML.GetXMLValLng("General", "Close", sClose)
        sDefault = XML.GetXMLValLng("General", "Default", sDefault)
        sIcon = XML.GetXMLValLng("General", "Icon", sIcon)
        sLanguage = XML.GetXMLValLng("General", "Language", sLanguage)
        sEdit = XML.GetXMLValLng("General", "Edit", sEdit)
        sExecutables = XML.GetXMLValLng("General", "Executables", sExecutables)
        sAllFiles = XML.GetXMLValLng("General", "AllFiles", sAllFiles)
        sIcons = XML.GetXMLValLng("General", "Icons", sIcons)
        sIconLibraries = XML.GetXMLValLng("General", "IconLibraries", sIconLibraries)
        sLibraries = XML.GetXMLValLng("General", "Libraries", sLibraries)
        sGeneral = XML.GetXMLValLng("General", "General", sGeneral)
        CheckForUpdatesOnStartup = XML.GetXMLValLng("General", "CheckForUpdatesOnStartup", CheckForUpdatesOnStartup)

        ' Menu keys use the full field names, ampersands included in the values.
        mnuHandler_Edit = XML.GetXMLValLng("Menus", "mnuHandler_Edit", mnuHandler_Edit)
        ' The value, ampersand included, replaces the caption as a whole. A file without an
        ' ampersand yields a caption with no access key.
        mnuHandler_Default = XML.GetXMLValLng("Menus", "mnuHandler_Default", mnuHandler_Default)
        mnuHandler_SendTo = XML.GetXMLValLng("Menus", "mnuHandler_SendTo", mnuHandler_SendTo)
        mnuHandler_New = XML.GetXMLValLng("Menus", "mnuHandler_New", mnuHandler_New)
        mnuHandler_Remove = XML.GetXMLValLng("Menus", "mnuHandler_Remove", mnuHandler_Remove)
        mnuHandler_Erase = XML.GetXMLValLng("Menus", "mnuHandler_Erase", mnuHandler_Erase)

        ' The backup menu captions are read from the same Menus section, each keyed by its full
        ' field name.
        mnuBackup_Restore = XML.GetXMLValLng("Menus", "mnuBackup_Restore", mnuBackup_Restore)
        mnuBackup_View = XML.GetXMLValLng("Menus", "mnuBackup_View", mnuBackup_View)
        mnuBackup_Delete = XML.GetXMLValLng("Menus", "mnuBackup_Delete", mnuBackup_Delete)
        mnuBackup_Explorer = XML.GetXMLValLng("Menus", "mnuBackup_Explorer", mnuBackup_Explorer)
        mnuBackup_Refresh = XML.GetXMLValLng("Menus", "mnuBackup_Refresh", mnuBackup_Refresh)

        ' All ten Autorun captions are read from Menus under their full field names.
        mnuAutorun_New = XML.GetXMLValLng("Menus", "mnuAutorun_New", mnuAutorun_New)
        mnuAutorun_Edit = XML.GetXMLValLng("Menus", "mnuAutorun_Edit", mnuAutorun_Edit)
        mnuAutorun_Delete = XML.GetXMLValLng("Menus", "mnuAutorun_Delete", mnuAutorun_Delete)
        mnuAutorun_Refresh = XML.GetXMLValLng("Menus", "mnuAutorun_Refresh", mnuAutorun_Refresh)
        mnuAutorun_Run = XML.GetXMLValLng("Menus", "mnuAutorun_Run", mnuAutorun_Run)
        mnuAutorun_Explorer = XML.GetXMLValLng("Menus", "mnuAutorun_Explorer", mnuAutorun_Explorer)
        mnuAutorun_CopyPath = XML.GetXMLValLng("Menus", "mnuAutorun_CopyPath", mnuAutorun_CopyPath)
        mnuAutorun_Properties = XML.GetXMLValLng("Menus", "mnuAutorun_Properties", mnuAutorun_Properties)
        mnuAutorun_Regedit = XML.GetXMLValLng("Menus", "mnuAutorun_Regedit", mnuAutorun_Regedit)
        mnuAutorun_Google = XML.GetXMLValLng("Menus", "mnuAutorun_Google", mnuAutorun_Google)

        ' The sections are named frmEditReg and frmEditHandler, not after the field prefixes, and
        ' their keys drop those prefixes.
        frmRegEdit_Title = XML.GetXMLValLng("frmEditReg", "Title", frmRegEdit_Title)
        ' Only the last part of the field name is the key, so frmRegEdit_Name is read from "Name"
        ' in frmEditReg.
        frmRegEdit_Name = XML.GetXMLValLng("frmEditReg", "Name", frmRegEdit_Name)
        frmRegEdit_Value = XML.GetXMLValLng("frmEditReg", "Value", frmRegEdit_Value)

        ' Same rule here: the frmHandlerEdit_ prefix is dropped, e.g. frmHandlerEdit_ArgDrive is
        ' read from "ArgDrive".
        frmHandlerEdit_Title1 = XML.GetXMLValLng("frmEditHandler", "Title1", frmHandlerEdit_Title1)
        frmHandlerEdit_Title2 = XML.GetXMLValLng("frmEditHandler", "Title2", frmHandlerEdit_Title2)
        frmHandlerEdit_Action = XML.GetXMLValLng("frmEditHandler", "Action", frmHandlerEdit_Action)
        frmHandlerEdit_Provider = XML.GetXMLValLng("frmEditHandler", "Provider", frmHandlerEdit_Provider)
        frmHandlerEdit_Application = XML.GetXMLValLng("frmEditHandler", "Application", frmHandlerEdit_Application)
        frmHandlerEdit_Arguments = XML.GetXMLValLng("frmEditHandler", "Arguments", frmHandlerEdit_Arguments)
        frmHandlerEdit_ArgDrive = XML.GetXMLValLng("frmEditHandler", "ArgDrive", frmHandlerEdit_ArgDrive)

        ' The About texts sit in General, not in a section of their own.
        AboutCompiled = XML.GetXMLValLng("General", "AboutCompiled", AboutCompiled)
        ' A translated AboutBy replaces the whole default, author line included, and no name is
        ' filled in here.
        AboutBy = XML.GetXMLValLng("General", "AboutBy", AboutBy)
        ' A translated AboutText replaces all of the default lines at once.
        AboutText = XML.GetXMLValLng("General", "AboutText", AboutText)

        ' Message keys match the field names exactly.
        Msg_ErrorOccurred = XML.GetXMLValLng("Messages", "Msg_ErrorOccurred", Msg_ErrorOccurred)
        ' Read before Msg_DeletePermanently, the reverse of declaration order. Each line assigns
        ' only its own field.
        Msg_ClearDeletedEntries = XML.GetXMLValLng("Messages", "Msg_ClearDeletedEntries", Msg_ClearDeletedEntries)
        Msg_DeletePermanently = XML.GetXMLValLng("Messages", "Msg_DeletePermanently", Msg_DeletePermanently)
        Msg_HandlerErase = XML.GetXMLValLng("Messages", "Msg_HandlerErase", Msg_HandlerErase)
        Msg_HandlerDelete = XML.GetXMLValLng("Messages", "Msg_HandlerDelete", Msg_HandlerDelete)
        Msg_RegKeyExists = XML.GetXMLValLng("Messages", "Msg_RegKeyExists", Msg_RegKeyExists)
        Msg_LoadingIcons = XML.GetXMLValLng("Messages", "Msg_LoadingIcons", Msg_LoadingIcons)
        Msg_NoSuchFile = XML.GetXMLValLng("Messages", "Msg_NoSuchFile", Msg_NoSuchFile)
        Msg_NoIconsInFile = XML.GetXMLValLng("Messages", "Msg_NoIconsInFile", Msg_NoIconsInFile)
        Msg_RestoreBackup = XML.GetXMLValLng("Messages", "Msg_RestoreBackup", Msg_RestoreBackup)
        Msg_BackupCreated = XML.GetXMLValLng("Messages", "Msg_BackupCreated", Msg_BackupCreated)
        Msg_UpdateFailed = XML.GetXMLValLng("Messages", "Msg_UpdateFailed", Msg_UpdateFailed)
        ' Last lookup. When this returns, every field assigned in this procedure holds either the
        ' file's text or its previous value.
        Msg_RestoreFailed = XML.GetXMLValLng("Messages", "Msg_RestoreFailed", Msg_RestoreFailed)

    End Sub

End Module
