''' <summary>
''' Runs a single-instance updater window that reads its settings from a '*'-separated command line.
''' It compares the installed version with the one a server publishes, and if the server's is newer
''' it downloads replacements for the files in the application folder. Main starts the form, and
''' Load parses the command line and then either asks first or, in silent mode, starts the worker
''' thread at once. Check_Update runs on that thread, reports progress through ShowUpdateStatus and
''' pauses itself with Suspend. cmdOK_Click reads the button's DialogResult, which the worker sets
''' as a state marker, to resume the worker, abort it or quit.
''' </summary>
Public Class frmMain

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Globals "

    ''' <summary>
    ''' True while the run should stay quiet, so an up-to-date result or an error ends the process
    ''' without showing anything; it is cleared once a newer version is found, so the user sees the
    ''' prompt.
    ''' </summary>
    Dim Silent_Update As Boolean
    ''' <summary>
    ''' Status text last passed to ShowUpdateStatus; the panel's Paint handler draws it.
    ''' </summary>
    Dim UpdateAction As String

#End Region

#Region " Main "

    <STAThread()> _
    Public Shared Sub Main()
        ' A named mutex admits one updater at a time: createdNew is False when another process
        ' already holds it, and this instance then exits without showing a window.
        Dim createdNew As Boolean
        Dim AppMutex As New System.Threading.Mutex(True, "Auto_Updater_{0820E593-0F3A-4c55-A3D1-3C23EB4FBC92}", _
        createdNew)
        If createdNew Then
            Dim myfrmMain As New frmMain
            With myfrmMain
                .SetStyle(ControlStyles.AllPaintingInWmPaint, True)
                .SetStyle(ControlStyles.UserPaint, True)
                .SetStyle(ControlStyles.ResizeRedraw, True)
                .SetStyle(ControlStyles.DoubleBuffer, True)
            End With
            Application.EnableVisualStyles()
            GC.KeepAlive(AppMutex)
            Application.Run(myfrmMain)
            AppMutex.ReleaseMutex()
        Else
            Application.Exit()
        End If
    End Sub

#End Region

#Region " Update & ReadCommands "

    Sub ReadCommands()
        ' The command line must split on '*' into exactly 12 parts; part 0 and part 11 are
        ' ignored, so the ten values sit between a leading field and a trailing '*'.
        Dim c As String = Command.Trim
        Dim cmds() As String = c.Split("*"c)
        Dim e As Exception

        ' With no '*' at all the updater was started on its own, so it explains this and quits;
        ' any other wrong count quits silently.
        If Not cmds.Length > 1 Then
            MsgBox("Can not be run seperately!", MsgBoxStyle.Exclamation)
            End
        End If
        If Not cmds.Length = 12 Then : End : End If
        Try
            URL_Root = cmds(1)
            URL_INFO = cmds(2)
            URL_Update_Dir = cmds(3)
            App_Dir = cmds(4)
            AppName = cmds(5)
            Temp_Update_Dir = cmds(6)
            Exec_File = cmds(7)
            Version = cmds(8)
            ' Only these two CInt conversions can throw here, which is what leads to the Wrong
            ' Parameters message.
            Ask_Run_Exec_File = CInt(cmds(9))
            Run_SILENT = CInt(cmds(10))
        Catch e
            MsgBox("Wrong Parameters!", MsgBoxStyle.Critical)
            End
        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReadCommands()
        ' Run_SILENT is passed as a Boolean, so any nonzero value makes the check silent, while
        ' only 1 hides the window.
        If Run_SILENT = 1 Then Opacity = 0
        thread_Update(Run_SILENT)
    End Sub

    Sub Check_Update()
        Dim AppFile As String
        Dim AppFilePath As String
        Dim UpdFile As String
        Dim UpdFilePath As String

        Dim URL_UpdFile As String
        Dim AppFiles() As String
        Dim myExecFile As String

        UpdFilePath = Temp_Update_Dir
        With New System.Net.WebClient
            ' URLs are joined by plain concatenation, so the root and folder parts must carry
            ' their own slashes.
            URL_UpdFile = URL_Root & URL_INFO
            AppFilePath = URL_Root & URL_Update_Dir
            ' The files to fetch are the top-level file names now in App_Dir, so only files that
            ' already exist locally get updated.
            AppFiles = IO.Directory.GetFiles(App_Dir)
            myExecFile = IO.Path.GetFileName(Application.ExecutablePath)
            Try
                panel_update.Tag = Me.Icon
                ' The window's controls are changed on the window's thread.
                Me.Invoke(New MethodInvoker(Sub() cmdOK.Text = "Cancel"))
                cmdOK.DialogResult = Windows.Forms.DialogResult.Cancel

                ShowUpdateStatus(Msg_Connecting)
                Dim strm As IO.Stream = .OpenRead(URL_UpdFile)
                ShowUpdateStatus(Msg_LookUp)
                Dim v As New IO.StreamReader(strm)
                Dim OldVersion As String = Mid(Version, 1, 5)
                Dim NewVersion As String = v.ReadLine

                ShowUpdateStatus(Msg_LookUpComplete)
                If CInt(OldVersion.Replace(".", "")) < CInt(NewVersion.Replace(".", "")) Then

                    AppActivate("Auto Updater")
                    Me.Invoke(New MethodInvoker(Sub() cmdOK.Text = "Update"))
                    cmdOK.DialogResult = Windows.Forms.DialogResult.OK
                    ' A newer version always needs the user's answer, so silence ends here and
                    ' later errors are shown instead of ending quietly.
                    Silent_Update = False
                    panel_update.Tag = SystemIcons.Question

                    ' The info file's second line is shown between the two versions and the
                    ' question.
                    ShowUpdateStatus(Msg_Old & vbCrLf & _
                    "Installed Version: " & OldVersion & vbCrLf & _
                    "Current Version: " & NewVersion & vbCrLf & _
                    v.ReadLine() & vbCrLf & _
                    Msg_UpdateNow)

                    Me.Invoke(New MethodInvoker(Sub() Opacity = 1))

                    ' The worker waits here until cmdOK_Click resumes it; closing the window
                    ' instead ends the process.
                    upt.Suspend()

                    panel_update.Tag = Me.Icon
                    ShowUpdateStatus(Msg_Downloading)
                    ' From here the button cancels: cmdOK_Click aborts this thread, which lands in
                    ' the Catch below with AbortRequested set.
                    cmdOK.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Invoke(New MethodInvoker(Sub() cmdOK.Text = "Cancel"))
                    ' Downloads go to the temporary folder first; Finally removes it whatever the
                    ' outcome.
                    IO.Directory.CreateDirectory(UpdFilePath)

                    For Each File As String In AppFiles
                        UpdFile = IO.Path.GetFileName(File)
                        AppFile = AppFilePath & UpdFile

                        ShowUpdateStatus("Downloading '" & UpdFile & "'...")
                        Try
                            If Not UpdFile.ToLower = myExecFile.ToLower Then
                                .DownloadFile(AppFile, UpdFilePath & UpdFile)
                            Else
                                ' Don't update yourself.
                            End If
                        Catch E As Exception
                            ' A file the server answers it does not have, such as Settings.xml, is
                            ' skipped; any other failure ends the update before a file is replaced.
                            If Not (TypeOf E Is Net.WebException AndAlso CType(E, Net.WebException).Response IsNot Nothing) Then
                                ShowUpdateStatus(Msg_Error & File & " could not be downloaded." & vbCrLf & E.Message)
                                Throw
                            End If
                        End Try
                    Next

                    panel_update.Tag = SystemIcons.Information
                    ShowUpdateStatus(Msg_Complete)
                    Me.Invoke(New MethodInvoker(Sub() cmdOK.Enabled = False))
                    ' Hidden by the window's own thread: Mono deadlocks when another thread hides a form.
                    Me.Invoke(New MethodInvoker(AddressOf Me.Hide))
                    MsgBox(Msg_Restart.Replace("%s", AppName), MsgBoxStyle.Information)

                    ' The target program is found by its executable's name without the extension.
                    ' Only the first matching process is killed, and the copy starts only after it
                    ' has exited.
                    Dim ProcName As String = IO.Path.GetFileNameWithoutExtension(Exec_File)
                    Dim ProcessesBy As Process() = Process.GetProcessesByName(ProcName)

                    If ProcessesBy.Length > 0 Then
                        Dim ExecPR As Process = ProcessesBy(0)
                        ExecPR.Kill()
                        ExecPR.WaitForExit()
                    End If

                    ' UpdateFiles copies the downloads over App_Dir and normally starts the
                    ' program itself; if it returns, Finally below still deletes the temporary
                    ' folder and ends.
                    UpdateFiles()
                Else
                    If Not Silent_Update Then
                        Me.Invoke(New MethodInvoker(Sub() Opacity = 1))
                        panel_update.Tag = SystemIcons.Information
                        ShowUpdateStatus(Msg_UpToDate)
                        ' Abort on the button means Close: cmdOK_Click hides the form and ends the
                        ' process, and the suspended worker never resumes.
                        cmdOK.DialogResult = DialogResult.Abort
                        Me.Invoke(New MethodInvoker(Sub() cmdOK.Text = "Close"))
                        upt.Suspend()
                    Else
                        End
                    End If
                End If
            Catch e As Exception
                ' A silent run fails without any message.
                If Silent_Update Then : End : End If
                Me.Invoke(New MethodInvoker(Sub() cmdOK.Text = "Close"))
                cmdOK.DialogResult = Windows.Forms.DialogResult.Abort
                panel_update.Tag = SystemIcons.Warning
                ShowUpdateStatus(Msg_Error & vbCrLf & e.Message)
                ' Cancel arrives as an abort of this thread; the abort message then replaces the
                ' general error text.
                If upt.ThreadState = Threading.ThreadState.AbortRequested Then
                    panel_update.Tag = SystemIcons.Exclamation
                    ShowUpdateStatus(Msg_Abort)
                End If
            Finally
                ' After deleting the temporary folder, End terminates the whole process, so
                ' nothing after Check_Update ever runs on this thread.
                If IO.Directory.Exists(UpdFilePath) Then
                    IO.Directory.Delete(UpdFilePath, True)
                End If
                End
            End Try
        End With
    End Sub

    Sub thread_Update(ByVal SilentUpdate As Boolean)
        Silent_Update = SilentUpdate
        ' The worker is kept in the shared upt so that cmdOK_Click can resume or abort it.
        upt = New System.Threading.Thread(New Threading.ThreadStart(AddressOf Check_Update))
        If Not Silent_Update Then
            ' Answering No ends the process before any network access.
            If MsgBox(Msg_CheckNow, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then : upt.Start() : Else : End : End If
        Else : upt.Start()
        End If

    End Sub

    Sub ShowUpdateStatus(ByVal Text As String)
        ' Calls from the worker thread are re-run on the window's thread through Invoke, which
        ' waits until the panel has been repainted.
        If Me.InvokeRequired Then Me.Invoke(New Action(Of String)(AddressOf ShowUpdateStatus), Text) : Exit Sub
        If Not Text = "" Then
            Text = Text.Replace("%s", AppName)
        End If
        ' An empty text hides the panel; the '%s' placeholder in the messages is filled with
        ' AppName.
        panel_update.Visible = Not (Text = "")
        UpdateAction = Text
        ' Refresh repaints at once, so the Paint handler draws UpdateAction with the icon set in
        ' panel_update.Tag just before the call.
        panel_update.Refresh()
    End Sub

#End Region

#Region " Drawing "


    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_update.Paint
        DrawUpdateStatus(panel_update, e.Graphics, UpdateAction)
    End Sub

    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        DrawPanelBackground(Me, e.Graphics, "")
    End Sub

#End Region

#Region " Form Events "
    ''' <summary>
    ''' Closing the window ends the whole process, including a suspended or running worker.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        End
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim mydaR As Windows.Forms.DialogResult
        mydaR = cmdOK.DialogResult

        ' The worker sets the button's DialogResult to signal its stage: OK while waiting for
        ' Update, Cancel during the check and the download, and Abort once only Close remains.
        Select Case mydaR
            Case Windows.Forms.DialogResult.OK
                ' The worker shows Update just before it suspends itself: Resume waits for that.
                Do Until (upt.ThreadState And Threading.ThreadState.Suspended) <> 0 : Threading.Thread.Sleep(10) : Loop
                upt.Resume()
            Case Windows.Forms.DialogResult.Cancel
                upt.Abort()
            Case Windows.Forms.DialogResult.Abort
                Me.Hide()
                End
        End Select
    End Sub

#End Region

End Class
