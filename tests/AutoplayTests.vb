Imports System.IO
Imports Microsoft.Win32
Imports Autoplay_Repair

''' <summary>
''' Each test gets a fresh instance: the constructor imports the fixture handlers and opens the main
''' form, and Dispose removes them again. All instances share one registry, so anything a test
''' leaves behind would show up in the next test's lists. Key names come back in lower case, but
''' category value names keep their case, which is why some checks ignore case and others don't.
''' </summary>
Public Class AutoplayTests
    Implements IDisposable

    ''' <summary>
    ''' The trailing backslash lets names be appended directly; "Handlers",
    ''' "EventHandlers\&lt;category&gt;" and "Handlers\&lt;name&gt;" all hang off this path under
    ''' HKEY_LOCAL_MACHINE.
    ''' </summary>
    Const AUTOPLAY As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\"
    ' Spelled as the program spells it: Mono's registry keeps the values of "key\" and "key" apart.
    Const DEFAULTS As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\"
    ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ReadOnly Player As String = Path.Combine(Dir, "player.exe")
    ReadOnly frm As frmMain
    ReadOnly Box As ListBoxEx

    Public Sub New()
        ' An empty file is enough for the handler's command to point at a program that exists; the
        ' add test shows that a missing program raises a message box and writes nothing.
        File.WriteAllText(Player, "")
        ' A third-party handler in two categories whose action is a shell32 reference, and one that
        ' no category names. This host's registry gives key names in lower case.
        ImportReg("[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "Handlers\TestRefHandler]" & vbCrLf &
                  """Action""=""@%SystemRoot%\\system32\\shell32.dll,-17170""" & vbCrLf &
                  """Provider""=""Test Provider""" & vbCrLf &
                  """InvokeProgID""=""TestProgID""" & vbCrLf & """InvokeVerb""=""play""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\SOFTWARE\Classes\TestProgID\shell\play\command]" & vbCrLf &
                  "@=""\""" & Player.Replace("\", "\\") & "\"" \""%L\""""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "Handlers\TestUnused]" & vbCrLf &
                  """Action""=""Unused action""" & vbCrLf & """Provider""=""Nobody""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "EventHandlers\PlayMusicFilesOnArrival]" & vbCrLf & """TestRefHandler""=""""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "EventHandlers\PlayVideoFilesOnArrival]" & vbCrLf & """TestRefHandler""=""""" & vbCrLf)
        ' The form is shown only after the import, so its first load already lists the fixture
        ' handlers; Box is then reached by its member name.
        frm = ShowMain()
        Box = Field(Of ListBoxEx)(frm, "Box")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
        Dim Handlers As RegistryKey = Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers", True)
        For Each Name As String In Handlers.GetSubKeyNames()
            If Not Name.StartsWith("ms") Then Handlers.DeleteSubKeyTree(Name)
        Next
        For Each Category As String In Registry.LocalMachine.OpenSubKey(AUTOPLAY & "EventHandlers").GetSubKeyNames()
            Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(AUTOPLAY & "EventHandlers\" & Category, True)
            For Each Name As String In Key.GetValueNames()
                If Not Name.StartsWith("MS") Then Key.DeleteValue(Name)
            Next
        Next
        ' CreateSubKey opens the key even when no test wrote a default, and every value under it
        ' is cleared, so no default selection carries over to the next test.
        Dim DefaultKey As RegistryKey = Registry.CurrentUser.CreateSubKey(DEFAULTS)
        For Each Name As String In DefaultKey.GetValueNames()
            DefaultKey.DeleteValue(Name)
        Next
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>
    ''' A snapshot of the box's items in display order, taken again on each call so that it reflects
    ''' any reload.
    ''' </summary>
    Function Items() As List(Of ListBoxExItem)
        Return Box.Items.Cast(Of ListBoxExItem).ToList()
    End Function

    Function Names() As List(Of String)
        Return Items().Select(Function(i) i.EventHandlerName).ToList()
    End Function

    ''' <summary>
    ''' The name is matched ignoring case because some names come from lower-cased key names. A name
    ''' that isn't listed gives index -1, which leaves nothing selected.
    ''' </summary>
    Sub SelectHandler(ByVal Name As String)
        Box.SelectedIndex = Names().FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
    End Sub

    ''' <summary>
    ''' Opens the category key writable, named by GetHandlerCategoryKeyName for the enum value.
    ''' OpenSubKey returns Nothing when the key is absent.
    ''' </summary>
    Function Category(ByVal Index As _EventHandlers) As RegistryKey
        Return Registry.LocalMachine.OpenSubKey(AUTOPLAY & "EventHandlers\" & GetHandlerCategoryKeyName(Index), True)
    End Function

    <Fact>
    Sub EachTabListsItsHandlersAndTheDetailsExplainTheSelectedOne()
        ' The first tab lists the built-in MSOpenFolder and the fixture handler. The handler's
        ' text is its shell32 reference resolved to "Play audio", and its second line is the
        ' Provider value.
        Assert.Equal({"MSOpenFolder", "TestRefHandler"}, Names())
        Dim Item As ListBoxExItem = Items()(1)
        Assert.Equal("Play audio", Item.Text)
        Assert.Equal("Test Provider", Item.Text2)
        Assert.NotNull(Item.Icon)
        SelectHandler("TestRefHandler")
        ' Selecting an item fills the "desc" control in Panel2 with the details text.
        Assert.Equal(Details_AutoplayManager_04, frm.Panel2.Controls("desc").Text)

        ' The category's default is marked.
        Registry.CurrentUser.CreateSubKey(DEFAULTS).SetValue("PlayMusicFilesOnArrival", "TestRefHandler")
        ' The default is read from HKEY_CURRENT_USER only when the tab loads, so the list is
        ' reloaded before the check. The marked item's text gains AutoplayHandler_Default after a
        ' space.
        frm.GetAutoplayHandlers(_EventHandlers.MusikFiles)
        Assert.Equal("Play audio " & AutoplayHandler_Default, Items()(1).Text)

        ' The last tab lists the handlers no category names, less the four built-in prompts.
        frm.cTab.SelectedIndex = frm.cTab.TabCount - 1
        ' Names on the last tab come from key names, hence the comparison that ignores case; every
        ' item there carries the UnUsed flag, and its details add a second text after a space.
        Assert.Equal({"TestUnused"}, Names(), StringComparer.OrdinalIgnoreCase)
        Assert.True(Items().All(Function(i) i.UnUsed))
        SelectHandler("TestUnused")
        Assert.Equal(Details_AutoplayManager_04 & " " & Details_AutoplayManager_05, frm.Panel2.Controls("desc").Text)
    End Sub

    <Fact>
    Sub NewHandlerWritesHandlerCategoryAndVerbAndAMissingFileWritesNothing()
        ' Made on the Unused tab, it goes into no category.
        frm.cTab.SelectedIndex = frm.cTab.TabCount - 1
        ' The answer is set up before Handler_Add, which opens the edit dialog; TextBox1 is the
        ' action and TextBox5 the program.
        AnswerDialog(Of frmEditHandler)(Sub(dlg)
                                            dlg.TextBox1.Text = "Unused"
                                            dlg.TextBox5.Text = Player
                                            dlg.cmdApply.PerformClick()
                                        End Sub)
        frm.Handler_Add()
        Assert.Null(Registry.LocalMachine.OpenSubKey(AUTOPLAY & "EventHandlers\???"))
        ' Key names come back in lower case, so the new key is found by its lower-case prefix;
        ' Single also proves that exactly one key was made.
        Dim Made As String = Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers").GetSubKeyNames().Single(Function(n) n.StartsWith("autoplaycustomhandler_"))
        Assert.Contains(Made, Names(), StringComparer.OrdinalIgnoreCase)

        ' Tab indexes follow the enum values, so the DVD value selects the DVD tab.
        frm.cTab.SelectedIndex = _EventHandlers.DVD
        AnswerDialog(Of frmEditHandler)(Sub(dlg)
                                            dlg.TextBox1.Text = "Play with Test"
                                            dlg.TextBox2.Text = "Tester"
                                            dlg.TextBox5.Text = Player
                                            dlg.cmdApply.PerformClick()
                                        End Sub)
        frm.Handler_Add()

        ' Value names keep their case, so the same handler shows here with the mixed-case prefix.
        ' Its key, its shared ProgID and its verb are then read back through that name.
        Dim Name As String = Assert.Single(Category(_EventHandlers.DVD).GetValueNames())
        Assert.StartsWith("AutoPlayCustomHandler_", Name)
        Dim Handler As RegistryKey = Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers\" & Name)
        Assert.Equal("Play with Test", Handler.GetValue("Action"))
        Assert.Equal("APR_MediaHandlers", Handler.GetValue("InvokeProgID"))
        Dim Verb As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\APR_MediaHandlers\shell\" & CStr(Handler.GetValue("InvokeVerb")))
        Assert.Equal("Play with Test", Verb.GetValue(""))
        ' The command is the program as typed, then "%L" in quotes.
        Assert.Equal(Player & " ""%L""", Verb.OpenSubKey("command\").GetValue(""))
        ' The new handler ends up selected.
        Assert.Equal(Name, CType(Box.SelectedItem, ListBoxExItem).EventHandlerName)

        Dim HandlerCount As Integer = Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers").SubKeyCount
        AnswerDialog(Of frmEditHandler)(Sub(dlg)
                                            dlg.TextBox1.Text = "Missing"
                                            dlg.TextBox5.Text = Path.Combine(Dir, "missing.exe")
                                            ' The answer is queued before Apply, which raises the
                                            ' message about the missing file. Cancel then closes
                                            ' the dialog, which stays open after the failed Apply.
                                            AnswerMsgBox("OK")
                                            dlg.cmdApply.PerformClick()
                                            dlg.cmdCancel.PerformClick()
                                        End Sub)
        Dim Asked As Integer = MsgBoxesAnswered
        frm.Handler_Add()
        ' Exactly one message box is shown, and neither a handler key nor a DVD category value is
        ' added.
        Assert.Equal(Asked + 1, MsgBoxesAnswered)
        Assert.Equal(HandlerCount, Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers").SubKeyCount)
        Assert.Single(Category(_EventHandlers.DVD).GetValueNames())
    End Sub

    <Fact>
    Sub ModifyShowsTheStoredValuesAndWritesOnlyWhatChanged()
        ' The dialog shows the action resolved and read-only. The stored command is split into the
        ' program, still quoted, in TextBox5 and its arguments in TextBox6.
        SelectHandler("TestRefHandler")
        AnswerDialog(Of frmEditHandler)(Sub(dlg)
                                            Assert.True(dlg.TextBox1.ReadOnly)
                                            Assert.Equal("Play audio", dlg.TextBox1.Text)
                                            Assert.Equal("Test Provider", dlg.TextBox2.Text)
                                            Assert.Equal("""" & Player & """", dlg.TextBox5.Text)
                                            Assert.Equal("""%L""", dlg.TextBox6.Text)
                                            dlg.TextBox2.Text = "Other Provider"
                                            dlg.cmdApply.PerformClick()
                                        End Sub)
        frm.Handler_Modify()
        ' Only the Provider changed. Action keeps its unresolved shell32 reference, and the
        ' command is rejoined to the same string it had before.
        Dim Handler As RegistryKey = Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers\TestRefHandler")
        Assert.Equal("Other Provider", Handler.GetValue("Provider"))
        Assert.Equal("@%SystemRoot%\system32\shell32.dll,-17170", Handler.GetValue("Action"))
        Assert.Equal("""" & Player & """ ""%L""", Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\TestProgID\shell\play\command").GetValue(""))
        ' The listed item picks up the new provider without a reload.
        Assert.Equal("Other Provider", CType(Box.SelectedItem, ListBoxExItem).Text2)
    End Sub

    <Fact>
    Sub IconPanelListsTheIconsOfTheFileAndSaysWhenThereAreNone()
        Dim NoIcons As String = Path.Combine(Dir, "noicons.dll")
        ' A text file with a .dll name, in which the icon panel finds no icons.
        File.WriteAllText(NoIcons, "Icons=0" & vbLf)
        Dim Listed As Integer = -1
        Dim Asked As Integer = MsgBoxesAnswered
        ' Reads the dialog's non-public instance fields by name: "t" is the loading thread and
        ' "IconFile" the chosen icon.
        Dim Field As Func(Of frmEditHandler, String, Object) = Function(dlg, Name) GetType(frmEditHandler).GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)
        Dim Loaded As Func(Of frmEditHandler, Boolean) = Function(dlg) Not CType(Field(dlg, "t"), Threading.Thread).IsAlive
        ' The threads the path box was changed on.
        Dim Threads As New List(Of Integer)
        Dim IconBefore As Object = Nothing, IconAfterCancel As Object = Nothing
        SelectHandler("TestRefHandler")
        AnswerDialog(Of frmEditHandler)(Sub(dlg)
                                            ' The handler is attached before the click, so the
                                            ' loader's first change to the path box is recorded
                                            ' too.
                                            AddHandler dlg.TextBox3.TextChanged, Sub() Threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                                            dlg.cmdIcon.PerformClick()
                                            WaitFor(Function() Loaded(dlg))
                                            Listed = dlg.LV.Items.Count
                                            ' Cancelling the icon file dialog keeps the icon.
                                            IconBefore = Field(dlg, "IconFile")
                                            ' Answers the next form of type "DialogForm" with its
                                            ' Cancel button; Button2 is what opens that file
                                            ' dialog.
                                            AnswerDialog(Of Form)(Sub(Dialog) Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Cancel").PerformClick(), "DialogForm")
                                            dlg.Button2.PerformClick()
                                            IconAfterCancel = Field(dlg, "IconFile")
                                            ' A file without icons, typed into the path box.
                                            AnswerMsgBox("OK")
                                            dlg.TextBox3.Text = NoIcons
                                            ' Waits both for the loader to finish and for the
                                            ' message about the file without icons to be answered.
                                            WaitFor(Function() Loaded(dlg) AndAlso MsgBoxesAnswered > Asked)
                                            dlg.cmdCancel.PerformClick()
                                        End Sub)
        frm.Handler_Modify()
        ' The stand-in shell32.dll holds 339 icons.
        Assert.Equal(339, Listed)
        ' Only the one message, about the file without icons, is shown.
        Assert.Equal(Asked + 1, MsgBoxesAnswered)
        ' The loading thread leaves the window's controls to the window's thread.
        Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, Threads.Distinct())
        Assert.Equal(IconBefore, IconAfterCancel)
    End Sub

    <Fact>
    Sub SetAsDefaultTogglesTheCategoryValue()
        SelectHandler("TestRefHandler")
        ' The first call writes the handler's name as the category's default in HKEY_CURRENT_USER
        ' and marks the item; the second call removes the value again.
        frm.Handler_SetAsDefault()
        Assert.Equal("TestRefHandler", Registry.CurrentUser.OpenSubKey(DEFAULTS).GetValue("PlayMusicFilesOnArrival"))
        Assert.True(CType(Box.SelectedItem, ListBoxExItem).DefaultItem)
        frm.Handler_SetAsDefault()
        Assert.Null(Registry.CurrentUser.OpenSubKey(DEFAULTS).GetValue("PlayMusicFilesOnArrival"))
    End Sub

    <Fact>
    Sub SendToWritesTheHandlerIntoAnotherCategoryAndItLeavesTheUnusedList()
        ' CM_OnPopup and CM1_OnClick are called directly, with the menu as sender; the submenu's
        ' items are indexed by the enum values.
        Dim CM As ContextMenu = Field(Of ContextMenu)(frm, "CM")
        Dim SendTo As MenuItem = CM.MenuItems("sendto")
        SelectHandler("TestRefHandler")
        ' The submenu shows the current category checked and disabled.
        frm.CM_OnPopup(CM, EventArgs.Empty)
        Assert.True(SendTo.MenuItems(_EventHandlers.MusikFiles).Checked)
        Assert.False(SendTo.MenuItems(_EventHandlers.MusikFiles).Enabled)
        Assert.True(SendTo.MenuItems(_EventHandlers.DVD).Enabled)
        frm.CM1_OnClick(SendTo.MenuItems(_EventHandlers.DVD), EventArgs.Empty)
        Assert.Contains("TestRefHandler", Category(_EventHandlers.DVD).GetValueNames())

        frm.cTab.SelectedIndex = frm.cTab.TabCount - 1
        SelectHandler("TestUnused")
        ' The key name is lower case, so the value is looked for ignoring case. Once the handler
        ' is in a category, the Unused list drops it.
        frm.CM1_OnClick(SendTo.MenuItems(_EventHandlers.Burn), EventArgs.Empty)
        Assert.Contains("TestUnused", Category(_EventHandlers.Burn).GetValueNames(), StringComparer.OrdinalIgnoreCase)
        Assert.DoesNotContain("TestUnused", Names(), StringComparer.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Sub RemoveTakesTheHandlerFromTheCategoryAndFromUnusedDeletesItsKey()
        SelectHandler("TestRefHandler")
        AnswerMsgBox("Yes")
        ' False removes the handler from the current category only, here Music; its Video entry
        ' stays.
        frm.Handler_Delete(False)
        Assert.DoesNotContain("TestRefHandler", Category(_EventHandlers.MusikFiles).GetValueNames())
        Assert.Contains("TestRefHandler", Category(_EventHandlers.VideoFiles).GetValueNames())
        Assert.Equal({"MSOpenFolder"}, Names())

        frm.cTab.SelectedIndex = frm.cTab.TabCount - 1
        SelectHandler("TestUnused")
        AnswerMsgBox("Yes")
        ' On the Unused tab, removing deletes the handler key and first writes a
        ' Deleted_Handler_*.reg backup under Backups. That backup is picked out by its lower-cased
        ' content and deleted afterwards.
        frm.Handler_Delete(False)
        Assert.Null(Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers\TestUnused"))
        Dim Backup As String = Assert.Single(Directory.GetFiles(Application.StartupPath & "\Backups", "Deleted_Handler_*.reg").Where(Function(f) File.ReadAllText(f).ToLower().Contains("handlers\testunused]")))
        File.Delete(Backup)
    End Sub

    <Fact>
    Sub EraseDeletesTheHandlerFromEveryCategoryWithItsVerbAndKey()
        ' TestShared shares TestRefHandler's verb.
        ImportReg("[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "Handlers\TestErase]" & vbCrLf &
                  """Action""=""Erase me""" & vbCrLf & """InvokeProgID""=""TestProgID""" & vbCrLf & """InvokeVerb""=""erase""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\SOFTWARE\Classes\TestProgID\shell\erase\command]" & vbCrLf & "@=""player""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "Handlers\TestShared]" & vbCrLf &
                  """Action""=""Shared""" & vbCrLf & """InvokeProgID""=""TestProgID""" & vbCrLf & """InvokeVerb""=""play""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "EventHandlers\PlayMusicFilesOnArrival]" & vbCrLf & """TestErase""=""""" & vbCrLf & """TestShared""=""""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "EventHandlers\PlayDVDMovieOnArrival]" & vbCrLf & """TestErase""=""""" & vbCrLf)
        frm.GetAutoplayHandlers(_EventHandlers.MusikFiles)
        ' With no Backups folder yet, a handler whose verb stays still has its category values backed up.
        Dim Backups As String = Application.StartupPath & "\Backups"
        ' Deleting the Backups folder first makes the erase create it, and leaves exactly one
        ' backup file to find.
        If Directory.Exists(Backups) Then Directory.Delete(Backups, True)
        SelectHandler("TestShared")
        AnswerMsgBox("Yes")
        frm.Handler_Delete(True)
        ' TestRefHandler still uses the "play" verb, so erasing TestShared keeps it. The backup
        ' holds the category lines in the .reg form "name"="".
        Assert.NotNull(Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\TestProgID\shell\play"))
        Assert.Contains("""TestShared""=""""", File.ReadAllText(Assert.Single(Directory.GetFiles(Backups, "Deleted_Handler_*.reg"))))

        SelectHandler("TestErase")
        AnswerMsgBox("Yes")
        ' TestErase's verb is used by no other handler, so erasing it removes the verb, the
        ' handler key and its values in both Music and DVD.
        frm.Handler_Delete(True)
        Assert.DoesNotContain("TestErase", Category(_EventHandlers.MusikFiles).GetValueNames())
        Assert.DoesNotContain("TestErase", Category(_EventHandlers.DVD).GetValueNames())
        Assert.Null(Registry.LocalMachine.OpenSubKey(AUTOPLAY & "Handlers\TestErase"))
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\TestProgID\shell\erase"))
        Assert.DoesNotContain("TestErase", Names(), StringComparer.OrdinalIgnoreCase)

        ' The category backup can't be written where a folder stands in its place: the user is told.
        Category(_EventHandlers.MusikFiles).SetValue("TestBlocked", "")
        WaitFor(Function() Now.Second < 55)
        ' The category backup's file name is CreateHashFromString of the EventHandlers key's full
        ' name plus ".reg". A folder at that path makes the write fail.
        Dim Blocked As String = Backups & "\" & CStr(frm.CreateHashFromString(Registry.LocalMachine.OpenSubKey(AUTOPLAY & "EventHandlers\", True).Name)) & ".reg"
        Directory.CreateDirectory(Blocked)
        Dim Asked As Integer = MsgBoxesAnswered
        ' The answering timer is stopped afterwards so that it can't answer a later box; exactly
        ' one message must be shown.
        Dim Told As Timer = AnswerMsgBox("OK")
        frm.DeleteFromAllCategories("TestBlocked")
        Told.Stop()
        Directory.Delete(Blocked)
        Assert.Equal(Asked + 1, MsgBoxesAnswered)
    End Sub

    <Fact>
    Sub AllowDeleteInvokeVerbKeepsASharedOrMissingVerb()
        Dim Handlers As String = AUTOPLAY & "Handlers\"
        Dim Shared1 As RegistryKey = Registry.LocalMachine.CreateSubKey(Handlers & "TestShared1")
        Dim Shared2 As RegistryKey = Registry.LocalMachine.CreateSubKey(Handlers & "TestShared2")
        For Each Key As RegistryKey In {Shared1, Shared2}
            Key.SetValue("InvokeProgID", "SharedProgID")
            Key.SetValue("InvokeVerb", "open")
        Next
        ' False while another handler has the same ProgID and verb. True once the verb is only
        ' this handler's. False again when the handler has no InvokeVerb, and false for Nothing.
        Assert.False(frm.AllowDeleteInvokeVerb(Shared1, "TestShared1"))
        Shared2.SetValue("InvokeVerb", "other")
        Assert.True(frm.AllowDeleteInvokeVerb(Shared1, "TestShared1"))
        Shared1.DeleteValue("InvokeVerb")
        Assert.False(frm.AllowDeleteInvokeVerb(Shared1, "TestShared1"))
        Assert.False(frm.AllowDeleteInvokeVerb(Nothing, "TestShared1"))
    End Sub

    <Fact>
    Sub DisableAutoplayWritesTheUncheckedDrivesAsAMaskThatReadsBack()
        frm.ShowNormalPanel(_Panels.DisableAutoplay)
        ' Worked example: unchecking items 2 and 25 sets bits 2 and 25, giving 4 plus 33554432.
        ' Written as four little-endian bytes, that is {4, 0, 0, 2}.
        Assert.Equal(26, frm.LV.Items.Count)
        frm.LV.Items(2).Checked = False
        frm.LV.Items(25).Checked = False
        frm.cmd_panel_disable_Apply.PerformClick()
        Dim Policies As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", True)
        Assert.Equal(New Byte() {4, 0, 0, 2}, Policies.GetValue("NoDriveAutoRun"))

        ' Reading the mask back unchecks exactly the two items that were set.
        frm.ReadAutoplayEnabled()
        Assert.Equal({2, 25}, frm.LV.Items.Cast(Of ListViewItem).Where(Function(i) Not i.Checked).Select(Function(i) i.Index))

        ' The default button checks every item and writes a mask of all zeros.
        frm.cmd_panel_disable_Default.PerformClick()
        Assert.True(frm.LV.Items.Cast(Of ListViewItem).All(Function(i) i.Checked))
        Assert.Equal(New Byte() {0, 0, 0, 0}, Policies.GetValue("NoDriveAutoRun"))

        ' A policy stores the mask as a DWORD as well.
        Policies.SetValue("NoDriveAutoRun", 4, RegistryValueKind.DWord)
        Dim Asked As Integer = MsgBoxesAnswered
        ' A DWORD value of 4 is read as the same mask: only item 2 ends up unchecked and no
        ' message box is shown. The timer is stopped so that it can't answer later.
        Dim Unasked As Timer = AnswerMsgBox("OK")
        frm.ReadAutoplayEnabled()
        Unasked.Stop()
        Assert.Equal(Asked, MsgBoxesAnswered)
        Assert.Equal({2}, frm.LV.Items.Cast(Of ListViewItem).Where(Function(i) Not i.Checked).Select(Function(i) i.Index))
        Policies.DeleteValue("NoDriveAutoRun")
    End Sub

    <Fact>
    Sub F5ReloadsTheList()
        ' The value is written behind the form's back, so only a reload can show it. The key name
        ' is lower case, so the check ignores case.
        Category(_EventHandlers.MusikFiles).SetValue("TestUnused", "")
        PressKey(Box, Keys.F5)
        Assert.Contains("TestUnused", Names(), StringComparer.OrdinalIgnoreCase)
    End Sub

End Class
