Imports System.IO
Imports Microsoft.Win32
Imports Autoplay_Repair

''' <summary>
''' xUnit creates a new instance for each Fact, so every test gets its own temp folder, script and
''' seeded Run values, plus a main window already on the Autorun panel; Dispose closes the window
''' and removes what was added.
''' </summary>
Public Class AutorunTests
    Implements IDisposable

    ''' <summary>
    ''' A random folder name keeps tool.sh and its .args file apart from other runs. The folder is
    ''' created during field initialisation so that Tool can be combined from its path.
    ''' </summary>
    ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ReadOnly Tool As String = Path.Combine(Dir, "tool.sh")
    ''' <summary>
    ''' CreateSubKey opens the key if it exists and creates it if not. The key stays open and
    ''' writable, so the tests can add values and read back what the program changed.
    ''' </summary>
    ReadOnly UserRun As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
    ''' <summary>
    ''' Dispose removes only the MissingTool value from this machine key. The key itself is left in
    ''' place.
    ''' </summary>
    ReadOnly MachineRunOnce As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce")
    ReadOnly frm As frmMain

    Public Sub New()
        ' The program writes the arguments it was started with beside itself.
        File.WriteAllText(Tool, "#!/bin/sh" & vbLf & "echo ""$*"" > """ & Tool & ".args""" & vbLf)
        ' With Wait set to True, Shell blocks until chmod finishes, so the script is executable
        ' before any test can start it.
        Shell("chmod +x " & Tool, AppWinStyle.Hide, True)
        ' ExpandString is the kind the unchecking test expects to survive the move into
        ' APR_DEACTIVATED and back.
        UserRun.SetValue("ToolWithArgs", Tool & " --flag value", RegistryValueKind.ExpandString)
        ' A value in the APR_DEACTIVATED subkey is expected to appear as an unchecked entry under
        ' the Run key node.
        UserRun.CreateSubKey("APR_DEACTIVATED").SetValue("Parked", Tool)
        ' The path does not exist, so the program finds no icon for this entry.
        MachineRunOnce.SetValue("MissingTool", "/nonexistent/missing.exe")
        frm = ShowMain()
        ' The tree is read from the registry when the panel is shown, so all seeding above must
        ' come first.
        frm.ShowNormalPanel(_Panels.Autorun)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
        ' Deleting the whole Run tree also removes APR_DEACTIVATED and any values the tests added,
        ' such as AddedMeanwhile and tool.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Windows\CurrentVersion\Run")
        MachineRunOnce.DeleteValue("MissingTool", False)
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>
    ''' Single throws when no child or more than one child has this text, so a missing or duplicated
    ''' entry fails at the lookup.
    ''' </summary>
    Function Entry(ByVal Root As Integer, ByVal Name As String) As TreeNode
        Return frm.TV.Nodes(Root).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = Name)
    End Function

    <Fact>
    Sub TreeListsEachEntryUnderItsKeyAndKeepsTheSelection()
        ' The tree has five root nodes. Root 2 is the current user's Run key and root 1 holds the
        ' machine RunOnce value.
        Assert.Equal(5, frm.TV.Nodes.Count)
        Assert.EndsWith("\run", frm.TV.Nodes(2).Text.ToLower())
        Assert.True(Entry(2, "ToolWithArgs").Checked)
        Assert.False(Entry(2, "Parked").Checked)
        ' An existing program shows its own icon, added after the five fixed images.
        Assert.True(Entry(2, "ToolWithArgs").ImageIndex >= 5)
        ' MissingTool has no file to take an icon from, so it falls back to image 0.
        Assert.Equal(0, Entry(1, "MissingTool").ImageIndex)

        ' F5 reads the keys again, and the selected entry stays selected.
        UserRun.SetValue("AddedMeanwhile", Tool)
        ' The parked entry is selected before the refresh, so the rebuilt tree has to find it
        ' again by its text.
        frm.TV.SelectedNode = Entry(2, "Parked")
        PressKey(frm.TV, Keys.F5)
        Assert.Equal("Parked", frm.TV.SelectedNode.Text)
        ' A value written after the window opened appears, checked, only because F5 rereads the
        ' keys.
        Assert.True(Entry(2, "AddedMeanwhile").Checked)
    End Sub

    <Fact>
    Sub UncheckingMovesAnEntryAsideAndCheckingMovesItBack()
        ' Setting Checked fires the tree's check handling, and the value is moved right away; the
        ' next lines read the registry directly.
        Entry(2, "ToolWithArgs").Checked = False
        Dim Deactivated As RegistryKey = UserRun.OpenSubKey("APR_DEACTIVATED")
        Assert.Null(UserRun.GetValue("ToolWithArgs"))
        ' Keeping ExpandString means %variables% in the command still expand after a round trip.
        Assert.Equal(RegistryValueKind.ExpandString, Deactivated.GetValueKind("ToolWithArgs"))

        Entry(2, "ToolWithArgs").Checked = True
        Assert.Equal(RegistryValueKind.ExpandString, UserRun.GetValueKind("ToolWithArgs"))
        ' Checking the entry again removes it from APR_DEACTIVATED, so it is not listed twice.
        Assert.DoesNotContain("ToolWithArgs", UserRun.OpenSubKey("APR_DEACTIVATED").GetValueNames())

        ' Root key nodes refuse to be unchecked: the change is undone and the node stays checked.
        frm.TV.Nodes(0).Checked = False
        Assert.True(frm.TV.Nodes(0).Checked)
    End Sub

    <Fact>
    Sub DroppingAFileOnAKeyAddsItAndAnExistingNameAsksFirst()
        ' A second file also named tool, but with another extension, gives the same entry name as
        ' the first drop. That clash triggers the question.
        Dim Other As String = Path.Combine(Dir, "sub")
        Directory.CreateDirectory(Other)
        Other = Path.Combine(Other, "tool.exe")
        frm.TV.SelectedNode = frm.TV.Nodes(2)
        ' Raise calls the private drop handler directly with a FileDrop holding one path. The drop
        ' goes to the node selected just before.
        Raise(frm, "TV_DragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {Tool}), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link))
        ' The entry name is the file name without its extension ("tool.sh" gives "tool"), and the
        ' data is the full path.
        Assert.Equal(Tool, UserRun.GetValue("tool"))
        Assert.Contains("tool", frm.TV.Nodes(2).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))

        Dim Asked As Integer = MsgBoxesAnswered
        AnswerMsgBox("No")
        frm.TV.SelectedNode = frm.TV.Nodes(2)
        Raise(frm, "TV_DragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {Other}), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link))
        ' Answering No keeps the old value, so tool still points at the first file.
        Assert.Equal(Asked + 1, MsgBoxesAnswered)
        Assert.Equal(Tool, UserRun.GetValue("tool"))
    End Sub

    <Fact>
    Sub DoubleClickOnAKeyAddsTheChosenProgram()
        frm.TV.SelectedNode = frm.TV.Nodes(2)
        ' The dialog is found by its type name, DialogForm. The path goes into its editable combo
        ' box and Open is clicked, all from the timer inside the dialog's modal loop.
        AnswerDialog(Of Form)(Sub(Dialog)
                                  Dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = Tool
                                  Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                              End Sub, "DialogForm")
        Raise(frm, "TV_DoubleClick", EventArgs.Empty)
        Assert.Equal(Tool, UserRun.GetValue("tool"))
        Assert.Contains("tool", frm.TV.Nodes(2).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Sub DeleteAsksThenRemovesTheEntry()
        frm.TV.SelectedNode = Entry(2, "ToolWithArgs")
        ' The answer is armed before the call, because the confirmation box is modal and blocks
        ' Regkey_Delete until it is answered.
        AnswerMsgBox("Yes")
        frm.Regkey_Delete()
        Assert.Null(UserRun.GetValue("ToolWithArgs"))
        Assert.DoesNotContain("ToolWithArgs", frm.TV.Nodes(2).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Sub RunStartsTheProgramWithItsArguments()
        frm.TV.SelectedNode = Entry(2, "ToolWithArgs")
        frm.Regkey_Run()
        Dim Waited As Integer = 0
        ' The script runs asynchronously, so the test polls up to 100 times at 100 ms, about ten
        ' seconds.
        Do Until File.Exists(Tool & ".args") OrElse Waited > 100
            Threading.Thread.Sleep(100)
            Waited += 1
        Loop
        ' The file can exist before echo has finished writing it, so the test waits a little
        ' longer before reading.
        Threading.Thread.Sleep(200)
        Assert.Equal("--flag value", File.ReadAllText(Tool & ".args").Trim())
    End Sub

    <Fact>
    Sub CopyPathPropertiesAndGoogleUseTheEntry()
        frm.TV.SelectedNode = Entry(2, "ToolWithArgs")
        frm.Regkey_CopyPath()
        ' Only the program path is copied: "tool.sh --flag value" gives Tool.
        Assert.Equal(Tool, Clipboard.GetText())

        frm.Regkey_Properties()
        ' The properties are gathered on their own thread; Join waits for it so that Prop_File is
        ' set.
        frm.Thread_ShowProperties.Join()
        Assert.Equal(Tool, frm.Prop_File)

        ' No browser can be opened here: the failure is shown, not thrown.
        Dim Asked As Integer = MsgBoxesAnswered
        AnswerMsgBox("OK")
        frm.Regkey_Google()
        Assert.Equal(Asked + 1, MsgBoxesAnswered)
    End Sub

    <Fact>
    Sub GetAppStringSplitsTheProgramFromItsArguments()
        ' A bare program name is expected to resolve under the SystemRoot folder.
        Dim Notepad As String = Environment.GetEnvironmentVariable("SystemRoot") & "\notepad.exe"
        ' A bare name is found in the Windows folder.
        Assert.Equal(Notepad, getappstring("notepad.exe my file.txt"))
        Assert.Equal("my file.txt", getappstring("notepad.exe my file.txt", True))
        ' A quoted path is found word by word.
        Assert.Equal(Tool, getappstring("""" & Tool & """ /s", False))
        Assert.Equal("/s", getappstring("""" & Tool & """ /s", True))
        ' A command with no arguments gives an empty argument string.
        Assert.Equal("", getappstring(Tool, True))
        ' No program found: the command itself, and no arguments.
        Assert.Equal("/nonexistent/missing.exe -x", getappstring("/nonexistent/missing.exe -x"))
        Assert.Equal("", getappstring("/nonexistent/missing.exe -x", True))
    End Sub

End Class
