Imports System.IO
Imports System.Reflection
Imports Autoplay_Repair

' The tests share one registry store and the program's modules, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: AssemblyFixture(GetType(FirstTimer))>

''' <summary>
''' Starts the process's first System.Threading.Timer before the tests. Otherwise the runner's
''' exit watchdog starts it while Mono aborts the thread pool at exit, and Mono crashes (exit 134)
''' after all tests passed.
''' </summary>
Public Class FirstTimer
    Public Sub New()
        Task.Delay(1).Wait()
    End Sub
End Class

''' <summary>
''' Joins the program's parts as frmMain.Main does, without its message loop, and answers the
''' dialogs a job opens.
''' </summary>
Module TestHost

    ''' <summary>
    ''' Message boxes answered by AnswerMsgBox so far.
    ''' </summary>
    Public MsgBoxesAnswered As Integer

    ''' <summary>
    ''' Imports .reg text with the regedit stand-in. It imports here, in the test's process: Mono
    ''' keeps the registry keys a process has read in memory, and would not see another process's
    ''' writes to them.
    ''' </summary>
    Sub ImportReg(ByVal RegText As String)
        Dim RegFile As String = Path.GetTempFileName() & ".reg"
        File.WriteAllText(RegFile, "Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf & RegText)
        Regedit.modRegedit.ImportFile(RegFile)
        File.Delete(RegFile)
    End Sub

    ''' <summary>
    ''' Loads the settings and shows the main window; the update check at start stays off.
    ''' </summary>
    Function ShowMain() As frmMain
        LoadSettings()
        ConfigAllowAutoUpdate = False
        Dim frm As New frmMain
        ' Main puts the handler list on its panel.
        frm.panel_autoplay.Controls.Add(Field(Of ListBoxEx)(frm, "Box"))
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' A private member of the main window, such as the handler list Box.
    ''' </summary>
    Function Field(Of T)(ByVal frm As frmMain, ByVal Name As String) As T
        Return CType(GetType(frmMain).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), T)
    End Function

    ''' <summary>
    ''' Presses a key in a control, as the window system delivers it.
    ''' </summary>
    Sub PressKey(ByVal Target As Control, ByVal Key As Keys)
        Dim KeyDown As Message = Message.Create(Target.Handle, &H100, New IntPtr(Key), IntPtr.Zero)
        Dim Args As Object() = {KeyDown}
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, Args)
    End Sub

    ''' <summary>
    ''' Calls a private event handler of the main window.
    ''' </summary>
    Sub Raise(ByVal frm As frmMain, ByVal Name As String, ByVal e As EventArgs)
        GetType(frmMain).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, e})
    End Sub

    ''' <summary>
    ''' Answers the next dialogs of type T (of the named type, when given) that open, from inside
    ''' its modal loop. Stopping the timer it returns stops it waiting for them.
    ''' </summary>
    Function AnswerDialog(Of T As Form)(ByVal Answer As Action(Of T), Optional ByVal TypeName As String = Nothing, Optional ByVal Count As Integer = 1) As Timer
        Dim Before As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim Timer As New Timer With {.Interval = 100}
        AddHandler Timer.Tick, Sub()
                                   For Each Open As Form In Application.OpenForms
                                       If TypeOf Open Is T AndAlso Open.Visible AndAlso Not Before.Contains(Open) AndAlso (TypeName Is Nothing OrElse Open.GetType().Name = TypeName) Then
                                           ' Each dialog is answered once.
                                           Before.Add(Open)
                                           Count -= 1
                                           If Count = 0 Then Timer.Stop()
                                           Answer(CType(Open, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Timer.Start()
        Return Timer
    End Function

    ''' <summary>
    ''' Clicks the button with this text in each of the next message boxes.
    ''' </summary>
    Function AnswerMsgBox(ByVal ButtonText As String, Optional ByVal Count As Integer = 1) As Timer
        Return AnswerDialog(Of Form)(Sub(Box)
                                  MsgBoxesAnswered += 1
                                  For Each Control As Control In Box.Controls
                                      If TypeOf Control Is Button AndAlso Control.Text.Replace("&", "") = ButtonText Then CType(Control, Button).PerformClick()
                                  Next
                              End Sub, "MessageBoxForm", Count)
    End Function

    ''' <summary>
    ''' Runs the program's Main, which shows the window and waits until Answer has closed it.
    ''' </summary>
    Sub RunMain(ByVal Answer As Action(Of frmMain))
        AnswerDialog(Of frmMain)(Sub(frm)
                                     Answer(frm)
                                     frm.Close()
                                 End Sub)
        ' Main runs once in a process: the single-instance mutex of an earlier run is let go first.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        frmMain.Main()
    End Sub

    ReadOnly Recorders As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ''' <summary>
    ''' Puts a program of this name on PATH, before the stand-ins, that records its arguments, and
    ''' returns what it recorded once the job has run it.
    ''' </summary>
    Function Recorded(ByVal Name As String, ByVal Job As Action) As String
        Dim Log As String = Path.Combine(Recorders, Name & ".log")
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(Recorders) Then Environment.SetEnvironmentVariable("PATH", Recorders & ":" & Environment.GetEnvironmentVariable("PATH"))
        File.WriteAllText(Path.Combine(Recorders, Name), "#!/bin/sh" & vbLf & "printf ""%s\n"" ""$*"" > """ & Log & ".part"" && mv """ & Log & ".part"" """ & Log & """" & vbLf)
        Shell2("chmod +x " & Path.Combine(Recorders, Name))
        Job()
        WaitFor(Function() File.Exists(Log))
        File.Delete(Path.Combine(Recorders, Name))
        Dim Text As String = File.ReadAllText(Log).Trim()
        File.Delete(Log)
        Return Text
    End Function

End Module

Module Waiting

    ''' <summary>
    ''' Runs a command line and returns what it printed.
    ''' </summary>
    Function Shell2(ByVal CommandLine As String) As String
        Dim Info As New ProcessStartInfo("/bin/sh", "-c '" & CommandLine & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using Command As Process = Process.Start(Info)
            Dim Output As String = Command.StandardOutput.ReadToEnd()
            Command.WaitForExit()
            Return Output.Trim()
        End Using
    End Function

    ''' <summary>
    ''' Keeps the window working until the condition holds, ten seconds at most by default.
    ''' </summary>
    Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 10)
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

End Module
