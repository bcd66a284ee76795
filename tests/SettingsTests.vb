Imports System.IO
Imports System.Drawing
Imports System.Globalization
Imports Autoplay_Repair

''' <summary>
''' Each test starts with no settings file and with a second language file, Testish.xml, beside
''' English.xml. Dispose deletes every other language file and the settings, then reloads English,
''' because the loaded texts are shared module state.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' English.xml is kept between tests. The version, date and author link checks rely on its
    ''' contents.
    ''' </summary>
    ReadOnly English As String = Application.StartupPath & "\Lang\English.xml"
    ' A second language, made here, with a few of the texts.
    ReadOnly Testish As String = Application.StartupPath & "\Lang\Testish.xml"

    Public Sub New()
        ' With the settings file gone, every test starts the way a first start does.
        File.Delete(ConfigXML)
        ' The Menus text is written as &amp; in XML and should come out as "&Test..." once the
        ' file is loaded.
        File.WriteAllText(Testish, "<?xml version=""1.0"" encoding=""utf-8""?><Settings>" &
                          "<Main><Element Name=""Language"" Value=""Testish"" /><Element Name=""Version"" Value=""1.0"" /></Main>" &
                          "<Author><Element Name=""Name"" Value=""Test Author"" /><Element Name=""Mail"" Value=""author@test.example"" /></Author>" &
                          "<General><Element Name=""Task_AutoplayManager"" Value=""Autoplay Testing"" /><Element Name=""Handler_Category_AudioFiles"" Value=""Test Music"" /></General>" &
                          "<Menus><Element Name=""mnuHandler_Edit"" Value=""&amp;Test..."" /></Menus></Settings>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Made As String In Directory.GetFiles(Application.StartupPath & "\Lang")
            ' This removes Testish.xml, Broken.xml and the copy named after the culture.
            If Path.GetFileName(Made) <> "English.xml" Then File.Delete(Made)
        Next
        File.Delete(ConfigXML)
        ' Texts loaded from Testish stay in the shared module variables until English is loaded
        ' again.
        LoadLanguageFile(English)
    End Sub

    ''' <summary>
    ''' A path as this host spells it either way: the program's own paths end in "\Lang\name",
    ''' the ones Mono lists end in "\Lang/name".
    ''' </summary>
    Function Norm(ByVal FilePath As String) As String
        ' Both spellings end up alike: "/app\Lang\English.xml" and "/app\Lang/English.xml" both
        ' become "/app/Lang/English.xml".
        Return FilePath.Replace("\", "/").Replace("//", "/")
    End Function

    Function Setting(ByVal Name As String) As String
        ' GetXMLVal reads whichever file CurrXML names, so CurrXML is pointed at the settings
        ' before each read. Later SaveXMLVal calls also write to it.
        CurrXML = ConfigXML
        Return XML.GetXMLVal("Settings", Name, Nothing)
    End Function

    Function LanguageIndex(ByVal frm As frmMain, ByVal File As String) As Integer
        ' IndexOf gives -1 when the file is not listed. As a SelectedIndex that means no
        ' selection, and the broken-file test checks the result against zero.
        Return frm.LngFileList.Cast(Of String).Select(AddressOf Norm).ToList().IndexOf(Norm(File))
    End Function

    <Fact>
    Sub FirstStartCreatesTheSettingsAndTakesTheLanguageOfTheInstalledCulture()
        Dim Created As Boolean = False
        ' The check runs while the window is open, so the settings file must already be written at
        ' start, not only on close.
        RunMain(Sub(frm) Created = File.Exists(ConfigXML))
        Assert.True(Created)
        ' No file is named after this host's culture, so English is taken.
        Assert.Equal(Norm(English), Norm(Setting("LanguageFile")))

        File.Delete(ConfigXML)
        Dim Native As String = Application.StartupPath & "\Lang\" & CultureInfo.InstalledUICulture.EnglishName & ".xml"
        ' A file named after the installed UI culture's English name is taken as the native
        ' language on a first start.
        File.Copy(Testish, Native)
        Dim Label As String = Nothing
        RunMain(Sub(frm) Label = frm.LL_Autoplay.Text)
        Assert.Equal(Norm(Native), Norm(Setting("LanguageFile")))
        ' The Autoplay link label shows the Task_AutoplayManager text of the chosen language.
        Assert.Equal("Autoplay Testing", Label)
    End Sub

    <Fact>
    Sub SettingsListTheLanguagesAndApplyRelabelsTheWindowAndIsKept()
        Dim frm As frmMain = ShowMain()
        frm.ShowNormalPanel(_Panels.Settings)
        ' Each list entry is the Main section's Language and Version, followed by the file's short
        ' write date.
        Assert.Contains("English (v2.2.2, " & File.GetLastWriteTime(English).ToShortDateString & ")", frm.cbLanguages.Items.Cast(Of String))

        ' (This host lists the files with "/" before their names, so the English path the program
        ' starts with is not found among them, and nothing is selected until a language is applied.)
        frm.cbLanguages.SelectedIndex = LanguageIndex(frm, Testish)
        Assert.Equal("Test Author", frm.lblAuthorName.Text)
        ' Selecting a language shows its author before it is applied. Testish has no location, so
        ' "-" is shown.
        Assert.Equal("-", frm.lblAuthorLocation.Text)
        frm.cmdApplyLanguage.PerformClick()
        Assert.Equal("Autoplay Testing", frm.LL_Autoplay.Text)
        ' Applying relabels at once: tab 0 takes the audio category name, and the "edit" menu item
        ' takes the decoded menu text.
        Assert.Equal("Test Music", frm.cTab.TabPages(0).Text)
        Assert.Equal("&Test...", Field(Of ContextMenu)(frm, "CM").MenuItems("edit").Text)
        frm.Close()
        ' Closing the window saves the applied language file in the settings.
        Assert.Equal(Norm(Testish), Norm(Setting("LanguageFile")))

        ' The next time, the applied language is the one selected.
        Using Again As frmMain = ShowMain()
            Again.ShowNormalPanel(_Panels.Settings)
            Assert.Equal(LanguageIndex(Again, Testish), Again.cbLanguages.SelectedIndex)
        End Using

        ' English puts back every text the other language changed.
        LoadLanguageFile(English)
        ' Every text that Testish overrode returns to its English value, including the author
        ' name.
        Assert.Equal("Autoplay Manager", Task_AutoplayManager)
        Assert.Equal("Audio Files", Handler_Category_AudioFiles)
        Assert.Equal("&Modify...", mnuHandler_Edit)
        Assert.Equal("Jordan Sample", LngFile_Author_Name)
    End Sub

    <Fact>
    Sub ALanguageFileThatIsNotXmlShowsTheErrorAndTheListStillOpens()
        ' Unclosed elements make this file unreadable as XML.
        File.WriteAllText(Application.StartupPath & "\Lang\Broken.xml", "<Settings><Main>")
        Using frm As frmMain = ShowMain()
            Dim Asked As Integer = MsgBoxesAnswered
            ' Two message boxes are expected here, and each one is answered once.
            AnswerMsgBox("OK", 2)
            frm.ShowNormalPanel(_Panels.Settings)
            Assert.Equal(Asked + 2, MsgBoxesAnswered)
            Assert.True(frm.cbLanguages.Enabled)
            ' English is still listed after the broken file, so the error does not stop the list.
            Assert.True(LanguageIndex(frm, English) >= 0)
        End Using
    End Sub

    <Fact>
    Sub TheUpdateOptionAndTheWindowPositionAreKeptForTheNextStart()
        RunMain(Sub(frm)
                    frm.ShowNormalPanel(_Panels.Settings)
                    ' Both changes are saved when the window closes inside RunMain, which the
                    ' reads below depend on.
                    frm.chxUpdate.Checked = False
                    frm.Location = New Point(3, 4)
                End Sub)
        Assert.Equal("False", Setting("AllowAutoUpdate"))
        Assert.Equal("3", Setting("FrmMainLeft"))
        Assert.Equal("4", Setting("FrmMainTop"))

        ' A position off the screen is moved back onto it.
        XML.SaveXMLVal("Settings", "FrmMainLeft", "5000")
        XML.SaveXMLVal("Settings", "FrmMainTop", "4000")
        Dim Bounds As Rectangle
        ' Checked starts as True, so the assert shows that the saved False was really read back.
        Dim Checked As Boolean = True
        RunMain(Sub(frm)
                    Bounds = frm.Bounds
                    frm.ShowNormalPanel(_Panels.Settings)
                    Checked = frm.chxUpdate.Checked
                End Sub)
        Assert.False(Checked)
        ' The top-left corner must lie inside the working area and the right edge must not pass
        ' it.
        Assert.True(Screen.PrimaryScreen.WorkingArea.Contains(Bounds.Location))
        Assert.True(Bounds.Right <= Screen.PrimaryScreen.WorkingArea.Right)
    End Sub

    <Fact>
    Sub TheAuthorLinksAndEditReachTheirPrograms()
        Using frm As frmMain = ShowMain()
            frm.ShowNormalPanel(_Panels.Settings)
            ' Selecting English shows its author's mail address as the link text.
            frm.cbLanguages.SelectedIndex = LanguageIndex(frm, English)
            Assert.Equal("jordan@sample.example", frm.llAuthorMail.Text)
            ' No mail client or browser can be opened here: the failure is shown, not thrown.
            Dim Asked As Integer = MsgBoxesAnswered
            AnswerMsgBox("OK", 2)
            ' The handlers are raised without a link object, so they do not rely on the clicked
            ' link.
            Raise(frm, "llAuthorMail_LinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
            Raise(frm, "llAuthorWWW_LinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
            Assert.Equal(Asked + 2, MsgBoxesAnswered)

            ' Edit opens the selected language file with notepad.exe, and Recorded captures the
            ' path it was given.
            Dim Shown As String = Recorded("notepad.exe", AddressOf frm.cmdEditLanguage.PerformClick)
            Assert.Equal(Norm(English), Norm(Shown))
        End Using
    End Sub

    <Fact>
    Sub AboutShowsTheProgramAndOffersUpdatesOnlyBesideTheUpdater()
        ' The version is read from the program's assembly file, so it matches the "v2.2.2" in the
        ' language list.
        Assert.StartsWith("2.2.2", FileVersionInfo.GetVersionInfo(GetType(frmMain).Assembly.Location).ProductVersion)
        Using frm As frmMain = ShowMain()
            frm.ShowNormalPanel(_Panels.About)
            Dim Links As LinkLabel = frm.Panel2.Controls.OfType(Of LinkLabel).Single()
            ' Each link is identified by its LinkData. There are five, and update is last.
            Assert.Equal({"www", "forum", "mail", "donate", "update"}, Links.Links.Cast(Of LinkLabel.Link).Select(Function(l) CStr(l.LinkData)))
            Using Picture As New Bitmap(frm.panel_about.Width, frm.panel_about.Height), g As Graphics = Graphics.FromImage(Picture)
                ' The about panel is drawn into an off-screen bitmap. The step passes as long as
                ' DrawPanelAbout throws nothing.
                DrawPanelAbout(frm.panel_about, g)
            End Using

            Dim Asked As Integer = MsgBoxesAnswered
            AnswerMsgBox("OK", 2)
            ' Links 0 and 2 are www and mail. Each failed start ends in one answered message box.
            frm.OpenLinks(Links, New LinkLabelLinkClickedEventArgs(Links.Links(0)))
            frm.OpenLinks(Links, New LinkLabelLinkClickedEventArgs(Links.Links(2)))
            Assert.Equal(Asked + 2, MsgBoxesAnswered)

            Dim Updater As String = Application.StartupPath & "\Updater.exe"
            ' With Updater.exe moved away, rebuilding the about text leaves out the update link,
            ' giving four links.
            File.Move(Updater, Updater & ".away")
            Try
                frm.ShowDetailsAbout()
                Assert.Equal(4, frm.Panel2.Controls.OfType(Of LinkLabel).Single().Links.Count)
            Finally
                File.Move(Updater & ".away", Updater)
            End Try
        End Using
    End Sub

End Class
