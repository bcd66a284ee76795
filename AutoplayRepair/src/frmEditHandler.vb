' Creates or edits an AutoPlay handler in HKEY_LOCAL_MACHINE through a dialog. On load the form
' either starts blank in create mode or fills its fields from the selected handler's registry key,
' splitting the stored command line into application and arguments and taking a snapshot of those
' first values. On OK, create mode writes a new Handlers subkey, its EventHandlers listing and a
' shell verb under SOFTWARE\Classes, while edit mode writes back only the values that differ from
' the snapshot. The icon choice lives in IconFile and IconIndex, which the browse buttons, the
' icon path box and the list view all set, and the icon list is filled on the window's thread.
Imports Microsoft.Win32
Imports System.IO

Public Class frmEditHandler
    ''' <summary>
    ''' Passed to GetHandlerCategoryKeyName to pick the EventHandlers category that lists a newly
    ''' created handler.
    ''' </summary>
    Public HandlerIndex As modMain._EventHandlers
    ''' <summary>
    ''' Replaced on load by the selected item's name when there is one. Empty means creation makes
    ''' up a timestamped name, and a name starting with "MS" skips the application file check on OK.
    ''' </summary>
    Public HandlerName As String
    ''' <summary>
    ''' Set by the caller, and also forced True on load when no handler key is available.
    ''' </summary>
    Public CreateMode As Boolean
    ''' <summary>
    ''' Handlers key of the selected item, through which every edit-mode read and write goes.
    ''' </summary>
    Dim regkey As RegistryKey
    ''' <summary>
    ''' Current icon choice, saved to DefaultIcon as "file,index".
    ''' </summary>
    Dim IconFile As String
    Dim IconIndex As Integer
    ''' <summary>
    ''' Earlier icon choice, written back to the path and index boxes when a newly picked file
    ''' yields no icons.
    ''' </summary>
    Dim OldIconfile As String
    Dim Oldindex As Integer

    ''' <summary>
    ''' Values from CreateDataSnapShot. cmdApply_Click compares against them so that unchanged
    ''' fields are not rewritten.
    ''' </summary>
    Dim text_action As String
    Dim text_provider As String
    Dim text_appANDargs As String
    Dim text_icon As String
    Dim text_iconindex As String

    ''' <summary>
    ''' Shown under Button4. Its item 0 inserts the quoted "%L" argument.
    ''' </summary>
    Dim ContextMenu1 As New ContextMenu

    ''' <summary>
    ''' Called only after load has filled the fields from the registry. The application and
    ''' arguments are joined by one space, the same way cmdApply_Click builds the value it compares
    ''' against this snapshot.
    ''' </summary>
    Public Sub CreateDataSnapShot()
        text_action = TextBox1.Text
        text_provider = TextBox2.Text
        text_appANDargs = TextBox5.Text & " " & TextBox6.Text
        text_icon = IconFile
        ' The integer is stored as text, so an index of 3 becomes "3" and is later joined to the
        ' file name for a single string comparison.
        text_iconindex = IconIndex
    End Sub

    ''' <summary>
    ''' Writes to three places: values under Handlers\&lt;name&gt;, a value named after the handler
    ''' under EventHandlers\&lt;category&gt;, and
    ''' SOFTWARE\Classes\APR_MediaHandlers\shell\&lt;verb&gt; with its command. Every handler
    ''' created here shares that one ProgID and differs only by verb.
    ''' </summary>
    Public Sub CreateNewEventhandler()
        Dim prognid As String = "APR_MediaHandlers"

        'Invokeverb estä samennimisten overrite
        Dim invokeverb As String = "AutoPlayCustomHandler_" & Format(Now, "yyyyMMddHHmmss")

        Dim str_openforedit_sw As String = invokeverb

        Dim AHCkey As String
        ' A result of "???" makes the EventHandlers step below get skipped.
        Dim EventHandlerCategoryName As String = modMain.GetHandlerCategoryKeyName(HandlerIndex)
        Dim RegKeyHandlers As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\"
        Dim RegKeyEventHandlers As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\"


        'Nimetön = Custom antaminen
        If HandlerName = "" Then
            ' The format yields fourteen digits, down to the second.
            AHCkey = "AutoPlayCustomHandler_" & Format(Now, "yyyyMMddHHmmss")
        Else
            AHCkey = Me.HandlerName
        End If

        Dim keyname As String = AHCkey

        ''Luodaan handler
        Registry.LocalMachine.OpenSubKey(RegKeyHandlers, True).CreateSubKey(keyname)
        Dim rk As RegistryKey

        ' The subkey just created is reopened writable so that its values can be set.
        rk = Registry.LocalMachine.OpenSubKey(RegKeyHandlers & keyname, True)
        rk.SetValue("Action", Me.TextBox1.Text)
        ' Joined as file and index with a comma, so Shell32Path with -338 is stored as
        ' "<path>,-338".
        rk.SetValue("DefaultIcon", Me.IconFile & "," & Me.IconIndex)
        rk.SetValue("InvokeProgID", prognid)
        ' This verb name ties the handler to the shell verb key written at the end of this method.
        rk.SetValue("InvokeVerb", invokeverb)
        rk.SetValue("Provider", Me.TextBox2.Text)

        rk = Nothing


        'Jos ei onnistu ..
        If EventHandlerCategoryName <> "???" Then
            ' The category lists handlers as value names with empty data. If the category key does
            ' not exist, it is created with the value and then reopened.
            rk = Registry.LocalMachine.OpenSubKey(RegKeyEventHandlers & EventHandlerCategoryName, True)
            If rk Is Nothing Then
                Registry.LocalMachine.CreateSubKey(RegKeyEventHandlers & EventHandlerCategoryName).SetValue(keyname, "")
                rk = Registry.LocalMachine.OpenSubKey(RegKeyEventHandlers & EventHandlerCategoryName, True)
            End If
            rk.SetValue(keyname, "")
            rk.Close()
        End If

        ' The command's default value is the application and arguments joined by a space. The
        ' verb's default value, set on the next line, is the action text.
        Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", True).CreateSubKey(prognid & "\shell\" & invokeverb & "\command\").SetValue("", TextBox5.Text & " " & TextBox6.Text)
        Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", True).CreateSubKey(prognid & "\shell\" & invokeverb).SetValue("", TextBox1.Text)
    End Sub

    ''' <summary>
    ''' Sets the captions from modLang strings. It is called once, from load, because each call adds
    ''' another menu item.
    ''' </summary>
    Public Sub SetLabels()
        Me.GroupBox1.Text = modLang.sGeneral
        Me.GroupBox2.Text = modLang.sIcon
        ' For example, an sIcon of "Icon" gives "Icon >>". The arrows show ">>" while the icon
        ' panel is collapsed and "<<" while it is open.
        Me.cmdIcon.Text = "%s >>".Replace("%s", modLang.sIcon)
        Me.cmdApply.Text = modLang.sOK
        Me.cmdCancel.Text = modLang.sCancel

        Me.Label1.Text = modLang.frmHandlerEdit_Action
        Me.Label2.Text = modLang.frmHandlerEdit_Provider
        Me.Label3.Text = modLang.frmHandlerEdit_Application
        Me.Label4.Text = modLang.frmHandlerEdit_Arguments

        ' This is menu item 0, the index that ContextMenu1_OnClick reacts to.
        Me.ContextMenu1.MenuItems.Add("%L (%s)".Replace("%s", modLang.frmHandlerEdit_ArgDrive), AddressOf ContextMenu1_OnClick)
    End Sub

    ''' <summary>
    ''' Fills the form before it is shown: defaults for create mode, otherwise values read from the
    ''' selected handler's key.
    ''' </summary>
    Private Sub frmModify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetLabels()
        ' When an item is selected, its key and name override anything the caller set.
        If Not modMain.SelItem Is Nothing Then
            Me.regkey = modMain.SelItem.regkey_Handler
            Me.HandlerName = modMain.SelItem.EventHandlerName
        End If

        ' 208 is the collapsed height. Button1_Click switches between it and 432.
        Me.Height = 208
        Me.IconFile = modMain.Shell32Path
        Me.IconIndex = -338

        If CreateMode = True Then
            ' New handlers default to the quoted "%L" argument.
            TextBox6.Text = """%L"""
            Me.Icon = modMain.GetIcon(modMain.Shell32Path, -338, modMain.IconSize.Large)
        Else
            'Try set prevalues from registry
            Dim action As String
            Dim Provider As String

            ' Without a key there is nothing to read, so the form falls back to create mode.
            ' action and Provider were never assigned, so the boxes come out empty.
            If regkey Is Nothing Then
                CreateMode = True
                TextBox1.Text = action
                TextBox2.Text = Provider
                TextBox5.Text = ""
            Else
                'Read Action
                Dim sHKCR_sAction As String
                ' A value starting with "@" is an indirect resource string. The box then shows the
                ' item's resolved text and is locked, and cmdApply_Click skips read-only boxes.
                sHKCR_sAction = regkey.GetValue("Action", action)
                If sHKCR_sAction Like "@*" Then
                    TextBox1.Text = modMain.SelItem.sAction
                    TextBox1.ReadOnly = True
                Else
                    TextBox1.Text = regkey.GetValue("Action", action)
                End If

                'Read Provider

                Dim sHKCR_sProvider As String
                sHKCR_sProvider = regkey.GetValue("Provider", Provider)

                If sHKCR_sProvider Like "@*" Then
                    TextBox2.Text = modMain.SelItem.sProvider
                    TextBox2.ReadOnly = True
                Else
                    TextBox2.Text = regkey.GetValue("Provider", Provider)
                End If

                'Read icon
                IconFile = modMain.SelItem.sIconFile
                IconIndex = modMain.SelItem.sIconIndex

                'Read Application and arguments
                Dim sInvokeProgID As String
                Dim sInvokeVerb As String
                ' "<Missing>" stands in when the value is absent, so the path built below names a
                ' key that most likely does not exist.
                sInvokeProgID = regkey.GetValue("InvokeProgID", "<Missing>")
                sInvokeVerb = regkey.GetValue("InvokeVerb", "<Missing>")


                Try
                    ' A ProgID with a CLSID subkey has no command line to edit, so the application
                    ' and argument controls are locked.
                    If Me.IsCLSIDonly(sInvokeProgID) = True Then
                        EnableIfMS(False)
                    End If

                    ' If the command key is missing, commandkey is Nothing and GetValue throws,
                    ' which leads to the "<Unknown>" branch.
                    Dim commandkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\" & sInvokeProgID & "\shell\" & sInvokeVerb & "\command", True)
                    Dim appline As String = commandkey.GetValue("", "")
                    commandkey.Close()

                    ' The split is tried at a quoted path ending in exe", then at a bare .exe,
                    ' then at .dll. An empty TextBox5 means the previous pattern found no match.
                    GetFilePath(appline, "*.exe""")
                    If TextBox5.Text.Length = 0 Then GetFilePath(appline, "*.exe")
                    If TextBox5.Text.Length = 0 Then GetFilePath(appline, "*.dll")

                Catch ex As Exception
                    ' "<Unknown>" also makes cmdApply_Click leave the command untouched.
                    TextBox5.Text = "<Unknown>"
                    TextBox5.Tag = False
                    TextBox6.Text = ""
                End Try

                ' Taken after every field is filled, so it records what the registry held.
                CreateDataSnapShot()
                'If one of the EventHandlerCategoryNameTags clsids, disable nokkaelämän and override

                If Me.HandlerName = "MSOpenFolder" Or Me.HandlerName = "MSCDBurningOnArrival" Then EnableIfMS(False)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Tests ever longer prefixes of the command and splits at the first one that matches the Like
    ''' pattern. For "C:\a.exe" in quotes followed by a quoted "%L", with pattern *.exe", the first
    ''' 10-character prefix matches. The quoted path goes to TextBox5 and the trimmed rest goes to
    ''' TextBox6. With no match, both boxes stay as they were.
    ''' </summary>
    Private Sub GetFilePath(ByVal commandstring As String, ByVal separator As String)

        For dl As Integer = 0 To Len(commandstring) - 1
            Dim sub1 As String = commandstring.Substring(0, dl + 1)
            If sub1 Like separator Then
                TextBox5.Text = commandstring.Substring(0, dl + 1).Trim
                TextBox6.Text = commandstring.Substring(dl + 1, Len(commandstring) - dl - 1).Trim
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only menu item 0 has an action.
    ''' </summary>
    Public Sub ContextMenu1_OnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mni As MenuItem = CType(sender, MenuItem)
        Dim mnadd As Integer = mni.Index
        If mnadd = 0 Then
            TextBox6.Text = """%L"""
        End If
    End Sub

    ''' <summary>
    ''' False locks the application and argument boxes and disables the two buttons next to them.
    ''' </summary>
    Public Sub EnableIfMS(ByVal Enabled As Boolean)
        TextBox5.ReadOnly = Not Enabled
        TextBox6.ReadOnly = Not Enabled
        Button3.Enabled = Enabled
        Button4.Enabled = Enabled
    End Sub

    ''' <summary>
    ''' True when the ProgID has a CLSID subkey, and False for an empty ProgID or a missing subkey.
    ''' </summary>
    Public Function IsCLSIDonly(ByVal sInvokeProgID As String) As Boolean
        Dim result As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\" & sInvokeProgID & "\CLSID\", True)
        If sInvokeProgID = "" Then Return False
        If result Is Nothing Then Return False Else result.Close() : Return True
    End Function

    ''' <summary>
    ''' Checks that the files exist, then either creates the handler or writes back only the fields
    ''' changed since the snapshot. It sets DialogResult to OK only when it gets past the checks.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        ' Quotes are trimmed so that a quoted path can still be found on disk.
        If Me.HandlerName Like "MS*" = False Then
            If File.Exists(Me.TextBox5.Text.Trim(""""c)) = False Then MsgBox(modLang.Msg_NoSuchFile.Replace("%s", Me.TextBox5.Text), MsgBoxStyle.Exclamation) : Exit Sub
        End If

        If File.Exists(IconFile.Trim(""""c)) = False Then MsgBox(modLang.Msg_NoSuchFile.Replace("%s", IconFile.Trim(""""c)), MsgBoxStyle.Exclamation) : Exit Sub

        If CreateMode = True Then
            'Create new eventhandler
            CreateNewEventhandler()

        Else
            'Update vanha entry
            Dim fc_CurrentAction As String
            Dim fc_CurrentProvider As String

            ' The current registry text is read so that "@" indirect values are never overwritten,
            ' whatever the box holds.
            fc_CurrentAction = regkey.GetValue("Action", "")
            fc_CurrentProvider = regkey.GetValue("Provider", "")

            'New icon
            Dim fc_thisicon As String
            Dim fc_thisindex As String

            fc_thisicon = IconFile
            fc_thisindex = IconIndex

            'If read the icon from where i handled it and the file exists
            'if the files still exist (Or user has erased it)
            If text_icon.ToLower & text_iconindex <> fc_thisicon.ToLower & fc_thisindex Then
                ' Written only when file plus index differ from the snapshot. The file part is
                ' compared in lower case, so "C:\X.dll" with "3" equals "c:\x.dll" with "3" and
                ' nothing is written.
                If System.IO.File.Exists(fc_thisicon) = True Then
                    regkey.SetValue("DefaultIcon", fc_thisicon & "," & fc_thisindex)
                End If

            End If

            ''action if !one of BuiltIn
            If TextBox1.ReadOnly = False Then
                Dim str_action As String
                str_action = TextBox1.Text
                If str_action <> "" Then
                    If text_action <> str_action Then
                        If fc_CurrentAction Like "@*" = False Then
                            'Onko action kuin regkey.getvalue("action) eli current
                            regkey.SetValue("Action", str_action)
                            ' The verb's default value, the text shown for the verb, is kept in
                            ' step with the new action.
                            Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", True).CreateSubKey(regkey.GetValue("InvokeProgID", "") & "\shell\" & regkey.GetValue("InvokeVerb", "")).SetValue("", str_action)
                        End If
                    End If
                End If
            End If

            If TextBox2.ReadOnly = False Then
                Dim str_provider As String
                str_provider = TextBox2.Text
                If str_provider <> "" Then
                    If text_provider <> str_provider Then
                        If fc_CurrentProvider Like "@*" = False Then
                            regkey.SetValue("Provider", str_provider)
                        End If
                    End If
                End If
            End If
            Dim sInvokeProgID As String = regkey.GetValue("InvokeProgID", "")

            Dim fc_thisappandargs As String
            fc_thisappandargs = TextBox5.Text & " " & TextBox6.Text

            ' "<Unknown>" means the command could not be read on load, so it is not rewritten.
            If TextBox5.Text <> "<Unknown>" Then
                If text_appANDargs.ToLower <> fc_thisappandargs.ToLower Then

                    ' ProgIDs backed by a CLSID have no command line to change.
                    If Me.IsCLSIDonly(sInvokeProgID) = False Then


                        'Edit application path created by us
                        Dim AHCkey As String
                        Dim InvokeVerb As String
                        Dim ProgID As String
                        ' Used only as the fallback verb name when the handler has none stored,
                        ' just as APR_MediaHandlers is the fallback ProgID.
                        AHCkey = "AutoPlayCustomHandler_" & Format(Now, "yyyyMMddHHmmss")

                        ProgID = regkey.GetValue("InvokeProgID", "APR_MediaHandlers")
                        InvokeVerb = regkey.GetValue("InvokeVerb", AHCkey)

                        ' Storing the values back makes the handler point at the key written next,
                        ' even when the fallbacks were used.
                        regkey.SetValue("InvokeProgID", ProgID)
                        regkey.SetValue("InvokeVerb", InvokeVerb)
                        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Classes\" & ProgID & "\shell\" & InvokeVerb & "\command")
                            .SetValue("", fc_thisappandargs)
                            .Close()
                        End With

                        ' Reading the names back from regkey gives the same ProgID and verb that
                        ' were just stored.
                        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Classes\" & regkey.GetValue("InvokeProgID", "") & "\shell\" & regkey.GetValue("InvokeVerb", ""))
                            .SetValue("", TextBox1.Text)
                            .Close()
                        End With
                    End If
                End If
            End If

            'App/Args
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Browses for an icon source file and loads its icons into the list.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim openicon As New OpenFileDialog

        openicon.Filter = "%a (*.ico)|*.ico|%b (*.exe)|*.exe|%c (*.dll)|*.dll|%d (*.icl)|*.icl|%e (*.ico, *.icl, *.dll, *.exe)|*.ico;*.exe;*.dll;*.icl". _
                            Replace("%a", modLang.sIcons). _
                            Replace("%b", modLang.sExecutables). _
                            Replace("%c", modLang.sLibraries). _
                            Replace("%d", modLang.sIconLibraries). _
                            Replace("%e", modLang.sAllFiles)

        ' 5 is the combined "all" filter, because FilterIndex counts from 1.
        openicon.FilterIndex = 5
        openicon.CheckFileExists = True

        ' A cancelled dialog keeps the icon file and index as they were.
        If openicon.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' Kept so that a file without icons can put the earlier choice back.
        OldIconfile = IconFile
        Oldindex = IconIndex

        IconFile = openicon.FileName
        IconIndex = 0

        If openicon.FileName <> "" Then threadloadicons()

    End Sub

    'lataa iconit
    Public Sub threadloadicons()
        ' Each call replaces t with a new thread, so the closing check only ever sees the latest
        ' one.
        t = New System.Threading.Thread(AddressOf LoadIcons)
        t.Start()
    End Sub

    ''' <summary>
    ''' Started on a worker thread, it hands itself to the window's thread, which owns the controls,
    ''' so loads run there one after another.
    ''' </summary>
    Public Sub LoadIcons()
        If Me.InvokeRequired Then Me.Invoke(New MethodInvoker(AddressOf LoadIcons)) : Exit Sub
        Dim icon As Icon = Me.Icon
        Dim lvi As New ListViewItem
        Dim ic As ImageList
        'indeksi
        Dim index As Integer = 0
        ic = New ImageList
        'icon arraylist
        Dim alist As New ArrayList
        ic.ColorDepth = ColorDepth.Depth32Bit

        ' The 32x32 size matches the Large icons that GetIcon is asked for.
        ic.ImageSize = New Size(32, 32)

        ' Buttons stay disabled until the load ends. TextBox3 is made read-only so that typing
        ' cannot start another load.
        EnableControls(False)

        Me.TextBox3.Text = modLang.Msg_LoadingIcons
        ' The index box shows 0 while icons load.
        Me.TextBox4.Text = 0

        LV.Items.Clear()
        LV.LargeImageList = ic
        LV.SmallImageList = ic
        LV.BeginUpdate()
        ' Reads icons at index 0, 1, 2 and on. The only way out is an exception from GetIcon or
        ' Images.Add.
        Do
            Try
                'get seuraava ico
                icon = modMain.GetIcon(IconFile, index, modMain.IconSize.Large)

                'lis iko
                ic.Images.Add(icon)

                'new lvi
                lvi = New ListViewItem

                'listviewitem txt
                lvi.Text = "%s #".Replace("%s", modLang.sIcon) & index

                'listviewitem imgndėks = index
                lvi.ImageIndex = index

                ' add lvi arraylist

                alist.Add(lvi)

                ' Each successful add appends to the ImageList, so an item's ImageIndex equals its
                ' position.
                index = index + 1
            Catch ex As Exception
                Exit Do
            End Try

        Loop
        'quit if zero
        If alist.Count = 0 Then EnableControls(True) : LV.EndUpdate() : Me.TextBox3.Text = Me.OldIconfile : Me.TextBox4.Text = Me.Oldindex : MsgBox(modLang.Msg_NoIconsInFile, MsgBoxStyle.Information) : Exit Sub

        'else, add

        LV.Items.AddRange(alist.ToArray(GetType(ListViewItem)))
        ' When a file gives no icons, the earlier choice is restored and nothing is added.
        LV.EndUpdate()

        ' Setting TextBox3 fires TextBox3_TextChanged, which returns at once because the text
        ' equals IconFile. In the no-icons case, OldIconfile is written instead, which differs, so
        ' an existing old file gets loaded again.
        Me.TextBox3.Text = IconFile
        Me.TextBox4.Text = IconIndex
        EnableControls(True)

    End Sub

    ''' <summary>
    ''' Turns the buttons and the icon path box on or off together, around icon loading.
    ''' </summary>
    Public Sub EnableControls(ByVal Enabled As Boolean)
        cmdCancel.Enabled = Enabled
        cmdIcon.Enabled = Enabled
        cmdApply.Enabled = Enabled
        Button2.Enabled = Enabled
        TextBox3.ReadOnly = Not Enabled
    End Sub

    ''' <summary>
    ''' On Error Resume Next absorbs the error from reading SelectedItems(0) when nothing is
    ''' selected.
    ''' </summary>
    Private Sub LV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV.Click
        On Error Resume Next
        Dim lvi As ListViewItem = Me.LV.SelectedItems(0)
        If Not lvi Is Nothing Then
            Me.TextBox4.Text = lvi.Index
        End If
    End Sub

    ''' <summary>
    ''' Opens or collapses the icon panel, and starts a load only when it opens.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIcon.Click
        'avaa hakuik

        If Me.Height = 208 Then

            ' A missing icon file falls back to Shell32Path at index 0.
            If System.IO.File.Exists(IconFile) = False Then
                IconFile = Shell32Path
                IconIndex = 0
            End If

            ' The load enables the button again when it has run.
            Me.cmdIcon.Enabled = False
            Me.threadloadicons()
            Me.Height = 432
            Me.cmdIcon.Text = "%s <<".Replace("%s", modLang.sIcon)
        Else
            Me.Height = 208
            Me.cmdIcon.Text = "%s >>".Replace("%s", modLang.sIcon)
        End If
    End Sub

    ''' <summary>
    ''' Created but never started, so the closing check has a thread to look at before any load
    ''' runs.
    ''' </summary>
    Private t As New System.Threading.Thread(AddressOf LoadIcons)

    ''' <summary>
    ''' Typing the path of an existing file that differs from the current one loads its icons,
    ''' starting at index 0.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If File.Exists(TextBox3.Text) = True Then
            If IconFile = TextBox3.Text Then Exit Sub
            IconFile = TextBox3.Text
            IconIndex = 0
            Me.threadloadicons()
        End If
    End Sub

    ''' <summary>
    ''' Picks an application, which becomes both the command and the icon source.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'habrowse dialogi
        Dim openAppDialog As New OpenFileDialog
        openAppDialog.Filter = "%a (*.exe)|*.exe".Replace("%a", modLang.sExecutables)
        openAppDialog.FilterIndex = 1
        openAppDialog.CheckFileExists = True
        openAppDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        ' A cancelled dialog leaves FileName empty, so GetNewIcon is skipped.
        openAppDialog.ShowDialog(Me)

        Me.OldIconfile = Me.IconFile
        Me.Oldindex = Me.IconIndex
        ' set oldicon
        If openAppDialog.FileName <> "" Then GetNewIcon(openAppDialog.FileName)
        openAppDialog.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Makes the chosen file the application and the icon source, and resets the arguments to the
    ''' quoted "%L".
    ''' </summary>
    Public Sub GetNewIcon(ByVal file As String)

        'new file
        IconFile = file
        IconIndex = 0
        ' A height over 300 means the icon panel is open, so the list is reloaded to show this
        ' file.
        If Me.Height > 300 Then threadloadicons()
        TextBox5.Text = file
        TextBox6.Text = """%L"""
        'jos tiedol lataa
        Try
            ' The form's Icon is what pic_Paint draws. It falls back to the Shell32Path icon when
            ' the file gives none.
            Icon = modMain.GetIcon(IconFile, 0, modMain.IconSize.Large)
        Catch ex As Exception
            ' jo exe
            Me.Icon = modMain.GetIcon(modMain.Shell32Path, -338, modMain.IconSize.Large)
        End Try
        ' Refresh repaints pic so that the new icon shows.
        pic.Refresh()

    End Sub

    ''' <summary>
    ''' The menu opens 22 pixels below the button's top-left corner.
    ''' </summary>
    Private Sub Button4_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseDown
        ContextMenu1.Show(Button4, New Point(0, 22))
    End Sub

    Private Sub pic_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        e.Graphics.DrawIcon(Me.Icon, 0, 0)
    End Sub

    ''' <summary>
    ''' The selection drives IconIndex. An empty selection throws and sets IconIndex to 0.
    ''' </summary>
    Private Sub LV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV.SelectedIndexChanged
        Try
            IconIndex = LV.SelectedItems(0).Index
        Catch ex As Exception
            IconIndex = 0
        End Try
    End Sub

    Private Sub frmModify_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Closing is refused while the loading thread runs, before it has handed the load to this
        ' window's thread.
        If t.ThreadState = Threading.ThreadState.Running Then
            MsgBox(modLang.Msg_LoadingIcons, MsgBoxStyle.Information)
            e.Cancel = True
        End If
    End Sub

End Class
