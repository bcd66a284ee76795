Imports System.IO
Imports Microsoft.Win32
Imports Autoplay_Repair

''' <summary>
''' xUnit builds one instance per test: the Backups folder starts absent and the Run key holds one
''' value, BackedUp. Dispose removes the value, the export folder and any backups.
''' </summary>
Public Class BackupTests
    Implements IDisposable

    ''' <summary>
    ''' The program writes its backups into this folder beside itself. Deleting the folder before
    ''' and after each test lets Assert.Single count only the current test's files.
    ''' </summary>
    ReadOnly Backups As String = Application.StartupPath & "\Backups"
    ReadOnly Exports As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ReadOnly UserRun As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
    ReadOnly frm As frmMain
    ReadOnly BackupList As ListBoxEx

    Public Sub New()
        ' The backups are written by the regedit stand-in, another process, which reads the store
        ' on disk.
        UserRun.SetValue("BackedUp", "/bin/true --quiet")
        ' Flush writes the value to the store on disk, where the separate export process can read
        ' it.
        UserRun.Flush()
        If Directory.Exists(Backups) Then Directory.Delete(Backups, True)
        frm = ShowMain()
        ' Field reads the window's private list of backups by reflection.
        BackupList = Field(Of ListBoxEx)(frm, "Box_Backup")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
        UserRun.DeleteValue("BackedUp", False)
        UserRun.Flush()
        Directory.Delete(Exports, True)
        If Directory.Exists(Backups) Then Directory.Delete(Backups, True)
    End Sub

    Function CreateAutorunBackup() As String
        Dim Asked As Integer = MsgBoxesAnswered
        AnswerMsgBox("OK")
        ' The backup ends with a message box. The answer is armed first, and the count shows
        ' exactly one box appeared.
        frm.cmd_Backup_AUTORUN_OnClick(Nothing, EventArgs.Empty)
        Assert.Equal(Asked + 1, MsgBoxesAnswered)
        ' Single fails unless the backup produced exactly one file in the folder.
        Return Assert.Single(Directory.GetFiles(Backups))
    End Function

    ''' <summary>
    ''' A key as the store on disk holds it, exported by another process.
    ''' </summary>
    Function KeyOnDisk(ByVal KeyName As String) As String
        Dim Export As String = Path.Combine(Exports, "key.reg")
        ' /e exports the key to the file, and Shell waits for it. Every call overwrites key.reg,
        ' so each read shows the store's state at that moment.
        Shell(RegEditPath & " /e """ & Export & """ """ & KeyName & """", AppWinStyle.Hide, True)
        Return File.ReadAllText(Export)
    End Function

    Function RunKeyOnDisk() As String
        Return KeyOnDisk("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run")
    End Function

    <Fact>
    Sub CreateBackupExportsTheSectionsIntoOneFile()
        Dim Backup As String = CreateAutorunBackup()
        ' The file name is Autorun_Section_ followed by an integer that may be negative, such as
        ' Autorun_Section_-42.reg.
        Assert.Matches("Autorun_Section_-?\d+\.reg$", Backup)
        Dim Text As String = File.ReadAllText(Backup)
        ' The section headers in the backup are written with the key path in lower case.
        Assert.Contains("[HKEY_CURRENT_USER\software\microsoft\windows\currentversion\run]", Text)
        Assert.Contains("""BackedUp""=""/bin/true --quiet""", Text)

        AnswerMsgBox("OK")
        frm.cmd_Backup_AUTOPLAY_OnClick(Nothing, EventArgs.Empty)
        ' The Autoplay backup holds both the handler keys and the event handler keys.
        Dim Autoplay As String = Assert.Single(Directory.GetFiles(Backups, "AutoplayHandler_Section_*.reg"))
        Assert.Contains("handlers\msopenfolder]", File.ReadAllText(Autoplay))
        Assert.Contains("eventhandlers\playmusicfilesonarrival]", File.ReadAllText(Autoplay))
        ' The exported parts were merged and deleted.
        Assert.Equal(2, Directory.GetFiles(Backups).Length)
    End Sub

    <Fact>
    Sub RestoreBringsADeletedEntryBack()
        CreateAutorunBackup()
        ' The value is deleted and flushed, and the test checks it is gone on disk, so a later
        ' match can only come from the restore.
        UserRun.DeleteValue("BackedUp")
        UserRun.Flush()
        Assert.DoesNotContain("BackedUp", RunKeyOnDisk())

        frm.ShowNormalPanel(_Panels.RestoreBackup)
        ' The list shows the newest file first, and here it holds only this one backup.
        BackupList.SelectedIndex = 0
        AnswerMsgBox("Yes")
        frm.RestoreBackup()
        ' The test does not assume the restore is finished when RestoreBackup returns. WaitFor
        ' keeps the window working for up to ten seconds until the value is on disk again.
        WaitFor(Function() RunKeyOnDisk().Contains("""BackedUp""=""/bin/true --quiet"""))
        Assert.Contains("""BackedUp""=""/bin/true --quiet""", RunKeyOnDisk())
    End Sub

    <Fact>
    Sub AnErasedHandlerComesBackFromItsBackup()
        Const AUTOPLAY As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\"
        ' The test seeds a handler, the command of its ProgID verb, and an empty value that
        ' registers the handler for music files.
        ImportReg("[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "Handlers\testrestore]" & vbCrLf &
                  """Action""=""Restore me""" & vbCrLf & """InvokeProgID""=""TestRestoreProgID""" & vbCrLf & """InvokeVerb""=""go""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\SOFTWARE\Classes\TestRestoreProgID\shell\go\command]" & vbCrLf & "@=""player""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\" & AUTOPLAY & "EventHandlers\PlayMusicFilesOnArrival]" & vbCrLf & """testrestore""=""""" & vbCrLf)
        ' The handler list is filled for the music category, so the seeded handler can be found in
        ' it.
        frm.GetAutoplayHandlers(_EventHandlers.MusikFiles)
        Dim Box As ListBoxEx = Field(Of ListBoxEx)(frm, "Box")
        ' FindIndex returns -1 when the handler is missing, which would leave nothing selected for
        ' the delete.
        Box.SelectedIndex = Box.Items.Cast(Of ListBoxExItem).ToList().FindIndex(Function(i) i.EventHandlerName = "testrestore")
        AnswerMsgBox("Yes")
        ' Passing True makes the delete write a Deleted_Handler_ backup first, as the next line
        ' checks.
        frm.Handler_Delete(True)
        Assert.Single(Directory.GetFiles(Backups, "Deleted_Handler_*.reg"))
        ' A person restores seconds later, when the program has written its change to the store.
        Registry.LocalMachine.OpenSubKey(AUTOPLAY & "EventHandlers\PlayMusicFilesOnArrival").Flush()

        frm.ShowNormalPanel(_Panels.RestoreBackup)
        ' The newest backup, first in the list, is the Deleted_Handler file just written.
        BackupList.SelectedIndex = 0
        AnswerMsgBox("Yes")
        frm.RestoreBackup()
        WaitFor(Function() KeyOnDisk("HKEY_LOCAL_MACHINE\" & AUTOPLAY).Contains("""testrestore""="""""))
        Dim Text As String = KeyOnDisk("HKEY_LOCAL_MACHINE\" & AUTOPLAY)
        Assert.Contains("""testrestore""=""""", Text)
        ' The restore brings back the handler's key with its values, not just its registration
        ' under the event.
        Assert.Contains("handlers\testrestore]" & vbCrLf & """Action""=""Restore me""", Text)
        Assert.Contains("shell\go\command]" & vbCrLf & "@=""player""", KeyOnDisk("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\TestRestoreProgID"))
        ' A "[-key]" line in .reg text deletes the whole key tree. This removes what the test
        ' imported, which Dispose does not touch.
        ImportReg("[-HKEY_LOCAL_MACHINE\" & AUTOPLAY & "Handlers\testrestore]" & vbCrLf & "[-HKEY_LOCAL_MACHINE\SOFTWARE\Classes\TestRestoreProgID]" & vbCrLf)
    End Sub

    <Fact>
    Sub TheListShowsTheNewestFirstAndDeleteAndRefreshKeepItCurrent()
        Directory.CreateDirectory(Backups)
        File.WriteAllText(Backups & "\older.reg", "")
        ' The fixed past date and the current write time of newer.reg make the newest-first order
        ' certain.
        File.SetLastWriteTime(Backups & "\older.reg", New Date(2020, 1, 2))
        File.WriteAllText(Backups & "\newer.reg", "")
        frm.ShowNormalPanel(_Panels.RestoreBackup)
        Dim Items As List(Of ListBoxExItem) = BackupList.Items.Cast(Of ListBoxExItem).ToList()
        Assert.Equal({"newer.reg", "older.reg"}, Items.Select(Function(i) i.Text))
        ' Text2 is "Created " followed by the write time, formatted by CStr in the current
        ' culture.
        Assert.Equal("Created " & CStr(New Date(2020, 1, 2)), Items(1).Text2)

        ' Deleting the last file keeps the selection on the list.
        BackupList.SelectedIndex = 1
        ' Deleting the item at index 1, the last one, moves the selection back to index 0 rather
        ' than clearing it.
        frm.DeleteBackup()
        Assert.False(File.Exists(Backups & "\older.reg"))
        Assert.Equal(0, BackupList.SelectedIndex)

        File.WriteAllText(Backups & "\added.reg", "")
        ' F5 rereads the folder: newer.reg and added.reg give two items.
        PressKey(BackupList, Keys.F5)
        Assert.Equal(2, BackupList.Items.Count)
    End Sub

    <Fact>
    Sub ViewAndExplorerShowTheBackupOrItsFolder()
        Dim Backup As String = CreateAutorunBackup()
        frm.ShowNormalPanel(_Panels.RestoreBackup)
        BackupList.SelectedIndex = 0
        ' Recorded puts a script named notepad.exe first on PATH and returns the arguments
        ' ViewBackup passed to it.
        Assert.Equal(Backup, Recorded("notepad.exe", AddressOf frm.ViewBackup))
        ' When the file exists, explorer gets "/select, " followed by the path, so the file is
        ' highlighted in its folder.
        Assert.Equal("/select, " & Backup, Recorded("explorer.exe", AddressOf frm.OpenBackupFolder))
        File.Delete(Backup)
        ' Once the file is gone, only its folder is opened.
        Assert.Equal(Path.GetDirectoryName(Backup), Recorded("explorer.exe", AddressOf frm.OpenBackupFolder))
    End Sub

    <Fact>
    Sub AutorunRegeditAndExplorerOpenTheEntry()
        frm.ShowNormalPanel(_Panels.Autorun)
        frm.TV.SelectedNode = frm.TV.Nodes(2).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "BackedUp")
        ' The entry's command "/bin/true --quiet" is reduced to its program. Here "/select," has
        ' no space after the comma, unlike the backup folder call.
        Assert.Equal("/select,/bin/true", Recorded("explorer.exe", AddressOf frm.Regkey_Explorer))
        ' GoToRegKey keeps the process ID of the regedit.exe it started.
        frm.Regkey_Regedit()
        Assert.True(Field(Of Integer)(frm, "id") > 0)
    End Sub

End Class
