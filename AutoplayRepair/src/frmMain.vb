' Runs a registry tool as one window with six panels, picked from a column of link labels:
' AutoPlay handler manager, per-drive AutoRun blocking, Run/RunOnce cleanup, backup restore,
' settings and about. Main takes a named mutex so only one instance runs, loads settings and a
' language file, places the window and runs the form; Load then wires the events, builds the icon
' lists, fills the first handler tab and opens the stored panel. Handler lists are rebuilt from
' the HKLM AutoplayHandlers keys into the list box Box on every tab change and after every edit.
' Erasing a handler first exports the affected keys with regedit through Make_Backup and joins the
' exports into one .reg file with MergebackupFiles. A details area, Panel2, grows or shrinks
' through Timer1 and holds a label named "desc", whose text is kept in Panel2.Tag so each panel
' can rebuild it.
Imports System.Threading
Imports Microsoft.Win32

Public Class frmMain

    ''' <summary>
    ''' Handler list of the AutoPlay panel, created in code and placed on panel_autoplay by Main;
    ''' GetAutoplayHandlers and GetUnUsedHandlers clear and refill it with ListBoxExItem objects
    ''' that carry the handler name, its registry key and the default and unused flags.
    ''' </summary>
    Private Box As New ListBoxEx
    ''' <summary>
    ''' List of .reg files in the Backups folder; it joins panel_backup in that panel's Resize
    ''' handler and is filled by GetBackupFiles.
    ''' </summary>
    Private Box_Backup As New ListBoxEx
    ''' <summary>
    ''' CM3 is the autorun tree's menu, CM2 the backup list's menu, CM1 the seven categories merged
    ''' under CM's "sendto" item, and CM the handler list's menu; SetLabels rebuilds all their items
    ''' so their text follows the loaded language.
    ''' </summary>
    Private CM3 As New ContextMenu
    Private CM2 As New ContextMenu
    Private CM1 As New ContextMenu
    Private CM As New ContextMenu
    ''' <summary>
    ''' First holds the eight tab icons and is handed to cTab; ReadAutoplayEnabled later points this
    ''' field at a new list for LV, while cTab keeps its reference to the first list.
    ''' </summary>
    Private IconImageList As ImageList
    ''' <summary>
    ''' Regkey_Properties stores the file in Prop_File and then starts this thread, whose ShowProp
    ''' reads Prop_File.
    ''' </summary>
    Public Thread_ShowProperties As Thread
    Public Prop_File As String
    ''' <summary>
    ''' Process id of the regedit started by GoToRegKey; while it is above 0, the next GoToRegKey
    ''' call kills that process before starting a new one.
    ''' </summary>
    Private id As Integer
    ''' <summary>
    ''' Language file paths kept in the same order as the items of cbLanguages, so combo index i
    ''' maps to entry i; GetSettings adds to both at the same time.
    ''' </summary>
    Public LngFileList As New ArrayList

    <STAThread()> _
    Public Shared Sub Main()
        Dim mtx As System.Threading.Mutex
        Dim createdNew As Boolean
        Dim frm As frmMain
        Dim PanelLeft As Integer
        Dim PanelTop As Integer
        Dim PanelWidth As Integer
        Dim PanelHeight As Integer
        ' The mutex is requested with initial ownership; createdNew comes back False when another
        ' process already holds this name, and the second instance then exits without showing a
        ' window.
        mtx = New System.Threading.Mutex(True, "APR_{0820E593-0F3A-4c55-A3D1-3C23EB4FBC92}", createdNew)
        If createdNew Then
            frm = New frmMain

            With frm

                ' LoadSettings fills the Config values read below (window position, language file,
                ' auto-update); it must run before the language choice.
                LoadSettings()
                Try
                    ' With no stored language, a file is picked whose name starts the installed UI
                    ' culture's name: for the English name "German (Germany)", Lang file
                    ' "German.xml" gives the pattern "German*", which matches. The loop does not
                    ' stop, so a later match replaces an earlier one.
                    If ConfigRecentLanguageFile.Length = 0 Then
                        Dim CurrentLanguageDIaplayName As String = System.Globalization.CultureInfo.InstalledUICulture.DisplayName
                        Dim CurrentLanguageEnglishName As String = System.Globalization.CultureInfo.InstalledUICulture.EnglishName
                        Dim LanguageFiles As String() = IO.Directory.GetFiles(LanguageDir, "*.xml")
                        For Each file As String In LanguageFiles
                            If CurrentLanguageDIaplayName Like IO.Path.GetFileNameWithoutExtension(file) + "*" _
                                Or CurrentLanguageEnglishName Like IO.Path.GetFileNameWithoutExtension(file) + "*" Then
                                ConfigRecentLanguageFile = file
                            End If
                        Next
                    End If
                    ' Whatever was chosen, a path that does not exist, or any exception such as a
                    ' missing language folder, falls back to the default language file.
                    If Not IO.File.Exists(ConfigRecentLanguageFile) Then _
                    ConfigRecentLanguageFile = ConfigDefaultLanguageFile
                Catch ex As Exception
                    ConfigRecentLanguageFile = ConfigDefaultLanguageFile
                End Try
                ' Loaded before the form's Load event, which calls SetLabels with the strings of
                ' this file.
                LoadLanguageFile(ConfigRecentLanguageFile)

                ' The form paints itself; double buffering with all painting in WM_PAINT avoids
                ' flicker on resize.
                .SetStyle(ControlStyles.UserPaint Or _
    ControlStyles.ResizeRedraw Or _
    ControlStyles.AllPaintingInWmPaint Or _
    ControlStyles.DoubleBuffer, True)

                ' Box has no designer entry, so it is added to panel_autoplay here and brought in
                ' front of cTab so the list draws over the tab page.
                .Box.TabIndex = 0
                .panel_autoplay.Controls.Add(.Box)
                .Box.Location = New Point(0, 0)
                .cTab.SendToBack()
                .Box.BringToFront()

                ' ensure that window is at visible, even if the screen resoluton has changed

                Dim CurrentScreen As Rectangle = Screen.PrimaryScreen.WorkingArea
                ' The window is fixed at 632 by 472; a stored position that would push it past the
                ' right or bottom edge of the working area is pulled back. PanelWidth and
                ' PanelHeight are not assigned until below, so here they add 0: with Right 1280
                ' and Left 900, 900 + 632 > 1280 gives Left 648.
                If ConfigFrmMainLeft + 632 > CurrentScreen.Right Then _
                    ConfigFrmMainLeft = CurrentScreen.Right - 632 - PanelWidth
                If ConfigFrmMainTop + 472 > CurrentScreen.Bottom Then _
                    ConfigFrmMainTop = CurrentScreen.Bottom - 472 - PanelHeight
                ' The top and left clamps run last, so on a screen smaller than the window the
                ' top-left corner stays visible.
                If ConfigFrmMainTop < CurrentScreen.Top Then ConfigFrmMainTop = CurrentScreen.Top
                If ConfigFrmMainLeft < CurrentScreen.Left Then ConfigFrmMainLeft = CurrentScreen.Left

                .Location = New Point(ConfigFrmMainLeft, ConfigFrmMainTop)
                .Size = New Size(632, 472)
                .LL_Autoplay.Focus()

                ' set all panels/controls to correct position
                PanelLeft = 200
                ' Content panels sit right of the 200-pixel navigation column and below the header
                ' label; a client width of 624 gives panels 424 wide.
                PanelTop = frm.lblHead.Height
                PanelWidth = frm.ClientRectangle.Width - PanelLeft
                PanelHeight = frm.ClientRectangle.Height - PanelTop

                ' All six panels share these bounds; ShowNormalPanel only changes which one is
                ' visible and in front.
                .panel_about.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_autoplay.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_autorun.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_disable.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_settings.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_backup.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)


            End With

            ' mtx is used again by ReleaseMutex after Run returns, so the named mutex stays held
            ' for the whole life of the window.
            GC.KeepAlive(mtx)
            Application.EnableVisualStyles()
            Application.Run(frm)
            mtx.ReleaseMutex()
        Else
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Saves the Config values, including the position frmMain_Move keeps up to date.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSettings()
    End Sub

    ''' <summary>
    ''' The order matters: SetLabels builds the menus that the handlers below show, the icon list
    ''' must exist before cTab gets it, and the first tab is filled before the stored panel is
    ''' opened.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetLabels()

        ' TV uses CM3 directly; Box and Box_Backup show their menus from their MouseUp handlers
        ' instead.
        TV.ContextMenu = CM3

        ' Box and Box_Backup are created in code, so their events are wired with AddHandler rather
        ' than Handles.
        AddHandler Box.DoubleClick, AddressOf Box_OnDoubleClick
        AddHandler Box.MouseUp, AddressOf Box_OnMouseUp
        AddHandler Box.KeyDown, AddressOf Box_OnKeyDown
        AddHandler Box.SelectedIndexChanged, AddressOf On_BoxSelectedIndexChanged

        AddHandler CM.Popup, AddressOf CM_OnPopup
        AddHandler CM3.Popup, AddressOf CM3_OnPopup

        Box_Backup.IntegralHeight = False
        Box_Backup.TabIndex = 0
        AddHandler Box_Backup.DoubleClick, AddressOf Box_Backup_OnDoubleClick
        AddHandler Box_Backup.MouseUp, AddressOf Box_Backup_OnMouseUp
        AddHandler Box_Backup.KeyDown, AddressOf Box_Backup_OnKeyDownClick

        ' All six navigation labels share two handlers; the panel to open is read from each
        ' label's LinkData, set in SetLabels.
        AddHandler LL_Autoplay.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_Disable.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_Autorun.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_Backup.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_Settings.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_About.MouseDown, AddressOf LL_Navigation_MouseDown

        AddHandler LL_Autoplay.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_Disable.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_Autorun.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_Backup.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_Settings.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_About.KeyDown, AddressOf LL_Navigation_KeyDown

        ' save to our icon collection 
        SaveIconsToImageList()

        ' create images for autorun treeview-control 
        SetAutorunsImageList()

        ' read all handlers for the first tab 
        GetAutoplayHandlers(cTab.SelectedIndex)

        ' Selecting the first item raises On_BoxSelectedIndexChanged, which fills the description.
        If Box.Items.Count > 0 Then Box.SelectedIndex = 0

        cTab.ImageList = IconImageList

        ' Tab i gets image i; the eight images added by SaveIconsToImageList follow the eight tab
        ' pages in order.
        For i As Integer = 0 To cTab.TabCount - 1
            cTab.TabPages(i).ImageIndex = i            ' icons 
        Next

        ' Setting folder will be created, if it does not already exist 
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True).CreateSubKey("APR")

        ' Panel_Index holds the panel to open; LL_ShowPanel updates it on every navigation.
        ShowNormalPanel(Panel_Index)

        ' The update thread starts only when the stored setting allows it.
        If ConfigAllowAutoUpdate = True Then thread_StartUpdateApp()

    End Sub

    ''' <summary>
    ''' Only a normal-state, already created window updates the stored position, so the off-screen
    ''' coordinates of a minimized window and the placement done in Main before creation are not
    ''' saved.
    ''' </summary>
    Private Sub frmMain_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move
        If Me.WindowState = FormWindowState.Normal AndAlso Me.Created Then
            ConfigFrmMainLeft = Me.Left
            ConfigFrmMainTop = Me.Top
        End If
    End Sub

    'load language into all labels 
    Sub SetLabels()

        ' Called from Load and again after a language is applied, so every list and menu below is
        ' cleared and rebuilt rather than appended to.
        panel_autoplay.Text = Task_AutoplayManager
        panel_disable.Text = Task_DisableAutoplay
        panel_autorun.Text = Task_AutorunCleanup
        panel_backup.Text = Task_RestoreBackup
        panel_settings.Text = Task_Settings
        panel_about.Text = Task_About

        LL_Autoplay.Text = Task_AutoplayManager
        LL_Disable.Text = Task_DisableAutoplay
        LL_Autorun.Text = Task_AutorunCleanup
        LL_Backup.Text = Task_RestoreBackup
        LL_Settings.Text = Task_Settings
        LL_About.Text = Task_About

        LL_Autoplay.Links.Clear()
        LL_Disable.Links.Clear()
        LL_Autorun.Links.Clear()
        LL_Backup.Links.Clear()
        LL_Settings.Links.Clear()
        LL_About.Links.Clear()

        ' LL_ShowPanel reads Links(0).LinkData as the panel number; clearing first keeps the link
        ' at index 0 after a language change. Settings gets 5 and About 4, so the order on screen
        ' differs from the number order.
        LL_Autoplay.Links.Add(0, Len(LL_Autoplay.Text), 0)
        LL_Disable.Links.Add(0, Len(LL_Disable.Text), 1)
        LL_Autorun.Links.Add(0, Len(LL_Autorun.Text), 2)
        LL_Backup.Links.Add(0, Len(LL_Backup.Text), 3)
        LL_Settings.Links.Add(0, Len(LL_Settings.Text), 5)
        LL_About.Links.Add(0, Len(LL_About.Text), 4)

        ' Tab order is fixed: pages 0 to 6 are the categories that GetHandlerCategoryKeyName maps,
        ' and page 7 is the unused-handler tab that GetAutoplayHandlers recognises as TabCount -
        ' 1.
        cTab.TabPages(0).Text = Handler_Category_AudioFiles
        cTab.TabPages(1).Text = Handler_Category_Images
        cTab.TabPages(2).Text = Handler_Category_VideoFiles
        cTab.TabPages(3).Text = Handler_Category_MixedContent
        cTab.TabPages(4).Text = Handler_Category_AudioCD
        cTab.TabPages(5).Text = Handler_Category_DVD
        cTab.TabPages(6).Text = Handler_Category_BlankDisc
        cTab.TabPages(7).Text = Handler_Category_Unused

        gbxLanguage.Text = sLanguage
        gbxUpdate.Text = sAutoUpdater
        chxUpdate.Text = CheckForUpdatesOnStartup
        cmdApplyLanguage.Text = sApply
        cmdEditLanguage.Text = sEdit

        cmd_panel_disable_Apply.Text = sApply
        cmd_panel_disable_Default.Text = sDefault

        ' The header's Tag gets the settings caption, since this also runs from the settings panel
        ' after a language change; ShowNormalPanel replaces it with the caption of each panel it
        ' opens.
        lblHead.Tag = panel_settings.Text
        lblTasks.Refresh()
        lblDetails.Refresh()
        lblHead.Refresh()
        panel_settings.Refresh()

        Dim i As Integer

        'context menu 
        With CM.MenuItems
            ' CM_OnClick and CM_OnPopup find items by Name, so the names must stay fixed while the
            ' texts follow the language.
            .Clear()
            .Add(mnuHandler_Edit, New System.EventHandler(AddressOf CM_OnClick)).Name = "edit"
            .Add(mnuHandler_Default, New System.EventHandler(AddressOf CM_OnClick)).Name = "default"
            .Add("-").Name = "sep1"
            .Add(mnuHandler_New, New System.EventHandler(AddressOf CM_OnClick)).Name = "new"
            .Add(mnuHandler_SendTo, New System.EventHandler(AddressOf CM_OnClick)).Name = "sendto"
            .Add("-").Name = "sep2"
            .Add(mnuHandler_Remove, New System.EventHandler(AddressOf CM_OnClick)).Name = "remove"
            .Add(mnuHandler_Erase, New System.EventHandler(AddressOf CM_OnClick)).Name = "erase"
        End With
        ' A default menu item is drawn in bold; edit is also what double-click and Enter do.
        CM.MenuItems("edit").DefaultItem = True

        'context menu 1 
        With CM1.MenuItems
            .Clear()
            ' These items have no names: CM1_OnClick uses each item's Index as the category
            ' number, so their order must match tabs 0 to 6, and the unused tab has no entry.
            .Add(Handler_Category_AudioFiles, New System.EventHandler(AddressOf CM1_OnClick))
            .Add(Handler_Category_Images, New System.EventHandler(AddressOf CM1_OnClick))
            .Add(Handler_Category_VideoFiles, New System.EventHandler(AddressOf CM1_OnClick))
            .Add(Handler_Category_MixedContent, New System.EventHandler(AddressOf CM1_OnClick))
            .Add(Handler_Category_AudioCD, New System.EventHandler(AddressOf CM1_OnClick))
            .Add(Handler_Category_DVD, New System.EventHandler(AddressOf CM1_OnClick))
            .Add(Handler_Category_BlankDisc, New System.EventHandler(AddressOf CM1_OnClick))
        End With
        ' MergeMenu places copies of CM1's items under "sendto"; CM_OnPopup reaches them through
        ' sendto's own MenuItems by position, and their Index is that position.
        CM.MenuItems("sendto").MergeType = MenuMerge.Add
        CM.MenuItems("sendto").MergeMenu(CM1)
        For i = 0 To CM1.MenuItems.Count - 1
            CM1.MenuItems(i).RadioCheck = True
        Next

        'context menu 2 
        With CM2.MenuItems
            .Clear()
            ' CM2_OnClick dispatches on Index, not Name, so restore, view and delete must stay at
            ' 0 to 2, the separator at 3, and folder and refresh at 4 and 5.
            .Add(mnuBackup_Restore, New System.EventHandler(AddressOf CM2_OnClick)).Name = "restore"
            .Add(mnuBackup_View, New System.EventHandler(AddressOf CM2_OnClick)).Name = "view"
            .Add(mnuBackup_Delete, New System.EventHandler(AddressOf CM2_OnClick)).Name = "delete"
            .Add("-").Name = "sep1"
            .Add(mnuBackup_Explorer, New System.EventHandler(AddressOf CM2_OnClick)).Name = "folder"
            .Add(mnuBackup_Refresh, New System.EventHandler(AddressOf CM2_OnClick)).Name = "refresh"
        End With
        CM2.MenuItems(0).DefaultItem = True


        'context menu 3 
        With CM3.MenuItems
            .Clear()

            ' CM3_OnClick and CM3_OnPopup find these items by Name.
            .Add(mnuAutorun_Edit, New System.EventHandler(AddressOf CM3_OnClick)).Name = "edit"
            .Add(mnuAutorun_New, New System.EventHandler(AddressOf CM3_OnClick)).Name = "add"
            .Add(mnuAutorun_Delete, New System.EventHandler(AddressOf CM3_OnClick)).Name = "delete"

            .Add("-").Name = "sep1"

            .Add(mnuAutorun_Regedit, New System.EventHandler(AddressOf CM3_OnClick)).Name = "regedit"
            .Add(mnuAutorun_Explorer, New System.EventHandler(AddressOf CM3_OnClick)).Name = "explorer"
            .Add(mnuAutorun_Run, New System.EventHandler(AddressOf CM3_OnClick)).Name = "run"
            .Add(mnuAutorun_CopyPath, New System.EventHandler(AddressOf CM3_OnClick)).Name = "copyfile"
            .Add(mnuAutorun_Google, New System.EventHandler(AddressOf CM3_OnClick)).Name = "google"
            .Add(mnuAutorun_Properties, New System.EventHandler(AddressOf CM3_OnClick)).Name = "properties"

            .Add("-").Name = "sep2"
            .Add(mnuAutorun_Refresh, New System.EventHandler(AddressOf CM3_OnClick)).Name = "refresh"

        End With
        CM3.MenuItems("edit").DefaultItem = True
    End Sub

    Sub SetAutorunsImageList()

        ' The tree's image indices are 0 "no", 1 "yes", 2 and 3 as marked, and 4 the folder used
        ' by the root nodes; AutorunEntry.SetIconIndex picks among them. When regedit's icon
        ' cannot be read, "yes" uses the same image as "no".
        Dim icon_yes As Icon = GetIcon(RegEditPath, 0, IconSize.Small)
        If icon_yes Is Nothing Then icon_yes = GetIcon(Shell32Path, 2, IconSize.Small)

        Dim IL As New ImageList
        With IL
            .ImageSize = New Size(16, 16)
            .ColorDepth = ColorDepth.Depth32Bit
            .Images.Add(GetIcon(Shell32Path, 2, IconSize.Small))      ' no 
            .Images.Add(icon_yes)                                    ' yes 
            .Images.Add(GetIcon(Shell32Path, 31, IconSize.Small))     ' (reserved) 
            .Images.Add(GetIcon(Shell32Path, 32, IconSize.Small))     ' (register key) 
            .Images.Add(GetIcon(Shell32Path, 3, IconSize.Small))      ' folder icon 
        End With
        TV.ImageList = IL

    End Sub

    Sub SaveIconsToImageList()

        ' Each image here belongs to the tab page with the same index; Load assigns the list to
        ' cTab.
        IconImageList = New ImageList

        With IconImageList
            .ColorDepth = ColorDepth.Depth32Bit
            .ImageSize = New Size(16, 16)
            .Images.Add(GetIcon(Shell32Path, 116, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 117, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 115, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 118, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 40, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 113, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 181, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 32, IconSize.Small))
        End With
    End Sub

    ''' <summary>
    ''' Builds the description for the selected handler, keeps it in Panel2.Tag so
    ''' ShowDetailsAutoPlay can rebuild the label after a panel change, and updates the current
    ''' "desc" label right away.
    ''' </summary>
    Sub On_BoxSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim EventHandlerName As String
        Dim Text As String
        Dim lbItem As ListBoxExItem = Box.SelectedItem

        If lbItem Is Nothing Then
            Exit Sub
        Else
            ' The tests below run in a fixed order: the custom prefix first, then the exact name
            ' MSOpenFolder, then any name starting with "MS"; MSOpenFolder must come before "MS*",
            ' which it also matches. Text starts as Nothing, which VB's += treats as an empty
            ' string.
            EventHandlerName = lbItem.EventHandlerName
        End If

        'select the description 
        If EventHandlerName Like "AutoPlayCustomHandler_*" Then

            Text += Details_AutoplayManager_01

        ElseIf EventHandlerName = "MSOpenFolder" Then

            Text += Details_AutoplayManager_02

        ElseIf EventHandlerName Like "MS*" Then

            Text += Details_AutoplayManager_03

        Else

            Text += Details_AutoplayManager_04

        End If

        ' this handler is not used 
        If lbItem.UnUsed = True Then _
            Text += " " & Details_AutoplayManager_05

        ' this handler is default 
        If lbItem.DefaultItem = True Then _
            Text += ControlChars.NewLine + " " + Details_AutoplayManager_06


        ' save text to display it later during the ShowDetailsAutoPlay()-call 
        Panel2.Tag = Text
        ShowDescription(Text)

    End Sub

    Function GetStringID(ByVal File As String) As String
        Dim x As Integer = InStr(File, ",")
        Dim y As String = File.Substring(x).Replace("-", "")
        Return y
    End Function

    Function GetPath(ByVal File As String) As String
        Dim x As Integer = InStr(File, ",")
        Dim y As String = File.Substring(0, x - 1).Replace("@", "")
        y = IO.Path.GetFileName(y)
        Return y
    End Function

    ''' <summary>
    ''' Lists handlers that no category references: every value name under each EventHandlers
    ''' category is collected in lower case, then each Handlers subkey not in that list is added
    ''' with UnUsed set. DefaultHandler is never assigned, so no item on this tab is marked default.
    ''' </summary>
    Sub GetUnUsedHandlers()

        ' Lower-cased entries let Contains match names that differ only in case.
        Dim List As ArrayList = New ArrayList                   ' list of used handlers 
        Dim DefaultHandler As String                            ' default handler for this catagory 
        Dim Handlers() As String                                ' handlers in catagory 
        Dim keyName As String                                   ' name of single handler HKLM..HANDLERS\keyName 
        Dim keyList As String()                                 ' list of all handlers 
        Dim ValueList As String()
        Dim TempHandler As String
        Dim i As Integer
        Dim k As Integer

        ' A missing Handlers key leaves the list empty.
        If Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers", True) Is Nothing Then
            Handlers = New String() {}
        Else
            Handlers = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers", True).GetSubKeyNames
        End If

        ' get all handlers and save to list
        keyList = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers", True).GetSubKeyNames
        For i = 0 To keyList.Length - 1
            keyName = keyList(i)
            ValueList = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" + keyName, True).GetValueNames
            For k = 0 To ValueList.Length - 1
                TempHandler = ValueList(k)
                List.Add(TempHandler.ToLower)
            Next
        Next
        ' BeginUpdate and EndUpdate stop Box from redrawing while it is cleared and refilled.
        Box.BeginUpdate()
        Box.Items.Clear()

        ' read all unused handlers and save to "Box" Listbox 
        For Each Handler As String In Handlers
            ' These four built-in handlers are never listed as unused, even when no category
            ' references them. Names compare without case, as the registry's do.
            If Not Handler.ToLower = "msprompteachtime" And Not Handler.ToLower = "msprompteachtimenocontent" _
            And Not Handler.ToLower = "mstakenoaction" And Not Handler.ToLower = "msshaudiodevhandler" Then
                If Not List.Contains(Handler.ToLower) Then
                    ' GetEventHandlerInfo adds the item to Box itself.
                    GetEventHandlerInfo(Handler, True, DefaultHandler)
                End If
            End If
        Next
        Box.EndUpdate()

    End Sub

    ''' <summary>
    ''' Fills Box for one tab: the value names of the category key are the handler names, and each
    ''' is resolved by GetEventHandlerInfo. It runs on tab changes, after edits, after deletions and
    ''' on F5.
    ''' </summary>
    Sub GetAutoplayHandlers(ByVal EventhandlerIndex As _EventHandlers)

        ' With eight tabs, index 7 is the last one and shows the unused handlers instead of a
        ' category.
        If EventhandlerIndex = cTab.TabCount - 1 Then
            GetUnUsedHandlers()
            Exit Sub
        End If

        Dim CatagoryName As String = GetHandlerCategoryKeyName(EventhandlerIndex) ' name of current category 
        ' The name from HKCU EventHandlersDefaultSelection is compared with each handler name in
        ' GetEventHandlerInfo to mark the default item.
        Dim DefaultHandler As String = GetDefaultHandler(CatagoryName)  ' default handler for this catagory 
        Dim Handlers() As String                                        ' handlers in catagory 

        ' A category that is missing from the registry shows an empty list instead of failing.
        ' Every routine opens a category key by one name, without a trailing "\": Mono's registry
        ' keeps the values of the two spellings apart.
        If Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" & CatagoryName, True) Is Nothing Then
            Handlers = New String() {}
        Else
            Handlers = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" & CatagoryName, True).GetValueNames
        End If
        Box.BeginUpdate()
        Box.Items.Clear()
        For Each Handler As String In Handlers
            GetEventHandlerInfo(Handler, False, DefaultHandler)
        Next
        Box.EndUpdate()
    End Sub

    Sub GetEventHandlerInfo(ByVal EventHandlerProviderName As String, ByVal UnUsed As Boolean, ByVal DefaultHandler As String)

        ' The three "<Missing...>" values are fallbacks; sDefaultIcon also serves as the marker
        ' that no DefaultIcon value exists.
        Dim sDefaultAction As String = "<Missing Action>"   ' action used when none can be read 
        Dim TempStr() As String                         ' StringID 
        Dim sIconFile As String = "<Missing Provider>"  ' path to provider 
        Dim RegKey_Handler As Microsoft.Win32.RegistryKey   ' handler-object 
        Dim sProvider As String
        Dim sDefaultIcon As String = "<Missing>"
        ' Indirect strings are looked up only in this folder, built from the SystemRoot variable.
        Dim sSystemPath As String = Environment.GetEnvironmentVariable("SystemRoot") & "\System32\" ' system-32 folder 
        Dim iIconIndex As Integer = 0   ' iconindex 
        Dim lbItem As ListBoxExItem  ' listboxItem 
        Dim TempStr2 As String
        Dim sAction As String           ' action of handler 
        Dim sIcon As String             ' icon of handler 

        ' get registry key 
        Try

            ' create listbox-item with icon 
            sDefaultAction = "<" & EventHandlerProviderName & ">"
            ' Opened writable; the key object is stored on the item so edits and deletions can use
            ' it later. A missing key leaves the placeholders.
            RegKey_Handler = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\" & EventHandlerProviderName, True)
            If Not RegKey_Handler Is Nothing Then
                ' GetValue returns the default when the value is absent, so a handler without
                ' Action shows "<HandlerName>".
                sAction = RegKey_Handler.GetValue("Action", sDefaultAction)     ' get action 
                sProvider = RegKey_Handler.GetValue("Provider", sIconFile)      ' get provider 
                sIcon = RegKey_Handler.GetValue("DefaultIcon", sDefaultIcon)    ' get icon 
                ' get Stringfile 
                Try
                    ' For a value such as "@x.dll,-7", GetPath gives "x.dll", joined to System32,
                    ' and GetStringID gives "7"; any failure there falls back to the placeholder
                    ' text.
                    If sProvider Like "@*" Then
                        TempStr2 = sSystemPath + GetPath(sProvider)
                        sProvider = GetStringFromDLL(TempStr2, GetStringID(sProvider))
                    End If
                Catch ex As Exception
                    sProvider = sIconFile
                End Try

                ' get action 
                Try
                    If sAction Like "@*" Then
                        TempStr2 = sSystemPath + GetPath(sAction)
                        sAction = GetStringFromDLL(TempStr2, GetStringID(sAction))
                    End If
                Catch ex As Exception
                    sAction = sDefaultAction
                End Try

            Else
                sAction = sDefaultAction
                sProvider = sIconFile
                sIcon = sDefaultIcon
            End If

            ' use default icon if no custom icon is set 
            If sIcon = sDefaultIcon Then
                ' Without a DefaultIcon value, a fixed icon from shell32 is used.
                ReDim TempStr(1)
                TempStr(0) = Shell32Path
                TempStr(1) = -338
            Else
                ' Quotes are stripped and the rest split on commas: "C:\a.exe,3" gives file
                ' "C:\a.exe" and index 3, and a value with no comma gives index 0.
                sIcon = sIcon.Replace("""", "")
                ' get iconfile 
                TempStr = sIcon.Split(",")
            End If


            ' set icon-index 
            If TempStr.Length = 1 Then
                iIconIndex = 0
            Else
                ' The text is converted to Integer; a part that is not a number throws, and the
                ' handler is dropped.
                iIconIndex = TempStr(1)
            End If

            ' save to listboxItem 
            lbItem = New ListBoxExItem(sAction, "", Nothing, GetIcon(TempStr(0), iIconIndex, IconSize.Large), sProvider)
            ' These raw fields are read later by frmEditHandler through SelItem and by the delete
            ' routines.
            With lbItem
                .UnUsed = UnUsed
                .EventHandlerName = EventHandlerProviderName
                .regkey_Handler = RegKey_Handler
                .sAction = sAction
                .sProvider = sProvider
                .sIconFile = TempStr(0)
                .sIconIndex = iIconIndex
            End With

            ' set default item 
            If DefaultHandler = EventHandlerProviderName Then
                ' A handler is the default only when its name equals the stored name exactly; the
                ' text gets the localized suffix and the item keeps a writable HKCU key for
                ' changing the default.
                lbItem.DefaultItem = True
                lbItem.Text += " " + AutoplayHandler_Default
                lbItem.regkey_DefaultHandler = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\", True)
            End If

            ' add open-folder option at top of the list
            If lbItem.EventHandlerName = "MSOpenFolder" Then

                ' Inserting at 0 keeps MSOpenFolder first whatever order the registry returns.
                Box.Items.Insert(0, lbItem)
            Else

                Box.Items.Add(lbItem)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the HKCU key is missing and "" when the category has no value; neither
    ''' equals a handler name in GetEventHandlerInfo.
    ''' </summary>
    Function GetDefaultHandler(ByVal EventhandlerTYPEname As String) As String
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\", True)
        If RegKey Is Nothing Then
            Return Nothing
        Else
            Return RegKey.GetValue(EventhandlerTYPEname, "")
        End If
    End Function

    ''' <summary>
    ''' Opens frmEditHandler as a modal dialog for adding or editing. The handler reaches the form
    ''' through the shared SelItem; after OK the tab is reloaded and the edited item, or the last
    ''' item after an add, is selected again.
    ''' </summary>
    Function ShowMsgBox(ByVal regkey_ofHandler As Microsoft.Win32.RegistryKey, ByVal Title As String, ByVal CreateMode As Boolean)

        Dim lbItem As ListBoxExItem = Box.SelectedItem
        Dim frmEdit As frmEditHandler = New frmEditHandler
        Dim SelectedIndex As Integer = Box.SelectedIndex

        ' save handler for the frmEditHandler-Form 
        SelItem = lbItem

        With frmEdit
            ' set form properties
            .CreateMode = CreateMode            ' when createmode is true, then set "SelItem" to "nothing" 
            ' In create mode SelItem is cleared, so the form starts without handler data.
            If CreateMode = True Then SelItem = Nothing

            If Not lbItem Is Nothing Then _
                .Icon = lbItem.Icon             ' set correct icon 

            ' Tells the form which category tab is active.
            .HandlerIndex = cTab.SelectedIndex  ' set correct tabindex 
            .Text = Title                       ' set properties 
            ' Centres the dialog on the client area, 20 pixels below the form's top: Left 100,
            ' client width 624 and dialog width 400 give x = 100 + 312 - 200 = 212.
            .Location = New Point(Me.Left + (Me.ClientRectangle.Width / 2 - frmEdit.Width / 2), Me.Top + 20)

            ' if result =ok then refresh the list 
            If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then

            Else
                ' Load all handlers into listbox 
                GetAutoplayHandlers(cTab.SelectedIndex)

                ' The reload rebuilt every item, so the selection is set again by index.
                If CreateMode = True Then
                    If Box.Items.Count > 0 Then Box.SelectedIndex = Box.Items.Count - 1
                Else
                    Box.SelectedIndex = SelectedIndex
                End If
                panel_autoplay.Focus()
                cTab.Focus()
                Box.Focus()
            End If
        End With

    End Function

    ''' <summary>
    ''' Does nothing until the form is created, so tab changes before then don't read the registry.
    ''' </summary>
    Sub LoadTab()
        If Not Me.Created Then Exit Sub

        ' search autoplay handler 
        ShowDescription(Details_AutoplayManager_07)     ' AutoPlay Manager..
        ' Box is placed 34 pixels below the top of the selected tab page and made as tall as the
        ' page.
        Box.Top = cTab.SelectedTab.Top + 34
        Box.Height = cTab.SelectedTab.Height
        GetAutoplayHandlers(cTab.SelectedIndex)
        Box.Focus()
        If Box.Items.Count > 0 Then
            Box.SelectedIndex = 0
        End If
    End Sub

    Private Sub cTab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cTab.SelectedIndexChanged
        'check the content of the choosen tab 
        LoadTab()
    End Sub

    ''' <summary>
    ''' Writes the NoDriveAutoRun mask: bit n is set when drive letter n (A = 0) is unchecked. With
    ''' 26 items and only C: unchecked the text ends in "100", the value is 4, and the bytes written
    ''' are 04 00 00 00. A missing Policies\Explorer key makes OpenSubKey return Nothing, and the
    ''' resulting exception is shown by ShowErrorMsg.
    ''' </summary>
    Sub SaveAutoplayEnabled()
        Dim DrivePattern As String = ""
        Dim DriveValue As Integer
        Dim TempByteArray() As Byte = Array.CreateInstance(GetType(Byte), 4)
        Dim ms As System.IO.MemoryStream
        Dim br As System.IO.BinaryWriter
        Try
            For i As Integer = 0 To Me.LV.Items.Count - 1
                ' Not Checked becomes 1 or 0, and prepending puts item 0 (A:) in the lowest bit.
                DrivePattern = Convert.ToByte(Not LV.Items(i).Checked) & DrivePattern
            Next i
            ' Parses the 26-digit binary text; it fits an Int32.
            DriveValue = Convert.ToInt32(DrivePattern, 2)

            ms = New System.IO.MemoryStream()
            br = New System.IO.BinaryWriter(ms)
            ' BinaryWriter writes little-endian, so the first byte holds drives A to H.
            br.Write(DriveValue)            '// writes the datatype int32 into the Memorystream (4 byte)

            '// input the memorystream into the bytearray
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ms.Read(TempByteArray, 0, TempByteArray.Length)

            '// write values to "NoDriveAutoRun"
            Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", True).SetValue("NoDriveAutoRun", TempByteArray)

        Catch ex As Exception
            ShowErrorMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists all 26 letters A: to Z:; existing drives are bold with their own icon, and each item
    ''' is checked unless its bit in NoDriveAutoRun is set.
    ''' </summary>
    Sub ReadAutoplayEnabled()
        Dim Drives As String() = IO.Directory.GetLogicalDrives()
        LV.Items.Clear()
        Dim IDriveIndex As Integer
        Dim DriveIndexes As New ArrayList
        Dim asciiEncoding As New System.Text.ASCIIEncoding()
        Try
            ' A drive root such as "C:\" becomes its lower-case first byte minus 97 ('a'), so C:
            ' gives 99 - 97 = 2.
            For Each Drive As String In Drives
                '// Hier wird der Laufwerksname in dem ASCII-Code umgewandelt.
                IDriveIndex = Convert.ToByte(asciiEncoding.GetBytes(LCase(Drive)).GetValue(0)) - 97
                '// Das Ergebnis wird dann einem Array hinzugefügt.
                DriveIndexes.Add(IDriveIndex)
            Next

            ' Image 0 is the icon shared by absent drives; each present drive appends its own icon
            ' and uses the last index.
            IconImageList = New ImageList
            With IconImageList
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(16, 16)
                .Images.Add(GetIcon(Shell32Path, 109, IconSize.Small))
            End With
            LV.SmallImageList = IconImageList

            Dim tmpLvItem As ListViewItem
            ' Chr(65 + n) gives the letters A to Z.
            For currentIDriveIndex As Integer = 0 To 25

                '// Hier wird erst die Liste befüllt
                tmpLvItem = New ListViewItem(Chr(65 + currentIDriveIndex).ToString & ":\")
                ' Items start checked, meaning AutoRun is allowed, and change below only when the
                ' value exists.
                tmpLvItem.Checked = True

                Try
                    If DriveIndexes.Contains(currentIDriveIndex) Then
                        tmpLvItem.Font = New System.Drawing.Font(LV.Font, FontStyle.Bold)
                        IconImageList.Images.Add(GetDefaultIcon(tmpLvItem.Text, IconSize.Small))
                        tmpLvItem.ImageIndex = IconImageList.Images.Count - 1
                    Else
                        tmpLvItem.ImageIndex = 0
                    End If
                Catch
                    tmpLvItem.ImageIndex = 0
                End Try
                LV.Items.Add(tmpLvItem)
            Next

            '// Registryeinstellung auslesen, um das aktuellste Icon zu zeigen.
            Dim RegValueNames() As String
            ' When the value does not exist, all drives stay checked.
            RegValueNames = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer").GetValueNames()
            If Array.IndexOf(RegValueNames, "NoDriveAutoRun") >= 0 Then
                Dim tmpValue As Object = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer").GetValue("NoDriveAutoRun", "")
                ' Policies store the mask as a DWORD as often as binary; its bytes are the same mask.
                If TypeOf tmpValue Is Integer Then tmpValue = BitConverter.GetBytes(CInt(tmpValue))
                ' A value of another type fails this cast and the error is shown. BitArray numbers
                ' bits from the lowest bit of byte 0, the same layout SaveAutoplayEnabled writes:
                ' a value of 4 sets bit 2, so C: is unchecked.
                Dim tmpByteArray As Byte() = CType(tmpValue, Byte())
                Dim tmpBitArray As New Collections.BitArray(tmpByteArray)
                For currentIDriveIndex As Integer = 0 To 25
                    ' Hier wird der Wert HARD ans Programm übergeben
                    LV.Items(currentIDriveIndex).Checked = Not tmpBitArray(currentIDriveIndex)
                Next
            End If
        Catch ex As Exception
            ShowErrorMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the handler as a value with empty data to the target category; sending it to a category
    ''' that already lists it only rewrites that value.
    ''' </summary>
    Sub Sendto(ByVal EventhandlerIndex As _EventHandlers, ByVal HandlerName As String)
        Dim Category As String = GetHandlerCategoryKeyName(EventhandlerIndex)
        Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" + Category, True).SetValue(HandlerName, "")
        ' "" muss festhleten werden, da (Standard)-Eintrag nur als "" funktioniert.
    End Sub

    ''' <summary>
    ''' The clicked item's Index is the category number; the handler is added there and stays in its
    ''' current category.
    ''' </summary>
    Sub CM1_OnClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        If lbItem Is Nothing Then Exit Sub
        Sendto(CType(CType(sender, MenuItem).Index, _EventHandlers), lbItem.EventHandlerName)

        ' Only the unused tab changes, since a handler that was sent somewhere is no longer
        ' unused; other tabs keep the same list.
        If cTab.SelectedIndex = cTab.TabCount - 1 Then GetAutoplayHandlers(cTab.SelectedIndex)

    End Sub

    ''' <summary>
    ''' "sendto" has no case because its submenu items have their own handler.
    ''' </summary>
    Sub CM_OnClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        Dim MenuItem As MenuItem = CType(sender, MenuItem)
        Select Case MenuItem.Name
            Case "edit"
                Handler_Modify()
            Case "default"
                Handler_SetAsDefault()
            Case "new"
                Handler_Add()
            Case "remove"
                Handler_Delete(False)
            Case "erase"
                Handler_Delete(True)
        End Select
    End Sub
    ''' <summary>
    ''' With nothing selected no key acts, including Insert. The Apps key opens CM at the list's
    ''' top-left in form coordinates, 48 pixels added to Box.Top.
    ''' </summary>
    Sub Box_OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Box.SelectedItem Is Nothing Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Enter
                Handler_Modify()
            Case Keys.Insert
                Handler_Add()
            Case Keys.Delete
                Handler_Delete(False)
            Case Keys.Apps
                CM.Show(Me, New Point(Box.Left + cTab.Left + 4, 48 + Box.Top))
        End Select
    End Sub

    ''' <summary>
    ''' The menu opens on any right click; CM_OnPopup hides the item commands when nothing is
    ''' selected.
    ''' </summary>
    Sub Box_OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        If e.Button <> MouseButtons.Right Then Exit Sub
        CM.Show(Box, New Point(e.X, e.Y))
    End Sub

    Sub Box_OnDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        If lbItem Is Nothing Then
            Exit Sub
        End If
        Handler_Modify()
    End Sub


    ''' <summary>
    ''' Resets all items to visible on each popup, then hides or disables them for the current
    ''' selection. MSOpenFolder and MSCDBurningOnArrival cannot be sent, removed or erased; unused
    ''' handlers cannot be made default and have no erase item.
    ''' </summary>
    Sub CM_OnPopup(ByVal sender As Object, ByVal e As EventArgs)
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        Dim CatagoryName As String = cTab.SelectedTab.Text
        Dim tmp As String
        Dim tmp2 As String
        Dim sendto As Boolean
        tmp = mnuHandler_New
        tmp2 = mnuHandler_Remove

        For i As Integer = 0 To CM.MenuItems.Count - 1
            CM.MenuItems(i).Visible = True
        Next

        ' "%s" becomes the tab caption, so a text such as "Add to %s" on the tab "Images" reads
        ' "Add to Images".
        CM.MenuItems("new").Text = tmp.Replace("%s", CatagoryName)
        CM.MenuItems("remove").Text = tmp2.Replace("%s", CatagoryName)
        If lbItem Is Nothing Then

            CM.MenuItems("edit").Visible = False
            CM.MenuItems("default").Visible = False
            CM.MenuItems("sep1").Visible = False
            CM.MenuItems("sendto").Visible = False
            CM.MenuItems("sep2").Visible = False
            CM.MenuItems("remove").Visible = False
            CM.MenuItems("erase").Visible = False
        Else
            sendto = (lbItem.EventHandlerName = "MSOpenFolder") Or (lbItem.EventHandlerName = "MSCDBurningOnArrival")

            CM.MenuItems("default").Checked = lbItem.DefaultItem
            CM.MenuItems("default").Enabled = Not (lbItem.UnUsed)

            CM.MenuItems("sendto").Enabled = Not (sendto)
            CM.MenuItems("remove").Enabled = Not (sendto)
            CM.MenuItems("erase").Enabled = Not (sendto)

            ' On the unused tab, remove already deletes the whole handler key, so erase is not
            ' shown.
            CM.MenuItems("erase").Visible = Not (lbItem.UnUsed)

            For i As Integer = 0 To CM1.MenuItems.Count - 1

                ' The current category's entry is checked and disabled; on the unused tab, index
                ' 7, all seven stay enabled and unchecked.
                CM.MenuItems("sendto").MenuItems(i).Enabled = cTab.SelectedIndex <> i
                CM.MenuItems("sendto").MenuItems(i).Checked = cTab.SelectedIndex = i

            Next
        End If
    End Sub

    ''' <summary>
    ''' Create mode with no key, so the dialog starts empty.
    ''' </summary>
    Sub Handler_Add()
        ShowMsgBox(Nothing, frmHandlerEdit_Title1, True)
    End Sub

    ''' <summary>
    ''' Needs a selected item; its callers check that, and CM hides edit when nothing is selected.
    ''' </summary>
    Sub Handler_Modify()
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        ShowMsgBox(lbItem.regkey_Handler, frmHandlerEdit_Title2, False)
    End Sub

    ''' <summary>
    ''' Toggles the default: for the current default the category's value is deleted from HKCU
    ''' EventHandlersDefaultSelection, otherwise the key is created if needed and the handler name
    ''' written. Errors are ignored, and the list is reloaded so the "default" suffix moves.
    ''' </summary>
    Sub Handler_SetAsDefault()
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        Dim SelectedIndex As Integer = Box.SelectedIndex
        Try
            If lbItem.DefaultItem = True Then
                ' DeleteValue with False does not throw when the value is already gone.
                Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\", True).DeleteValue(GetHandlerCategoryKeyName(cTab.SelectedIndex), False)
            Else
                Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\")
                Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\", True).SetValue(GetHandlerCategoryKeyName(cTab.SelectedIndex), lbItem.EventHandlerName)
            End If
        Catch ex As Exception

        End Try

        ' reload handlers 
        GetAutoplayHandlers(cTab.SelectedIndex)
        Box.SelectedIndex = SelectedIndex
    End Sub
    ' erzeugt und löscht ein Eintrag
    Sub Handler_Delete(ByVal DeleteFromAllCatagories As Boolean)

        ' Three cases: erase removes the invoke verb, every category reference and the Handlers
        ' key, each backed up first; remove on an unused handler does the same without the
        ' category step; remove on a used handler only deletes its value from this category,
        ' without a backup.
        Dim lbItem As ListBoxExItem = Box.SelectedItem
        Dim HandlerName As String = lbItem.EventHandlerName
        Dim TempIndex As _EventHandlers = cTab.SelectedIndex
        Dim Category As String = GetHandlerCategoryKeyName(TempIndex)
        Dim SelectedIndex As Integer = Box.SelectedIndex
        Dim BkFileList As New ArrayList
        Dim msg As MsgBoxResult

        If DeleteFromAllCatagories = True Then

            msg = MsgBox(Msg_HandlerErase, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.Critical, App_Title)

            If msg = MsgBoxResult.Yes Then
                ' DeleteHandlerInvokeVerb reads the handler's key, so it runs before that key is
                ' deleted; every export is gathered before the deletion below.
                BkFileList.Add(DeleteHandlerInvokeVerb(lbItem))
                BkFileList.Add(DeleteFromAllCategories(HandlerName))
                Dim tempList As New ArrayList
                Dim tempkey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\" + HandlerName, True)
                tempList.Add(tempkey)
                ' Make_Backup's list starts with "", and DeleteHandlerInvokeVerb or
                ' DeleteFromAllCategories may add "" or Nothing; MergebackupFiles only copies
                ' entries that exist as files.
                BkFileList.AddRange(Make_Backup(tempList, False))
                Try

                    ' DeleteSubKey with False ignores a missing key; a key that still has subkeys
                    ' throws, and the error is shown.
                    Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\", True).DeleteSubKey(HandlerName, False)
                Catch ex As Exception
                    ShowErrorMsg(ex)
                End Try
                ' All exports end up in one file whose name carries a hash of the handler name and
                ' the current date and time.
                MergebackupFiles(BkFileList, "Deleted_Handler_" & CreateHashFromString(HandlerName) & ".reg")
            End If
        Else

            msg = MsgBox(Msg_HandlerDelete.Replace("%s", cTab.SelectedTab.Text), _
                                            MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.Critical, "Confirm deleting")

            ' handler is unused 
            If msg = MsgBoxResult.Yes Then
                If lbItem.UnUsed = True Then
                    ' create backuo 
                    BkFileList.Add(DeleteHandlerInvokeVerb(lbItem))
                    Dim tempList As New ArrayList
                    Dim tempkey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\" + HandlerName, True)
                    tempList.Add(tempkey)
                    BkFileList.AddRange(Make_Backup(tempList, False))
                    Try
                        Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers", True).DeleteSubKey(lbItem.EventHandlerName, False)
                    Catch ex As Exception
                        ShowErrorMsg(ex)
                    End Try
                    MergebackupFiles(BkFileList, "Deleted_Handler_" & CreateHashFromString(HandlerName) & ".reg")
                Else
                    Try
                        ' Only this category's value goes; the Handlers key stays, so the handler
                        ' appears on the unused tab if no other category lists it.
                        Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" + Category, True).DeleteValue(HandlerName, False)
                    Catch ex As Exception
                        ShowErrorMsg(ex)
                    End Try
                End If

            End If
        End If

        ' msg is still unset when the erase branch was not confirmed, so only a confirmed deletion
        ' reloads.
        If msg = MsgBoxResult.Yes Then
            ' reload all handlers 
            GetAutoplayHandlers(cTab.SelectedIndex)

            Try
                ' Keeps the selection in range: deleting index 4 of 5 items leaves 4, so index 3
                ' is selected.
                If SelectedIndex > Box.Items.Count - 1 Then SelectedIndex = SelectedIndex - 1
                Box.Focus()
                Box.SelectedIndex = SelectedIndex
            Catch ex As Exception
                Box.SelectedIndex = 0
            End Try
        End If
    End Sub

    ''' <summary>
    ''' An AutoPlay handler may name InvokeProgID and InvokeVerb, pointing at HKLM
    ''' SOFTWARE\Classes\&lt;ProgID&gt;\shell\&lt;verb&gt;. That key is exported and deleted only
    ''' when AllowDeleteInvokeVerb permits it; the export path, "" or Nothing is returned for the
    ''' merged backup.
    ''' </summary>
    Function DeleteHandlerInvokeVerb(ByVal item As ListBoxExItem) As String
        Dim AllowHandler As Boolean = AllowDeleteInvokeVerb(item.regkey_Handler, item.EventHandlerName)
        Dim BackupFile As String = ""
        If AllowHandler Then
            Try

                Dim InvokeProgID As String = CStr(item.regkey_Handler.GetValue("InvokeProgID", ""))
                Dim InvokeVerb As String = CStr(item.regkey_Handler.GetValue("InvokeVerb", ""))
                Dim keyvrb As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\" & InvokeProgID & "\shell\" & InvokeVerb, True)

                ' With either name empty there is nothing to delete.
                If (InvokeProgID = "" Or InvokeVerb = "") Then
                    Return BackupFile
                End If
                If Not keyvrb Is Nothing Then
                    ' save file
                    Dim blFiles As New ArrayList
                    blFiles.Add(keyvrb)
                    Dim bkFiles As ArrayList = Make_Backup(blFiles, False)
                    ' Entry 0 is Make_Backup's "" placeholder, so a second entry means the export
                    ' wrote a file.
                    If bkFiles.Count > 1 Then BackupFile = CStr(bkFiles(1))

                    ' delete item 
                    Try
                        ' If the delete fails, the export made above is removed and "" returned,
                        ' so no backup is kept for a key that still exists.
                        Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\" & InvokeProgID & "\shell\", True).DeleteSubKeyTree(InvokeVerb)
                    Catch ex As Exception
                        Try
                            IO.File.Delete(BackupFile)
                        Catch ex1 As Exception
                        End Try
                        Return ""
                    End Try

                End If

                Return BackupFile

            Catch ex As Exception
                ShowErrorMsg(ex)
                Return BackupFile
            End Try

        End If
    End Function

    ''' <summary>
    ''' Returns False when the key is missing, either value is empty, any error occurs, or another
    ''' handler uses the same ProgID and verb; two handlers that both name ProgID "X" and verb
    ''' "play" block each other.
    ''' </summary>
    Function AllowDeleteInvokeVerb(ByVal RegKey As Microsoft.Win32.RegistryKey, ByVal KeyName As String) As Boolean
        Dim Allow As Boolean = True
        Dim TempInvokeProgID As String
        Dim TempInvokeVerb As String
        Dim HandlerList As String()
        Dim HandlerItem As String
        If RegKey Is Nothing Then Return False
        Dim InvokeProgID As String = CStr(RegKey.GetValue("InvokeProgID", ""))
        Dim InvokeVerb As String = CStr(RegKey.GetValue("InvokeVerb", ""))
        If InvokeProgID = "" Then Return False
        If InvokeVerb = "" Then Return False
        Try

            HandlerList = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers", False).GetSubKeyNames

            For Each HandlerItem In HandlerList
                TempInvokeProgID = CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\" & _
                                "Handlers\" & HandlerItem, False).GetValue("InvokeProgID", ""))
                TempInvokeVerb = CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\" & _
                                "Handlers\" & HandlerItem, False).GetValue("InvokeVerb", ""))
                ' Handler names are compared without case, the ProgID and verb with case.
                If HandlerItem.ToLower <> KeyName.ToLower AndAlso TempInvokeProgID = InvokeProgID AndAlso TempInvokeVerb = InvokeVerb Then
                    Return False
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return Allow

    End Function

    ' löscht ein Verweise aus allen drei USERDATA Kategorien
    Function DeleteFromAllCategories(ByVal HandlerName As String) As String
        ' Removes the handler's value from every EventHandlers category and writes a .reg file
        ' that adds those values back with empty data. It returns "" when no category listed the
        ' handler, and Nothing on any error, which it shows.
        Dim BackupFile As String
        Try
            Dim RegKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\", True)
            Dim EventHandlerSubKeys As String() = RegKey.GetSubKeyNames()
            Dim EventHandlerSubKey As String
            Dim SubKeyValueNames As String()
            Dim SubKeyValueName As String

            Dim BkFileContent As String = ""

            For Each EventHandlerSubKey In EventHandlerSubKeys
                ' Value names are compared with case (VB's default binary compare); each category
                ' listing the handler is deleted from and written to the backup text.
                SubKeyValueNames = RegKey.OpenSubKey(EventHandlerSubKey, True).GetValueNames()
                For Each SubKeyValueName In SubKeyValueNames
                    If SubKeyValueName = HandlerName Then
                        ' Each match adds a section such as
                        ' [HKEY_LOCAL_MACHINE\...\EventHandlers\<Category>] with the line
                        ' "Name"="".
                        BkFileContent += "[%s]".Replace("%s", RegKey.Name + "\" + EventHandlerSubKey)
                        BkFileContent += ControlChars.NewLine & """" & HandlerName & """="""""
                        BkFileContent += ControlChars.NewLine & ControlChars.NewLine
                        RegKey.OpenSubKey(EventHandlerSubKey, True).DeleteValue(HandlerName, False)
                    End If

                Next
            Next
            BackupFile = ""
            Dim BackupFilepath As String = Application.StartupPath + "\Backups\"
            If BkFileContent.Length > 0 Then
                IO.Directory.CreateDirectory(BackupFilepath)
                ' The name is a hash of the EventHandlers key path plus the date and short time,
                ' so two calls within the same short time text append to the same file.
                BackupFile = BackupFilepath & CreateHashFromString(RegKey.Name) & ".reg"
                ' writing file output 
                FileOpen(1, BackupFile, OpenMode.Append)
                PrintLine(1, "Windows Registry Editor Version 5.00")
                PrintLine(1, "")
                Print(1, BkFileContent)
                FileClose(1)
            End If
            Return BackupFile


        Catch ex As Exception
            ShowErrorMsg(ex)
        End Try
    End Function

    ''' <summary>
    ''' Escape ends the process with End, which skips FormClosing, so SaveSettings is not called on
    ''' that path. F5 reloads the handler list whichever panel is showing.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                End
            Case Keys.F5
                GetAutoplayHandlers(cTab.SelectedIndex)
        End Select
    End Sub

    ' ************************************
    '           Autorun Cleanup 
    ' ************************************
    Sub GetAutoRunEntries()
        ' CreateSubKey makes sure all five keys exist, so the OpenSubKey calls below return keys.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce")
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce")
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\policies\Explorer\Run")

        Dim regkey_hklm_run As Microsoft.Win32.RegistryKey = _
                                  Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
        Dim regkey_hklm_runonce As Microsoft.Win32.RegistryKey = _
                                  Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", True)

        Dim regkey_hkcu_run As Microsoft.Win32.RegistryKey = _
                                  Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
        Dim regkey_hkcu_runonce As Microsoft.Win32.RegistryKey = _
                                  Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", True)

        Dim regkey_hklm_policies As Microsoft.Win32.RegistryKey = _
                                  Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\policies\Explorer\Run", True)

        Dim strSelItem As String

        ' The selected node's path is kept so the same node can be selected again after the tree
        ' is rebuilt.
        If Not TV.SelectedNode Is Nothing Then
            strSelItem = Me.TV.SelectedNode.FullPath

        End If

        ' Registrykeys öffnen und Namen in Liste eintragen 

        Dim aEntries As ArrayList = New ArrayList
        Dim aNodes As ArrayList = New ArrayList
        Dim aNodes2 As ArrayList = New ArrayList
        Dim aEntryName As String
        Dim aEntry As AutorunEntry

        ' One root node per key, in this fixed order.
        aEntries.Add(New AutorunEntry(regkey_hklm_run))
        aEntries.Add(New AutorunEntry(regkey_hklm_runonce))
        aEntries.Add(New AutorunEntry(regkey_hkcu_run))
        aEntries.Add(New AutorunEntry(regkey_hkcu_runonce))
        aEntries.Add(New AutorunEntry(regkey_hklm_policies))

        For Each aEntry In aEntries

            ' Root nodes carry their AutorunEntry in Tag, use the folder image and are always
            ' checked; TV_AfterCheck keeps them so.
            Dim node0 As New TreeNode
            With node0
                .ImageIndex = 4
                .SelectedImageIndex = 4
                .Text = aEntry.GetEntryFullName
                .Tag = aEntry
                .Checked = True
            End With

            ' Next node2 to create the rule nodes
            aNodes2.Clear()
            ' One child per value name; the AutorunEntry decides its icon and checked state, and
            ' Tag gets the key GetRegistryKeyFromName returns, which the Regkey_ routines read the
            ' value from.
            For Each aEntryName In aEntry.GetAllValueNames
                Dim node2 As New TreeNode
                With node2
                    aEntry.SetIconIndex(aEntryName, TV.ImageList, node2)
                    ' Checked is set before the node joins the tree, so building the tree does not
                    ' raise TV_AfterCheck.
                    .Checked = aEntry.IsActivated(aEntryName)
                    .Text = aEntryName
                    .Tag = aEntry.GetRegistryKeyFromName(aEntryName)

                End With
                aNodes2.Add(node2)

            Next
            node0.Nodes.AddRange(aNodes2.ToArray(GetType(TreeNode)))

            aNodes.Add(node0)
        Next

        ' The whole tree is swapped while drawing is suspended; ExpandAll shows every entry, since
        ' collapsing is cancelled anyway.
        TV.BeginUpdate()
        TV.Nodes.Clear()
        TV.Nodes.AddRange(aNodes.ToArray(GetType(TreeNode)))
        TV.ExpandAll()
        TV.EndUpdate()

        ' FullPath is the root text, "\" and the child text; only two levels are searched.
        For Each node0 As TreeNode In TV.Nodes
            If node0.FullPath = strSelItem Then
                TV.SelectedNode = node0
                Exit Sub
            End If
            For Each node1 As TreeNode In node0.Nodes
                If node1.FullPath = strSelItem Then
                    TV.SelectedNode = node1
                    Exit Sub
                End If
            Next
        Next

        ' When the old node no longer exists, the first root is selected.
        TV.Nodes(0).EnsureVisible()
        TV.SelectedNode = TV.Nodes(0)

    End Sub

    ''' <summary>
    ''' Unchecking a root is undone at once; setting Checked again raises this event a second time,
    ''' which exits at the type test.
    ''' </summary>
    Private Sub TV_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterCheck
        Dim entryvalue As String
        Dim aEntry As AutorunEntry
        If TypeOf (e.Node.Tag) Is AutorunEntry Then
            If e.Node.Checked = False Then
                e.Node.Checked = True
            End If
            Exit Sub
        End If
        entryvalue = e.Node.Text
        ' A child's parent is always a root, whose Tag is its AutorunEntry.
        aEntry = CType(e.Node.Parent.Tag, AutorunEntry)
        If e.Node.Checked = True Then
            aEntry.ActivateEntry(entryvalue)
        Else
            aEntry.DeactivateEntry(entryvalue)
        End If
        ' After activation or deactivation the value may sit in another key, so Tag is looked up
        ' again.
        e.Node.Tag = aEntry.GetRegistryKeyFromName(entryvalue)

    End Sub

    ' run file 
    Public Sub RunFile(ByVal filename As String)

        ' Ausführen einer Datei mit Hilfe deren Startverknüpfung. 
        Try
            ' getappstring(filename, False) is started as the program and getappstring(filename,
            ' True) passed as its arguments; failures are shown.
            System.Diagnostics.Process.Start(getappstring(filename, False), getappstring(filename, True))
        Catch ex As Exception
            ShowErrorMsg(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a program to the selected node's key: a root gives its entry's key, a child the key in
    ''' its Tag. The value is named after the file without extension, so "C:\Tools\Sync.exe" becomes
    ''' value "Sync" with that path as data; an existing name asks before being overwritten.
    ''' </summary>
    Private Sub Regkey_Add()
        Dim rkey As Microsoft.Win32.RegistryKey
        Dim kname As String
        Dim opend As OpenFileDialog = New OpenFileDialog
        With opend
            If TV.SelectedNode Is Nothing Then Exit Sub

            If TypeOf (TV.SelectedNode.Tag) Is AutorunEntry Then
                rkey = CType(TV.SelectedNode.Tag, AutorunEntry).GetRegistryKey
            ElseIf TypeOf (TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then
                rkey = CType(TV.SelectedNode.Tag, Microsoft.Win32.RegistryKey)
            Else : Exit Sub
            End If


            .CheckFileExists = True
            .Filter = "%a (*.exe)|*.exe|%b (*.*)|*.*".Replace("%a", sExecutables).Replace("%b", sAllFiles)
            .Multiselect = False

            If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            Dim fpath As String = .FileName
            ' The filter's "%a" and "%b" are replaced with localized names above; only one file
            ' can be chosen.
            kname = IO.Path.GetFileNameWithoutExtension(fpath)
            If Array.IndexOf(rkey.GetValueNames(), kname) <> -1 Then
                Dim a As MsgBoxResult = MsgBox(Msg_RegKeyExists.Replace("%s", kname), MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If a = MsgBoxResult.No Then Exit Sub
            End If

            rkey.SetValue(kname, fpath)

        End With

        GetAutoRunEntries()
    End Sub

    ' Wert ändern 
    Public Function Regkey_Edit() As String
        ' Only child nodes are edited; frmEditReg gets the key and value name, and afterwards the
        ' node takes the name from GetNewName and its icon is chosen again. The function returns
        ' no value.
        Dim node As TreeNode = Me.TV.SelectedNode
        Dim rform As frmEditReg

        If node Is Nothing Then Exit Function

        If node.Level > 0 Then

            rform = New frmEditReg(CType(node.Tag, Microsoft.Win32.RegistryKey), node.Text)
            rform.ShowDialog(Me)

            node.Text = rform.GetNewName
            CType(node.Parent.Tag, AutorunEntry).SetIconIndex(node.Text, TV.ImageList, node)

        End If

    End Function

    ' Registry Eintrag Löschen 
    Public Sub Regkey_Delete()
        ' Roots cannot be deleted; after confirmation the value is removed from the key in Tag and
        ' the node is removed without rebuilding the tree.
        If Me.TV.SelectedNode Is Nothing Then Exit Sub
        If Me.TV.SelectedNode.Level = 0 Then Exit Sub
        Dim rKey As Microsoft.Win32.RegistryKey = CType(Me.TV.SelectedNode.Tag, Microsoft.Win32.RegistryKey)
        Dim kname As String = Me.TV.SelectedNode.Text
        Dim msg As MsgBoxResult = MsgBox(Msg_DeletePermanently.Replace("%s", kname), MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If msg = MsgBoxResult.Yes Then
            Try

                rKey.DeleteValue(kname, False)
                Me.TV.SelectedNode.Remove()
            Catch ex As Exception
                ShowErrorMsg(ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Double-click on a root adds an entry, on a child edits it; TV_BeforeCollapse keeps the
    ''' double-click from collapsing the root.
    ''' </summary>
    Private Sub TV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TV.DoubleClick

        If Me.TV.SelectedNode Is Nothing Then Exit Sub

        If TypeOf (Me.TV.SelectedNode.Tag) Is AutorunEntry Then
            Regkey_Add()
        ElseIf TypeOf (Me.TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then
            Regkey_Edit()
        End If

    End Sub

    ' Prevents collapsing a treenode by doubleclicking 
    Private Sub TV_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse
        e.Cancel = True
    End Sub


    ''' <summary>
    ''' Only the first dropped file is added, to the key of the selected root; TV_DragOver selects
    ''' the root under the cursor and allows drops only on roots. Naming and overwrite prompt follow
    ''' Regkey_Add.
    ''' </summary>
    Private Sub TV_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TV.DragDrop
        Dim dataobject As DataObject = CType(e.Data, DataObject)

        Dim thisnode As TreeNode = Me.TV.GetNodeAt(Me.TV.PointToClient(New Point(e.X, e.Y)))
        Dim rkey As Microsoft.Win32.RegistryKey = CType(Me.TV.SelectedNode.Tag, AutorunEntry).GetRegistryKey

        If dataobject.GetDataPresent("FileDrop") Then
            Dim files As String() = CType(dataobject.GetData("FileDrop"), String())
            Dim fpath As String = files(0)
            Dim kname As String = IO.Path.GetFileNameWithoutExtension(fpath)

            If Array.IndexOf(rkey.GetValueNames(), kname) <> -1 Then
                Dim a As MsgBoxResult = MsgBox(Msg_RegKeyExists.Replace("%s", kname), MsgBoxStyle.YesNo + MsgBoxStyle.Question)

                If a = MsgBoxResult.No Then Exit Sub
            End If

            rkey.SetValue(kname, fpath)
            GetAutoRunEntries()

        End If

    End Sub

    ''' <summary>
    ''' The effect stays None except over a root: files get Link and "treenode" data gets Move, and
    ''' the root under the cursor becomes the selected node.
    ''' </summary>
    Private Sub TV_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TV.DragOver
        Me.TV.Focus()
        e.Effect = DragDropEffects.None

        Dim thisnode As TreeNode = Me.TV.GetNodeAt(Me.TV.PointToClient(New Point(e.X, e.Y)))

        If thisnode Is Nothing Then Exit Sub

        If thisnode.Parent Is Nothing Then
            If e.Data.GetDataPresent("FileDrop") Then
                e.Effect = DragDropEffects.Link
            End If
            If e.Data.GetDataPresent("treenode") Then
                e.Effect = DragDropEffects.Move
            End If
            Me.TV.SelectedNode = TV.GetNodeAt(Me.TV.PointToClient(New Point(e.X, e.Y)))

        End If
    End Sub

    ''' <summary>
    ''' Any mouse button selects the node under the cursor, so the context menu acts on the clicked
    ''' node; a click on empty space clears the selection and CM3_OnPopup disables everything.
    ''' </summary>
    Private Sub TV_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TV.MouseDown
        TV.SelectedNode = TV.GetNodeAt(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Delete, Insert, F5 and Enter match the CM3 commands; Enter's character is swallowed in
    ''' TV_KeyPress.
    ''' </summary>
    Private Sub TV_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TV.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                Regkey_Delete()
            Case Keys.Insert
                Regkey_Add()
            Case Keys.F5
                GetAutoRunEntries()
            Case Keys.Enter
                Regkey_Edit()
        End Select
    End Sub
    ' ************************************
    '             Navigation 
    ' ************************************
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' Each navigation label gets a small icon drawn 20 pixels to its left; the icons are read
        ' again on every paint.
        Dim GR As Graphics = e.Graphics
        DrawPanelRectangle(Panel1, GR)


        GR.DrawIcon(GetIcon(Shell32Path, 157, IconSize.Small), LL_Autoplay.Left - 20, LL_Autoplay.Top)
        GR.DrawIcon(GetIcon(Shell32Path, 109, IconSize.Small), LL_Disable.Left - 20, LL_Disable.Top)
        GR.DrawIcon(GetIcon(System.Environment.GetEnvironmentVariable("SystemRoot") & "\System32\Cleanmgr.exe", 0, IconSize.Small), LL_Autorun.Left - 20, LL_Autorun.Top)
        GR.DrawIcon(GetIcon(RegEditPath, 0, IconSize.Small), LL_Backup.Left - 20, LL_Backup.Top)
        GR.DrawIcon(GetIcon(Shell32Path, 165, IconSize.Small), LL_Settings.Left - 20, LL_Settings.Top)
        GR.DrawIcon(GetIcon(Shell32Path, 221, IconSize.Small), LL_About.Left - 20, LL_About.Top)


    End Sub

    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        DrawPanelRectangle(Panel2, e.Graphics)
    End Sub

    Private Sub LL_Navigation_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button navigates; Enter does the same from the keyboard.
        If e.Button = MouseButtons.Left Then LL_ShowPanel(sender)
    End Sub
    Private Sub LL_Navigation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyData = Keys.Enter Then LL_ShowPanel(sender)
    End Sub

    ''' <summary>
    ''' Clicking the panel that is already shown does not reload it.
    ''' </summary>
    Private Sub LL_ShowPanel(ByVal sender As Object)
        Dim LL As LinkLabel = CType(sender, LinkLabel)
        Dim Panel As Integer = CType(LL.Links(0).LinkData, Integer)
        If Panel_Index <> Panel Then
            ShowNormalPanel(Panel)
        End If
        Panel_Index = Panel
    End Sub

    ' show a passed panel 
    Public Sub ShowNormalPanel(ByVal Panel As _Panels)
        ' Each case picks the panel, loads its data and, for four panels, fills Panel2; ToogleSize
        ' True expands Panel2 and False collapses it, so the backup and settings panels have no
        ' details area.
        Dim ToogleSize As Boolean = False
        Dim pDef As Panel
        Select Case Panel
            Case _Panels.AutoplayHandler
                pDef = panel_autoplay
                ' LoadTab selects the first handler, which stores its description in Panel2.Tag;
                ' ShowDetailsAutoPlay then builds the label from that Tag.
                LoadTab()
                ShowDetailsAutoPlay()
                ToogleSize = True

            Case _Panels.DisableAutoplay
                pDef = panel_disable
                ' The Tag is set before ShowDetailsDisable, which copies it into the label.
                Panel2.Tag = Details_DisableAutoplay_General
                ReadAutoplayEnabled()
                ShowDetailsDisable()
                ToogleSize = True

            Case _Panels.Autorun
                pDef = panel_autorun
                Panel2.Tag = Details_AutorunCleanup_General
                GetAutoRunEntries()
                ShowDetailsAutoRun()
                ToogleSize = True

                ' restore backups 
            Case _Panels.RestoreBackup
                pDef = panel_backup
                GetBackupFiles()
                ToogleSize = False

            Case _Panels.About
                pDef = panel_about
                ShowDetailsAbout()
                ToogleSize = True

                ' show settingspage 
            Case _Panels.Settings
                pDef = panel_settings
                GetSettings()
                ToogleSize = False
        End Select
        ' Both animations share Timer1 and the field x, so the timer is stopped and both handlers
        ' detached before one is attached; removing a handler that is not attached does nothing.
        Timer1.Enabled = False
        x = 0
        RemoveHandler Timer1.Tick, AddressOf PanelCollapse
        RemoveHandler Timer1.Tick, AddressOf PanelExpand

        If ToogleSize = True Then
            AddHandler Timer1.Tick, AddressOf PanelExpand
            Timer1.Start()
        Else
            ' Only a fully open Panel2 (168 high) is animated closed; a partly open one is closed
            ' at once.
            If Panel2.Height = 168 Then
                AddHandler Timer1.Tick, AddressOf PanelCollapse
                Timer1.Start()
            ElseIf Panel2.Height < 168 Then
                Panel2.Height = 0
            End If
        End If

        ' The header shows the caption of the panel being opened.
        lblHead.Tag = pDef.Text
        lblHead.Refresh()

        Dim CT As Control
        ' Only panels with a caption are hidden, so panels without Text keep their state.
        For Each CT In Me.Controls
            If TypeOf (CT) Is Panel Then
                If CT.Text <> "" Then
                    If Not (CT Is pDef) Then CT.Visible = False
                End If
            End If
        Next

        pDef.BringToFront()
        pDef.Visible = True

    End Sub

    Public Sub RemoveAllControls()
        Panel2.Controls.Clear()
    End Sub

    ' change details-window description
    Public Sub ShowDescription(ByVal Text As String)
        ' Without a "desc" label, nothing changes.
        Dim CT As Control
        For Each CT In Panel2.Controls
            If CT.Name = "desc" Then
                CT.Text = Text
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds new controls on each call and replaces Panel2's contents: the description label 100
    ''' high at the top, then buttons at 104 and 134, within Panel2's full height of 168.
    ''' </summary>
    Public Sub ShowDetailsAutoPlay()

        Dim data As Array

        Dim C_addHandler As New Button
        Dim C_backup_AUTOPLAY As New Button
        Dim LB As New Label

        LB.Text = CType(Panel2.Tag, String)
        LB.Name = "desc"
        AddHandler C_addHandler.Click, AddressOf cmd_AddHandler_OnKlick
        AddHandler C_backup_AUTOPLAY.Click, AddressOf cmd_Backup_AUTOPLAY_OnClick
        C_addHandler.FlatStyle = FlatStyle.System
        C_backup_AUTOPLAY.FlatStyle = FlatStyle.System
        C_addHandler.Text = AutoplayHandler_New
        C_backup_AUTOPLAY.Text = sCreateBackup

        ' set bounds 
        LB.SetBounds(10, 8, Panel2.Width - 20, 100)
        ' Both buttons span Panel2's width minus a 10-pixel margin on each side.
        C_addHandler.SetBounds(10, 104, Panel2.Width - 20, 24)
        C_backup_AUTOPLAY.SetBounds(10, 134, Panel2.Width - 20, 24)

        ' get controls 
        data = Array.CreateInstance(GetType(Control), 3)
        data(0) = C_addHandler
        data(1) = C_backup_AUTOPLAY
        data(2) = LB


        ' show in the details panel 
        RemoveAllControls()
        Panel2.Controls.AddRange(data)
    End Sub

    ''' <summary>
    ''' Same layout as ShowDetailsAutoPlay with only the description label.
    ''' </summary>
    Public Sub ShowDetailsDisable()
        Dim LB As New Label

        ' create description-label for the "Disable Autoplay"-panel and add to panel2 
        LB.Text = CType(Panel2.Tag, String)
        LB.Name = "desc"
        LB.SetBounds(10, 8, Panel2.Width - 20, 100)

        RemoveAllControls()
        Panel2.Controls.Add(LB)
    End Sub

    ''' <summary>
    ''' Description label plus one backup button at 134, as on the AutoPlay panel.
    ''' </summary>
    Public Sub ShowDetailsAutoRun()
        Dim data As Array

        Dim C_backup_AUTORUN As New Button
        Dim LB As New Label

        LB.Text = CType(Panel2.Tag, String)
        LB.Name = "desc"
        AddHandler C_backup_AUTORUN.Click, AddressOf cmd_Backup_AUTORUN_OnClick
        C_backup_AUTORUN.FlatStyle = FlatStyle.System
        C_backup_AUTORUN.Text = sCreateBackup

        C_backup_AUTORUN.SetBounds(10, 134, Panel2.Width - 20, 24)
        LB.SetBounds(10, 8, Panel2.Width - 20, 100)

        ' get controls 
        data = Array.CreateInstance(GetType(Control), 2)
        data(0) = C_backup_AUTORUN
        data(1) = LB

        RemoveAllControls()
        Panel2.Controls.AddRange(data)
    End Sub

    ''' <summary>
    ''' Builds one LinkLabel with four or five links whose LinkData words tell OpenLinks what to do.
    ''' </summary>
    Public Sub ShowDetailsAbout()
        Dim LL As New LinkLabel
        Dim FromData As String
        Dim FromSupport As String
        Dim FromUpdater As String
        Dim FromDonate As String
        Dim CheckForUpdates As String


        ' get text 
        FromData = "> " + Details_About_Website
        FromSupport = "> " + Details_About_Forum
        FromUpdater = "> " + Details_About_Feedback
        FromDonate = "> " + Details_About_Donation
        CheckForUpdates = "> " + Details_About_Update

        ' add link event 
        AddHandler LL.LinkClicked, AddressOf OpenLinks

        LL.Text = FromData & ControlChars.NewLine & ControlChars.NewLine & _
                                    FromUpdater & ControlChars.NewLine & ControlChars.NewLine & _
                                                                        FromSupport & ControlChars.NewLine & _
                                                                        ControlChars.NewLine & FromDonate & vbNewLine

        ' create links 
        LL.Links.Add(InStr(LL.Text, FromData) + 1, FromData.Length, "www")
        ' InStr returns a 1-based position, so adding 1 gives a 0-based start past the "> "
        ' prefix: a first line "> Site" starts its link at 2, on "S".
        LL.Links.Add(InStr(LL.Text, FromSupport) + 1, FromSupport.Length, "forum")
        LL.Links.Add(InStr(LL.Text, FromUpdater) + 1, FromUpdater.Length, "mail")
        LL.Links.Add(InStr(LL.Text, FromDonate) + 1, FromDonate.Length, "donate")

        ' show link to update APR 
        If IO.File.Exists(Application.StartupPath + "\Updater.exe") Then
            ' The update link is added only when Updater.exe sits next to the program.
            LL.Text += vbNewLine & CheckForUpdates
            LL.Links.Add(InStr(LL.Text, CheckForUpdates) + 1, CheckForUpdates.Length, "update")
        End If

        ' get link defaults 
        LL.ActiveLinkColor = Color.Blue
        LL.LinkColor = Color.Blue

        ' change link-hover property (here: just underline links on mouseover) 
        LL.LinkBehavior = LinkBehavior.HoverUnderline

        ' hmm...I had to add this, because somehow text wasn't shown and I don't know why 
        LL.SetBounds(10, 10, Panel2.Width - 20, 122)

        RemoveAllControls()
        Panel2.Controls.Add(LL)
    End Sub

    ' open links in about-panel 
    Public Sub OpenLinks(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        ' Selects the action by the link's LinkData word set in ShowDetailsAbout.
        Dim LinkId As String = CStr(e.Link.LinkData)

        Select Case LinkId
            Case "www"
                GotoURL("http://www.apr-tool.example/")
            Case "forum"
                GotoURL("http://www.apr-tool.example/forum/index.php")
            Case "mail"
                Help_WriteFeedback()
            Case "donate"
                GotoURL("http://www.apr-tool.example/donate.php")
            Case "update"
                UpdateApp(0)
        End Select

    End Sub

    Private Sub panel_disable_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panel_disable.Resize
        Dim width As Integer = panel_disable.Width

        ' The drive list is 260 pixels high, and both buttons sit 8 pixels below it.
        LV.SetBounds(10, 28, width - 20, 260)
        cmd_panel_disable_Apply.Top = LV.Bottom + 8
        cmd_panel_disable_Default.Top = cmd_panel_disable_Apply.Top

    End Sub

    Private Sub cmd_panel_disable_Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_panel_disable_Apply.Click
        SaveAutoplayEnabled()
    End Sub

    Private Sub cmd_panel_disable_Default_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_panel_disable_Default.Click
        ' Checking every drive and saving writes a mask of 0, so no drive is blocked.
        For i As Integer = 0 To LV.Items.Count - 1
            LV.Items(i).Checked = True
        Next i
        SaveAutoplayEnabled()
    End Sub

    Private Sub panel_autorun_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_autorun.Resize
        Dim width As Integer = panel_autorun.Width
        Dim height As Integer = panel_autorun.Height

        ' The tree fills the panel below the 28-pixel caption, with 10-pixel margins.
        TV.SetBounds(10, 28, width - 20, height - 28 - 10)
    End Sub

    Private Sub panel_disable_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_disable.Paint
        DrawPanelBackground(panel_disable, e.Graphics, Task_DisableAutoplay_Tip)
    End Sub

    Private Sub panel_autoplay_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_autoplay.Paint
        DrawPanelBackground(panel_autoplay, e.Graphics, Task_AutoplayManager_Tip)
    End Sub


    Private Sub panel_autorun_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_autorun.Paint
        DrawPanelBackground(panel_autorun, e.Graphics, Task_AutorunCleanup_Tip)
    End Sub


    Private Sub panel_autoplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_autoplay.Resize
        Dim width As Integer = panel_autoplay.Width
        Dim height As Integer = panel_autoplay.Height

        ' cTab fills the panel; Box sits 50 pixels below the tab top, 330 high and 26 narrower
        ' than the tab's client area.
        cTab.SetBounds(10, 28, width - 20, height - 10 - 28)
        Box.SetBounds(cTab.Left + 12, cTab.Top + 50, cTab.ClientRectangle.Width - 26, 330)
    End Sub

    Private Sub panel_about_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_about.Paint
        DrawPanelBackground(panel_about, e.Graphics, Task_About_Tip)
        DrawPanelAbout(panel_about, e.Graphics)
    End Sub

    Private Sub panel_backup_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_backup.Paint
        DrawPanelBackground(panel_backup, e.Graphics, Task_RestoreBackup_Tip)
    End Sub
    Private Sub panel_backup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_backup.Resize
        ' The sizes come from panel_autoplay, which Main gives the same bounds; Box_Backup joins
        ' panel_backup here.
        Dim width As Integer = panel_autoplay.Width
        Dim height As Integer = panel_autoplay.Height
        panel_backup.Controls.Add(Box_Backup)
        Box_Backup.SetBounds(10, 28, width - 20, height - 28 - 10)
    End Sub
    ' get backup-files
    Public Sub GetBackupFiles()
        ' Files are sorted by their last-write ticks and then reversed, so the newest comes first:
        ' ticks 3, 1, 2 sort to 1, 2, 3 and reverse to 3, 2, 1.
        Dim files As String()
        Dim dates() As Long

        If System.IO.Directory.Exists(Application.StartupPath + "\Backups") Then
            files = System.IO.Directory.GetFiles(Application.StartupPath + "\Backups", "*.reg")
            dates = Array.CreateInstance(GetType(Long), files.Length)

            For i As Integer = 0 To files.Length - 1
                dates(i) = System.IO.File.GetLastWriteTime(files(i)).Ticks
            Next

            Array.Sort(dates, files)
            Array.Reverse(files)

            Box.BeginUpdate()
            Box_Backup.Items.Clear()
            For Each file As String In files

                ' The full path passed second is what RestoreBackup, ViewBackup, DeleteBackup and
                ' OpenBackupFolder read back from Tag.
                Box_Backup.Items.Add(New ListBoxExItem(System.IO.Path.GetFileName(file), file, Nothing, _
                                                                                GetIcon(RegEditPath, 0, IconSize.Large), "Created " & CStr(System.IO.File.GetLastWriteTime(file))))
            Next
            Box.EndUpdate()
        Else
            Box_Backup.Items.Clear()
        End If
    End Sub

    Public Sub RestoreBackup()
        ' After confirmation, regedit /s imports the file without its own prompt; the path is
        ' quoted for spaces.
        Dim lbItem As ListBoxExItem = Box_Backup.SelectedItem
        If lbItem Is Nothing Then Exit Sub
        Dim msg As MsgBoxResult = MsgBox(Msg_RestoreBackup.Replace("%s", lbItem.Text), MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If msg = MsgBoxResult.Yes Then
            Shell("regedit.exe /s " & """" & lbItem.Tag & ControlChars.Quote, AppWinStyle.MinimizedFocus)
        End If
    End Sub

    Public Sub ViewBackup()
        ' Opens the selected file in Notepad.
        Dim lbItem As ListBoxExItem = Box_Backup.SelectedItem
        Shell("notepad.exe " & lbItem.Tag, AppWinStyle.NormalFocus)
    End Sub

    Public Sub DeleteBackup()
        ' The file goes to the recycle bin with the shell's dialogs; cancelling does nothing. The
        ' list is then reloaded and the selection kept in range.
        Dim lbItem As ListBoxExItem = Box_Backup.SelectedItem
        Dim path As String = CStr(lbItem.Tag)
        Dim Index As Integer = Box_Backup.SelectedIndex
        My.Computer.FileSystem.DeleteFile(path, FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.DoNothing)

        GetBackupFiles()

        ' Deleting index 2 of 3 files leaves 2 items, so index 1 is selected.
        Dim cnt As Integer = Box_Backup.Items.Count
        If cnt = 0 Then Exit Sub

        'make sure selected index less than count.
        If Index > cnt - 1 Then Index = cnt - 1

        Box_Backup.SelectedIndex = Index
    End Sub

    Public Sub OpenBackupFolder()
        Dim TempStr As String
        ' Selects the file in Explorer, or opens its folder if the file is gone.
        Dim lbItem As ListBoxExItem = Box_Backup.SelectedItem

        TempStr = CStr(lbItem.Tag)
        If IO.File.Exists(TempStr) Then
            Shell("explorer.exe /select, " & TempStr, AppWinStyle.NormalFocus)
        Else
            Shell("explorer.exe " & IO.Directory.GetParent(TempStr).FullName, AppWinStyle.NormalFocus)
        End If

    End Sub

    Public Sub Box_Backup_OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' The backup menu opens only for a right click with an item selected.
        Dim lbItem As ListBoxExItem = Box_Backup.SelectedItem
        If lbItem Is Nothing Then Exit Sub
        If e.Button <> MouseButtons.Right Then Exit Sub
        CM2.Show(Box_Backup, New Point(e.X, e.Y))
    End Sub

    Public Sub Box_Backup_OnDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        RestoreBackup()
    End Sub


    Public Sub Box_Backup_OnKeyDownClick(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Box_Backup.SelectedItem Is Nothing Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Enter
                RestoreBackup()
            Case Keys.Delete
                DeleteBackup()
            Case Keys.F5
                GetBackupFiles()
        End Select
    End Sub

    Public Sub CM2_OnClick(ByVal sender As Object, ByVal e As EventArgs)

        ' Index 3 is the separator, so it has no case.
        Dim MenuItem As MenuItem = CType(sender, MenuItem)
        Select Case MenuItem.Index
            Case 0
                RestoreBackup()
            Case 1
                ViewBackup()
            Case 2
                DeleteBackup()
            Case 4
                OpenBackupFolder()
            Case 5
                GetBackupFiles()
        End Select

    End Sub

    Sub Thread_Start_ShowProperties()
        ' The file properties run on their own thread so the form is not blocked; Prop_File must
        ' be set before this starts.
        Thread_ShowProperties = New Thread(AddressOf ShowProp)
        Thread_ShowProperties.Start()
    End Sub
    Public Sub ShowProp()
        ShowFileProperties(0, Prop_File)
        ' Aborting the current thread ends it with a ThreadAbortException.
        Thread_ShowProperties.Abort()
    End Sub
    Sub CM3_OnClick(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' Any exception from these actions is shown instead of being thrown out of the menu
            ' click.
            Select Case CType(sender, MenuItem).Name
                Case "add"
                    Regkey_Add()
                Case "edit"
                    Regkey_Edit()
                Case "delete"
                    Regkey_Delete()
                Case "copyfile"
                    Regkey_CopyPath()
                Case "refresh"
                    GetAutoRunEntries()
                Case "run"
                    Regkey_Run()
                Case "explorer"
                    Regkey_Explorer()
                Case "regedit"
                    Regkey_Regedit()
                Case "google"
                    Regkey_Google()
                Case "properties"
                    Regkey_Properties()
            End Select
        Catch ex As Exception
            ShowErrorMsg(ex)
        End Try
    End Sub

    Sub CM3_OnPopup(ByVal sender As Object, ByVal e As EventArgs)
        Dim mnu As MenuItem
        ' With nothing selected every item is disabled; for a root only add, regedit, refresh and
        ' the separators stay visible, and Regkey_Regedit then opens the entry's key.
        Dim factor As Boolean

        If TV.SelectedNode Is Nothing Then
            For Each mnu In CM3.MenuItems
                mnu.Enabled = False
            Next mnu
        Else
            For Each mnu In CM3.MenuItems
                mnu.Enabled = True
            Next mnu
            ' Level 0 is a root node, anything deeper a value node.
            factor = (TV.SelectedNode.Level <> 0)
            CM3.MenuItems("add").Visible = True
            CM3.MenuItems("edit").Visible = factor
            CM3.MenuItems("delete").Visible = factor
            CM3.MenuItems("copyfile").Visible = factor
            CM3.MenuItems("run").Visible = factor
            CM3.MenuItems("google").Visible = factor
            CM3.MenuItems("explorer").Visible = factor
            CM3.MenuItems("properties").Visible = factor
        End If

    End Sub

    ' Kopiert Value Daten in Zwischenablage 
    Public Sub Regkey_CopyPath()
        ' Copies the program part of the value's data, as getappstring(value, False) returns it,
        ' to the clipboard.
        Dim value As String
        Dim keyQuellOrt As Microsoft.Win32.RegistryKey
        Dim keyname As String

        If Not Me.TV.SelectedNode Is Nothing Then
            If TypeOf (Me.TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then

                keyQuellOrt = CType(Me.TV.SelectedNode.Tag, Microsoft.Win32.RegistryKey)
                keyname = Me.TV.SelectedNode.Text
                value = CStr(keyQuellOrt.GetValue(keyname, ""))
                Clipboard.SetText(getappstring(value, False), TextDataFormat.Text)

            End If
        End If

    End Sub

    ' Datei in Explorer zeigen 
    Public Sub Regkey_Explorer()
        ' Explorer opens with the program part of the value's data selected.
        Dim value As String
        Dim keyQuellOrt As Microsoft.Win32.RegistryKey
        Dim keyname As String

        If Not Me.TV.SelectedNode Is Nothing Then
            If TypeOf (Me.TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then

                keyQuellOrt = CType(Me.TV.SelectedNode.Tag, Microsoft.Win32.RegistryKey)
                keyname = Me.TV.SelectedNode.Text
                value = CStr(keyQuellOrt.GetValue(keyname, ""))
                Shell("explorer.exe /select," & getappstring(value, False), AppWinStyle.NormalFocus)

            End If
        End If

    End Sub

    ' Start to run a file 
    Public Sub Regkey_Run()
        ' RunFile splits the full data into program and arguments itself.
        Dim value As String
        Dim keyQuellOrt As Microsoft.Win32.RegistryKey
        Dim keyname As String

        If Not Me.TV.SelectedNode Is Nothing Then
            If TypeOf (Me.TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then

                keyQuellOrt = CType(Me.TV.SelectedNode.Tag, Microsoft.Win32.RegistryKey)
                keyname = Me.TV.SelectedNode.Text
                value = CStr(keyQuellOrt.GetValue(keyname, ""))
                ' The whole data string is passed, not only the program part.
                RunFile(value)

            End If
        End If

    End Sub

    ' Open Values Properties 
    Public Sub Regkey_Properties()
        ' Passes the program part to the properties thread through Prop_File.
        Dim value As String
        Dim keyQuellOrt As Microsoft.Win32.RegistryKey
        Dim keyname As String

        If Not Me.TV.SelectedNode Is Nothing Then
            If TypeOf (Me.TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then

                keyQuellOrt = CType(Me.TV.SelectedNode.Tag, Microsoft.Win32.RegistryKey)
                keyname = Me.TV.SelectedNode.Text
                value = CStr(keyQuellOrt.GetValue(keyname, ""))
                Prop_File = getappstring(value, False)
                Thread_Start_ShowProperties()

            End If
        End If

    End Sub

    ' Open selected regkey-node with regedit 
    Public Sub Regkey_Regedit()
        ' A value node opens its key with the value name; a root opens its entry's key with no
        ' value.
        Dim ValueName As String
        Dim Path As String

        If Not Me.TV.SelectedNode Is Nothing Then
            If TypeOf (Me.TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then
                ValueName = Me.TV.SelectedNode.Text
                Path = CType(Me.TV.SelectedNode.Tag, Microsoft.Win32.RegistryKey).Name
                GoToRegKey(Path, ValueName)

            ElseIf TypeOf (Me.TV.SelectedNode.Tag) Is AutorunEntry Then
                ValueName = ""
                Path = CType(Me.TV.SelectedNode.Tag, AutorunEntry).GetRegistryKey.Name
                GoToRegKey(Path, ValueName)

            End If
        End If
    End Sub

    Public Sub Regkey_Google()
        ' Searches the web for the value's name, not its data, escaped for the query string.
        If Not Me.TV.SelectedNode Is Nothing Then
            If TypeOf (Me.TV.SelectedNode.Tag) Is Microsoft.Win32.RegistryKey Then
                GotoURL("http://www.google.com/search?q=" & Uri.EscapeDataString(Me.TV.SelectedNode.Text))
            End If
        End If
    End Sub

    Public Sub GoToRegKey(ByVal path As String, ByVal name As String)
        ' A regedit started earlier by this form is killed first, and the pause gives it time to
        ' exit before a new one starts.
        If id > 0 Then
            Try
                Process.GetProcessById(id).Kill()
                Thread.Sleep(200)
            Catch ex As Exception
            End Try
        End If
        ' Shell returns the new process id, kept for the next call.
        id = Shell("regedit.exe", AppWinStyle.NormalFocus)
        ' The keys are sent once regedit's window has started and takes input.
        Try
            Process.GetProcessById(id).WaitForInputIdle(5000)
        Catch ex As Exception
        End Try
        Dim letter As String
        ' Typing a name in regedit's tree jumps to the matching key, and Right opens it;
        ' "HKEY_CURRENT_USER\Software" is typed as HKEY_CURRENT_USER, Right, Software.
        For i As Integer = 0 To path.Length - 1
            letter = CStr(path.Chars(i))
            If letter = "\" Then
                System.Windows.Forms.SendKeys.Send("{RIGHT}")
            Else
                ' Characters SendKeys reads as modifiers or groups are sent in braces.
                If "+^%~(){}".Contains(letter) Then letter = "{" & letter & "}"
                SendKeys.Send(letter)
            End If
        Next
        ' Tab moves to the value pane, where the value name is typed in upper case.
        If name.Length > 0 Then
            SendKeys.SendWait("{TAB}")
            Thread.Sleep(100)
            Dim l As String
            For i As Integer = 0 To name.Length - 1
                l = CStr(name.Chars(i))
                If "+^%~(){}".Contains(l) Then l = "{" & l & "}"
                SendKeys.Send(l.ToUpper)
            Next
        End If
    End Sub
    
    ' ************************************
    '          Panel animation 
    ' ************************************

    Public Sub PanelCollapse(ByVal sender As Object, ByVal e As EventArgs)

        ' einzuklappendes Panel schließen 
        Dim i As Double = 0

        ' i restarts at 0 on each tick, so only the field x carries progress; the height is 168
        ' minus sin(x)^4 times 168, with x growing by pi/64.
        If Panel2.Height = 0 Then Exit Sub
        If i <= 1 Then
            ' sin(x)^4 first exceeds 0.99 at x = 31·pi/64 ≈ 1.52 (about 0.995), on the 32nd tick,
            ' where the panel is cleared, the handler detached and the timer stopped.
            i = Math.Pow(Math.Sin(x), 4)
            x += Math.PI / 64.0
            Panel2.Height = 168 - CInt(i * 168)
            If i > 0.99 Then
                Panel2.Height = 0
                Panel2.Controls.Clear()
                i = 0
                x = 0
                RemoveHandler Timer1.Tick, AddressOf PanelCollapse
                Timer1.Stop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Phase shared by PanelExpand and PanelCollapse; ShowNormalPanel and the end of each animation
    ''' reset it to 0.
    ''' </summary>
    Dim x As Double = 0
    Public Sub PanelExpand(ByVal sender As Object, ByVal e As EventArgs)
        ' The height is sin(x) times 168 with x growing by pi/32, so the 17th tick reaches x =
        ' pi/2 and a height of 168; Refresh redraws the growing panel on each tick.
        Dim i As Double = 0

        If Panel2.Height = 168 Then Exit Sub
        ' ausklappen 
        If i <= 1 Then
            i = Math.Sin(x)
            x += Math.PI / 32.0
            Panel2.Height = CInt(i * 168)
            Panel2.Refresh()
            If i = 1 Then
                i = 0
                x = 0
                RemoveHandler Timer1.Tick, AddressOf PanelExpand
                Timer1.Stop()
            End If
        End If

    End Sub

    ' ************************************
    '              Backups 
    ' ************************************
    ' "Add Handler"-button to AUTOPLAY-handler 
    Public Sub cmd_AddHandler_OnKlick(ByVal sender As Object, ByVal e As EventArgs)
        ' Same as the Insert key on the handler list.
        Handler_Add()
    End Sub

    ' create backup of all valid key-values of the autorun keys
    Public Sub cmd_Backup_AUTORUN_OnClick(ByVal sender As Object, ByVal e As EventArgs)
        ' read values in Run and RunOnce
        Dim keyList As New ArrayList
        ' Keys are opened read-only; each non-empty one is exported to its own file, then the
        ' parts are joined into one Autorun_Section file and removed, and ShowMsg True shows the
        ' confirmation.
        keyList.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", False))
        keyList.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", False))

        ' read values in Run and RunOnce
        keyList.Add(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False))
        keyList.Add(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\RunOnce", False))
        keyList.Add(Registry.CurrentUser.OpenSubKey(APR_REG & "\DeletedEntries", False))
        keyList.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\policies\Explorer\Run", False))

        ' The hash can be negative, giving a name such as "Autorun_Section_-12345.reg".
        Dim RegFile As String = "Autorun_Section_%s.reg".Replace("%s", CStr(CreateHashFromString("Autorun")))
        ' save to file
        MergebackupFiles(Make_Backup(keyList, True), RegFile)

    End Sub

    ' create backup for whole section in GUI_Autoplay
    Public Sub cmd_Backup_AUTOPLAY_OnClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Exports both AutoPlay keys and joins them into one AutoplayHandler_Section file.
        Dim keyList As New ArrayList
        keyList.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers", False))
        keyList.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers", False))

        Dim RegFile As String = "AutoplayHandler_Section_%s.reg".Replace("%s", CStr(CreateHashFromString("AutoplayHandler")))
        ' save to file
        MergebackupFiles(Make_Backup(keyList, True), RegFile)
    End Sub

    '  create hash id from string, current date and time 
    Public Function CreateHashFromString(ByVal s As String)
        ' String.GetHashCode of the text plus the current short date and time, so the same text
        ' gives the same number until the date or time text changes.
        Return (s + Now.ToShortDateString + Now.ToShortTimeString).GetHashCode()
    End Function

    Public Function Make_Backup(ByVal Keys As ArrayList, ByVal ShowMsg As Boolean) As ArrayList
        ' Exports each non-empty key with regedit /e and returns a list whose first entry is ""
        ' followed by the path of every export that produced a file; an exception returns what was
        ' gathered so far. The message is shown whether or not any file was written.
        Dim BackupFile As String
        Dim BackupFilepath As String
        Dim RegKeyParam As String
        Dim RegKeyShort As String
        Dim KeyShortName As String
        Dim ERegKey As String
        Dim Filetag As String = ".reg"

        BackupFilepath = Application.StartupPath & "\Backups\"
        Dim BkFileList As New ArrayList
        ' The leading "" is why DeleteHandlerInvokeVerb reads entry 1; MergebackupFiles skips it.
        BkFileList.Add("")

        Try
            IO.Directory.CreateDirectory(Application.StartupPath + "\Backups")
            For Each key As Microsoft.Win32.RegistryKey In Keys

                ' Missing keys, such as Software\APR\DeletedEntries, and keys with neither values nor
                ' subkeys are skipped, and no file is written for them.
                If key IsNot Nothing AndAlso (Not key.ValueCount = 0 Or Not key.SubKeyCount = 0) Then
                    ERegKey = key.Name
                    ' A root other than the two listed leaves the prefix empty.
                    Select Case ERegKey.Split("\").GetValue(0)
                        Case "HKEY_LOCAL_MACHINE"
                            RegKeyShort = "HKLM"
                        Case "HKEY_CURRENT_USER"
                            RegKeyShort = "HKCU"
                    End Select

                    ' GetFileNameWithoutExtension keeps the last key name:
                    ' "HKEY_CURRENT_USER\...\RunOnce" gives the file HKCU_RunOnce_<hash>.reg.
                    KeyShortName = IO.Path.GetFileNameWithoutExtension(ERegKey)
                    BackupFile = BackupFilepath & RegKeyShort & "_" & KeyShortName & "_" & CreateHashFromString(ERegKey) & Filetag

                    RegKeyParam = " /e " & """" & BackupFile & """" & " " & """" & ERegKey & """"
                    ' Shell waits for regedit to exit, so File.Exists sees the finished export.
                    Shell(RegEditPath & RegKeyParam, AppWinStyle.MinimizedFocus, True)
                    If IO.File.Exists(BackupFile) Then BkFileList.Add(BackupFile)
                End If
            Next

            If ShowMsg = True Then
                MsgBox(Msg_BackupCreated, MsgBoxStyle.Information)
            End If

            Return BkFileList
        Catch ex As Exception
            Return BkFileList
        End Try

    End Function


    ' create backup
    Public Function MergebackupFiles(ByVal backupfiles As ArrayList, ByVal filename As String) As String

        ' Lists from Make_Backup always hold the leading "", so for them this early return never
        ' applies and the target file is created even when nothing was exported.
        If backupfiles.Count = 0 Then Return ""

        Dim BackupFilepath As String = Application.StartupPath + "\Backups\"
        Dim BackupFile As String = BackupFilepath + filename
        Dim FileContent As String
        Dim f As System.IO.Stream
        Dim f2 As System.IO.StreamReader
        ' An older file of the same name is deleted first, so Append starts a new file; each part
        ' is copied as read, header included.
        If IO.File.Exists(BackupFile) Then IO.File.Delete(BackupFile)

        FileOpen(1, BackupFile, OpenMode.Append, OpenAccess.ReadWrite) ' open the merged file for writing 
        For Each backupitem As String In backupfiles
            Try
                If IO.File.Exists(backupitem) Then
                    f = IO.File.OpenRead(backupitem)
                    f2 = New IO.StreamReader(f)
                    FileContent = f2.ReadToEnd
                    Print(1, FileContent)
                    f2.Close()
                    f.Close()
                    ' Copied parts are deleted so only the merged file remains; a part that fails
                    ' to copy is left in place.
                    IO.File.Delete(backupitem)
                End If
            Catch ex As Exception
            End Try
        Next
        FileClose(1)
        Return BackupFile

    End Function

    Private Sub Label1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblHead.Paint
        DrawPanelGardient(lblHead, e.Graphics)
    End Sub

    Private Sub lblTasks_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblTasks.Paint
        DrawPanelFrame(lblTasks, e.Graphics, Tasks, GetIcon(Shell32Path, 57, IconSize.Small))
    End Sub

    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        DrawVisualFrame(Me, e.Graphics)
    End Sub


    Private Sub Label1_Paint_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblDetails.Paint
        DrawPanelFrame(lblDetails, e.Graphics, Details, Nothing)
    End Sub

    ' disable keyinput in treeview
    Private Sub TV_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TV.KeyPress
        Select Case e.KeyChar
            ' Only Enter's character is swallowed; TV_KeyDown already handles Enter by editing.
            Case ControlChars.Cr
                e.Handled = True
        End Select
    End Sub

    Private Sub panel_settings_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_settings.Paint
        DrawPanelBackground(panel_settings, e.Graphics, Task_Settings_Tip)
    End Sub
    Public Sub GetSettings()

        ' Lists every Lang\*.xml that can be read, preselects the current language and resets the
        ' author fields until a selection fills them.
        Dim FoundLanguageIndex As Integer = -1
        Dim LanguageFiles As String()
        Dim LanguageFile As String
        Dim FileChangeDate As Date
        Dim LanguageName As String
        Dim LanguageVersion As String
        Dim LanguageItem As String = "%s (v%v, %d)"
        Dim ListIndex As Integer


        ' update local var 
        ListIndex = -1

        ' get language list 
        cbLanguages.Items.Clear()
        LngFileList.Clear()
        If IO.Directory.Exists(Application.StartupPath + "\Lang") = True Then

            LanguageFiles = IO.Directory.GetFiles(Application.StartupPath + "\Lang", "*.xml")

            For Each LanguageFile In LanguageFiles

                Try
                    ' The XML reader works on the shared LanguageXML, so it must point at this
                    ' file before the two reads.
                    LanguageXML = LanguageFile
                    FileChangeDate = IO.File.GetLastWriteTime(LanguageFile)
                    LanguageName = XML.GetXMLValLng("Main", "Language", "??")
                    LanguageVersion = XML.GetXMLValLng("Main", "Version", "??")

                    ' add to combobox 
                    cbLanguages.Items.Add(LanguageItem.Replace("%s", LanguageName). _
                                          Replace("%v", LanguageVersion).Replace("%d", FileChangeDate.ToShortDateString))

                    LngFileList.Add(LanguageFile)


                    ' Paths are compared without case; a match becomes the preselected index.
                    If LanguageFile.ToLower = ConfigRecentLanguageFile.ToLower Then
                        ListIndex = LngFileList.IndexOf(LanguageFile)
                    End If

                Catch ex As Exception
                    ' error while parsing file 
                End Try

            Next

        End If

        ' Setting SelectedIndex below raises cbLanguages_SelectedIndexChanged, which fills these
        ' fields for the chosen file.
        lblAuthorName.Text = "-"
        lblAuthorLocation.Text = "-"
        llAuthorMail.Text = "-"
        llAuthorWWW.Text = "-"

        ' set current language 
        If ListIndex >= 0 Then _
            cbLanguages.SelectedIndex = ListIndex

        ' Apply and edit need a selected language; an empty list disables the combo box.
        cmdApplyLanguage.Enabled = cbLanguages.SelectedIndex >= 0
        cmdEditLanguage.Enabled = cbLanguages.SelectedIndex >= 0
        cbLanguages.Enabled = cbLanguages.Items.Count > 0

        ' other options 
        chxUpdate.Checked = ConfigAllowAutoUpdate


    End Sub

    Private Sub chxUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chxUpdate.CheckedChanged
        ' Stored at once and written by SaveSettings when the form closes.
        ConfigAllowAutoUpdate = chxUpdate.Checked
    End Sub

    Private Sub cmdApplyLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyLanguage.Click

        ' The path is remembered only after LoadLanguageFile succeeds, so a failing file leaves
        ' the old setting; SetLabels then relabels the form and menus.
        If cbLanguages.SelectedIndex >= 0 Then
            Try
                LoadLanguageFile(CStr(LngFileList(cbLanguages.SelectedIndex)))
                ConfigRecentLanguageFile = CStr(LngFileList(cbLanguages.SelectedIndex))
                SetLabels()
                Registry.CurrentUser.CreateSubKey(APR_REG)

            Catch ex As Exception
                ShowErrorMsg(ex)
            End Try
        End If
    End Sub
    Public Sub GetLanguageInfo(ByVal LngFile As String)
        ' Points the shared LanguageXML at this file, so later XML reads use it until something
        ' sets it again.
        LanguageXML = LngFile
        Try
            lblAuthorName.Text = XML.GetXMLValLng("Author", "Name", "-")
            lblAuthorLocation.Text = XML.GetXMLValLng("Author", "Location", "-")
            llAuthorMail.Text = XML.GetXMLValLng("Author", "Mail", "-")
            llAuthorWWW.Text = XML.GetXMLValLng("Author", "Website", "-")
        Catch ex As Exception
            ShowErrorMsg(ex)
        End Try
    End Sub
    Private Sub cbLanguages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLanguages.SelectedIndexChanged
        ' Fills the author fields for the chosen file and enables apply and edit.
        If cbLanguages.SelectedIndex >= 0 Then
            Try
                GetLanguageInfo(CStr(LngFileList(cbLanguages.SelectedIndex)))
                cmdApplyLanguage.Enabled = cbLanguages.SelectedIndex >= 0
                cmdEditLanguage.Enabled = cbLanguages.SelectedIndex >= 0

            Catch ex As Exception
                ShowErrorMsg(ex)
            End Try
        End If
    End Sub

    Private Sub cmdEditLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditLanguage.Click
        If cbLanguages.SelectedIndex >= 0 Then
            Try
                ' Opens the selected language file in Notepad, quoted for spaces.
                Process.Start("notepad.exe", " " & """" & LngFileList(cbLanguages.SelectedIndex) & ControlChars.Quote)
            Catch ex As Exception
                ShowErrorMsg(ex)
            End Try
        End If
    End Sub

    Private Sub llAuthorMail_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llAuthorMail.LinkClicked
        ' The label's text is used as the address, so "-" is passed when the file names no author
        ' mail.
        WriteEmail(llAuthorMail.Text)
    End Sub

    Private Sub llAuthorWWW_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llAuthorWWW.LinkClicked
        GotoURL(llAuthorWWW.Text)
    End Sub

End Class
