Imports Microsoft.Win32
Imports Autoplay_Repair

''' <summary>
''' The tests have no shared setup. Each one seeds the registry itself and opens its own window, or
''' starts a separate program.
''' </summary>
Public Class StartTests

    <Fact>
    Sub MainWindowListsTheHandlersOfACategoryFromAnImportedRegFile()
        ' The handler's Action and Provider values become its list texts. An empty value named
        ' after it under PlayDVDMovieOnArrival registers it for DVDs.
        ImportReg("[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\TestPlayDVD]" & vbCrLf &
                  """Action""=""Play DVD with Test""" & vbCrLf & """Provider""=""Test Player""" & vbCrLf & vbCrLf &
                  "[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\PlayDVDMovieOnArrival]" & vbCrLf &
                  """TestPlayDVD""=""""" & vbCrLf)
        Using frm As frmMain = ShowMain()
            ' The first tab lists the seeded Open folder handler with its shell32 strings.
            Dim Box As ListBoxEx = Field(Of ListBoxEx)(frm, "Box")
            ' Item 0 of the first tab is the seeded Open folder handler.
            Assert.Equal("Open folder to view files", CType(Box.Items(0), ListBoxExItem).Text)
            Assert.Equal("Windows Explorer", CType(Box.Items(0), ListBoxExItem).Text2)

            ' Changing the tab reloads Box for that category. _EventHandlers.DVD is used directly
            ' as the tab index.
            frm.cTab.SelectedIndex = _EventHandlers.DVD
            ' Single shows that the imported handler is the only one listed for DVDs.
            Dim Item As ListBoxExItem = Assert.Single(Box.Items.Cast(Of ListBoxExItem))
            Assert.Equal("TestPlayDVD", Item.EventHandlerName)
            Assert.Equal("Play DVD with Test", Item.Text)
            Assert.Equal("Test Player", Item.Text2)
        End Using
    End Sub

    <Fact>
    Sub EditingAnAutorunEntryRenamesItAndSetsItsValue()
        Dim Run As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
        ' The value is stored unexpanded as ExpandString, so the edit must keep both its kind and
        ' its %SystemRoot% text.
        Run.SetValue("TestEntry", "%SystemRoot%\old.exe", RegistryValueKind.ExpandString)
        Using frm As frmMain = ShowMain()
            frm.ShowNormalPanel(_Panels.Autorun)
            Dim Node As TreeNode = frm.TV.Nodes(2).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "TestEntry")
            frm.TV.SelectedNode = Node

            AnswerDialog(Of frmEditReg)(Sub(dlg)
                                            ' The dialog shows the raw value, not the expanded
                                            ' path.
                                            Assert.Equal("%SystemRoot%\old.exe", dlg.TextBox2.Text)
                                            dlg.TextBox1.Text = "Renamed"
                                            dlg.TextBox2.Text = "%SystemRoot%\new.exe"
                                            dlg.cmdApply.PerformClick()
                                        End Sub)
            ' Regkey_Edit opens the dialog modally. The timer armed above fills it in and applies
            ' from inside that loop.
            frm.Regkey_Edit()

            Assert.Equal("Renamed", Node.Text)
            Assert.Null(Run.GetValue("TestEntry"))
            Assert.Equal(RegistryValueKind.ExpandString, Run.GetValueKind("Renamed"))
            ' DoNotExpandEnvironmentNames reads the stored text, which proves it was saved
            ' unexpanded.
            Assert.Equal("%SystemRoot%\new.exe", Run.GetValue("Renamed", "", RegistryValueOptions.DoNotExpandEnvironmentNames))
        End Using
        ' The value is deleted after the window is closed by Using, and False ignores a missing
        ' value.
        Run.DeleteValue("Renamed", False)
    End Sub

    <Fact>
    Sub EscapeEndsTheProgram()
        ' The program itself, started alone; its window is the one that was not there before.
        Dim Before As String() = Shell2("xdotool search --name ""^Autoplay Repair$""").Split(ChrW(10))
        ' The program runs as a separate mono process, so its exit does not end the test run.
        Dim Program As Process = Process.Start("mono", """" & GetType(frmMain).Assembly.Location & """")
        Dim Window As String = Nothing
        WaitFor(Function()
                    ' Only visible windows count. The first ID not seen before is the new
                    ' program's window.
                    Window = Shell2("xdotool search --onlyvisible --name ""^Autoplay Repair$""").Split(ChrW(10)).Except(Before).FirstOrDefault()
                    Return Window <> ""
                End Function)
        ' The window is focused first so that Escape reaches it.
        Shell2("xdotool windowfocus " & Window & " key Escape")
        Try
            ' The test allows up to 10000 ms for the exit, and a zero exit code shows a normal
            ' shutdown.
            Assert.True(Program.WaitForExit(10000))
            Assert.Equal(0, Program.ExitCode)
        Finally
            ' Finally kills the program if it is still running, so a failed test does not leave a
            ' window open.
            If Not Program.HasExited Then Program.Kill()
        End Try
    End Sub

End Class
