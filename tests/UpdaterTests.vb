Imports System.IO
Imports Autoplay_Repair

''' <summary>
''' The Updater in its own process, against the update server stand-in, as UpdateApp starts it.
''' </summary>
Public Class UpdaterTests
    Implements IDisposable

    Const PORT As Integer = 8499
    ReadOnly Stubs As String = Path.GetDirectoryName(Environment.GetEnvironmentVariable("SystemRoot"))
    ' The program's folder, with a file the update replaces.
    ReadOnly AppDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ' The server's folder: ~appdev/updates/apr_en.info and the update's files in ~appdev/updates/apr.
    ReadOnly Served As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ReadOnly Server As Process

    Public Sub New()
        For Each Name As String In {"AutoplayRepair.exe", "Updater.exe"}
            File.Copy(Path.Combine(Application.StartupPath, Name), Path.Combine(AppDir, Name))
        Next
        Directory.CreateDirectory(Path.Combine(AppDir, "Lang"))
        File.Copy(Application.StartupPath & "\Lang\English.xml", Path.Combine(AppDir, "Lang", "English.xml"))
        File.WriteAllText(Path.Combine(AppDir, "Readme.txt"), "old")
        Directory.CreateDirectory(Path.Combine(Served, "~appdev", "updates", "apr"))
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & PORT)
        Server = Process.Start("python3", """" & Path.Combine(Stubs, "update-server", "server.py") & """ " & PORT & " """ & Served & """")
        Threading.Thread.Sleep(1000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Shell2("pkill -f " & AppDir)
        Server.Kill()
        Directory.Delete(AppDir, True)
        Directory.Delete(Served, True)
    End Sub

    Sub Publish(ByVal Info As String)
        File.WriteAllText(Path.Combine(Served, "~appdev", "updates", "apr_en.info"), Info)
    End Sub

    ''' <summary>
    ''' Starts Updater.exe with the twelve fields UpdateApp passes.
    ''' </summary>
    Function StartUpdater(ByVal SilentUpdate As Integer) As Process
        Dim Fields As String = "http://updates.vendor.example/~appdev/*updates/apr_en.info*updates/apr/*" & AppDir & "\*Autoplay Repair*" &
                               AppDir & "\Updates\*" & AppDir & "/AutoplayRepair.exe*2.2.2*0*" & SilentUpdate & "*"
        Return Process.GetProcessById(Shell(AppDir & "\Updater.exe *" & Fields, AppWinStyle.NormalFocus))
    End Function

    ''' <summary>
    ''' Starts the update server stand-in on another port, with Change run first on each request,
    ''' and makes it the programs' proxy until StopChanged.
    ''' </summary>
    Function ServeChanged(ByVal ChangedPort As Integer, ByVal Change As String) As Process
        Dim Script As String = Path.Combine(Served, "changed" & ChangedPort & ".py")
        File.WriteAllText(Script, "import functools, http.server, sys, time" & vbLf & "sys.path.insert(0, sys.argv[3])" & vbLf & "import server" & vbLf &
                          "class Changed(server.Handler):" & vbLf & "    def do_GET(self):" & vbLf &
                          "        " & Change & vbLf & "        super().do_GET()" & vbLf &
                          "http.server.ThreadingHTTPServer(('127.0.0.1', int(sys.argv[1])), functools.partial(Changed, directory=sys.argv[2])).serve_forever()" & vbLf)
        Dim Server As Process = Process.Start("python3", """" & Script & """ " & ChangedPort & " """ & Served & """ """ & Path.Combine(Stubs, "update-server") & """")
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & ChangedPort)
        Threading.Thread.Sleep(1000)
        Return Server
    End Function

    Sub StopChanged(ByVal Server As Process)
        Server.Kill()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & PORT)
    End Sub

    Function Windows(ByVal Title As String) As String()
        Return Shell2("xdotool search --onlyvisible --name ""^" & Title & "$""").Split({ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' Presses Return in the window with this title once it is shown, which answers its default
    ''' button.
    ''' </summary>
    Sub PressReturn(ByVal Title As String, Optional ByVal Settle As Integer = 500, Optional ByVal Once As Boolean = False)
        Dim Shown As String() = {}
        WaitFor(Function()
                    Shown = Windows(Title)
                    Return Shown.Length > 0
                End Function, 30)
        Threading.Thread.Sleep(Settle)
        ' A key sent before the window takes input is lost, so it is sent until the window goes,
        ' unless the window stays after it.
        If Once Then
            Shell2("xdotool windowfocus " & Shown(0) & " key Return")
            Exit Sub
        End If
        WaitFor(Function()
                    Shell2("xdotool windowfocus " & Shown(0) & " key Return")
                    Threading.Thread.Sleep(1000)
                    Return Not Windows(Title).Contains(Shown(0))
                End Function)
    End Sub

    ''' <summary>
    ''' Now and then Mono takes 40 seconds to end a program that ends on another thread: its
    ''' finalizer thread hangs at exit until Mono gives up on it.
    ''' </summary>
    Function Ends(ByVal Updater As Process) As Boolean
        Return Updater.WaitForExit(60000)
    End Function

    <Fact>
    Sub TheSilentCheckAtStartShowsAndInstallsANewerVersion()
        Publish("2.2.3" & vbLf & "Better icons." & vbLf)
        File.WriteAllText(Path.Combine(Served, "~appdev", "updates", "apr", "Readme.txt"), "new")
        ' The program's own start, where "Check for Updates on start up" is on by default.
        Dim Program As Process = Process.Start("mono", """" & AppDir & "/AutoplayRepair.exe""")
        ' The silent check's window is there, unseen, from the start: Return is pressed once the
        ' check has had time to ask.
        PressReturn("Auto Updater", 3000)
        PressReturn("Updater")
        WaitFor(Function() File.ReadAllText(Path.Combine(AppDir, "Readme.txt")) = "new" AndAlso Not Directory.Exists(Path.Combine(AppDir, "Updates")))
        Assert.Equal("new", File.ReadAllText(Path.Combine(AppDir, "Readme.txt")))
        Assert.False(Directory.Exists(Path.Combine(AppDir, "Updates")))
        ' The program was started again (this host can't find the old one by name to end it).
        WaitFor(Function() Shell2("pgrep -fc " & AppDir & "/AutoplayRepair.ex[e]$") = "2")
        Assert.Equal("2", Shell2("pgrep -fc " & AppDir & "/AutoplayRepair.ex[e]$"))
    End Sub

    <Fact>
    Sub TheSilentCheckShowsNothingWhenUpToDateOrOnAnError()
        Publish("2.2.2" & vbLf & "This version." & vbLf)
        Assert.True(Ends(StartUpdater(1)))
        File.Delete(Path.Combine(Served, "~appdev", "updates", "apr_en.info"))
        Assert.True(Ends(StartUpdater(1)))
        Assert.False(Directory.Exists(Path.Combine(AppDir, "Updates")))
    End Sub

    <Fact>
    Sub CheckForUpdatesAsksFirstAndSaysWhenUpToDate()
        Publish("2.2.2" & vbLf & "This version." & vbLf)
        Dim Updater As Process = StartUpdater(0)
        PressReturn("Updater")
        ' Up to date, it waits for Close.
        Assert.False(Updater.WaitForExit(3000))
        PressReturn("Auto Updater")
        Assert.True(Ends(Updater))
        Assert.Equal("old", File.ReadAllText(Path.Combine(AppDir, "Readme.txt")))
    End Sub

    <Fact>
    Sub CancelWhileDownloadingEndsTheUpdateWithNothingReplaced()
        Publish("2.2.3" & vbLf & "Better icons." & vbLf)
        File.WriteAllText(Path.Combine(Served, "~appdev", "updates", "apr", "Readme.txt"), "new")
        ' The same server, slowed down for the update's files so that there is time to cancel.
        Dim SlowServer As Process = ServeChanged(PORT + 1, "if '/apr/' in self.path: time.sleep(5)")
        Try
            Dim Updater As Process = StartUpdater(0)
            PressReturn("Updater")
            PressReturn("Auto Updater", 3000, Once:=True)
            ' Downloading now: the same button cancels.
            PressReturn("Auto Updater", 1000)
            Assert.True(Ends(Updater))
            Assert.Equal("old", File.ReadAllText(Path.Combine(AppDir, "Readme.txt")))
            Assert.False(Directory.Exists(Path.Combine(AppDir, "Updates")))
        Finally
            StopChanged(SlowServer)
        End Try
    End Sub

    <Fact>
    Sub AServerWithoutTheInfoFileEndsTheUpdateWithNothingReplaced()
        File.WriteAllText(Path.Combine(Served, "~appdev", "updates", "apr", "Readme.txt"), "new")
        Dim Updater As Process = StartUpdater(0)
        PressReturn("Updater")
        Assert.True(Ends(Updater))
        Assert.Equal("old", File.ReadAllText(Path.Combine(AppDir, "Readme.txt")))
        Assert.False(Directory.Exists(Path.Combine(AppDir, "Updates")))

        ' A file whose download breaks off ends the update as well, with the other files unchanged.
        Publish("2.2.3" & vbLf & "Better icons." & vbLf)
        File.WriteAllText(Path.Combine(AppDir, "Broken.txt"), "old")
        File.WriteAllText(Path.Combine(Served, "~appdev", "updates", "apr", "Broken.txt"), "new")
        Dim DroppingServer As Process = ServeChanged(PORT + 2, "if self.path.endswith('/Broken.txt'): self.close_connection = True; return")
        Try
            Updater = StartUpdater(0)
            PressReturn("Updater")
            PressReturn("Auto Updater", 3000, Once:=True)
            Assert.True(Ends(Updater))
            Assert.Equal("old", File.ReadAllText(Path.Combine(AppDir, "Readme.txt")))
            Assert.False(Directory.Exists(Path.Combine(AppDir, "Updates")))
        Finally
            StopChanged(DroppingServer)
        End Try
    End Sub

    <Fact>
    Sub StartedAloneItSaysItCanNotRunSeparatelyAndWrongFieldsEndIt()
        Dim Alone As Process = Process.GetProcessById(Shell(AppDir & "\Updater.exe", AppWinStyle.NormalFocus))
        PressReturn("Updater")
        Assert.True(Ends(Alone))
        Assert.True(Ends(Process.GetProcessById(Shell(AppDir & "\Updater.exe *one*two", AppWinStyle.NormalFocus))))
    End Sub

End Class
