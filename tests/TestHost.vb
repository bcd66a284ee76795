Imports System.IO
Imports System.Reflection
Imports Autoplay_Repair

' The tests share one registry store and the program's modules, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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
    ''' Imports .reg text with the regedit stand-in, the way the program restores a backup.
    ''' </summary>
    Sub ImportReg(ByVal RegText As String)
        Dim RegFile As String = Path.GetTempFileName() & ".reg"
        File.WriteAllText(RegFile, "Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf & RegText)
        Shell(RegEditPath & " /s """ & RegFile & """", AppWinStyle.Hide, True)
        File.Delete(RegFile)
    End Sub

    ''' <summary>
    ''' Loads the settings and shows the main window; the update check at start stays off.
    ''' </summary>
    Function ShowMain() As frmMain
        LoadSettings()
        ConfigAllowAutoUpdate = False
        Dim frm As New frmMain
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
    ''' Calls a private event handler of the main window.
    ''' </summary>
    Sub Raise(ByVal frm As frmMain, ByVal Name As String, ByVal e As EventArgs)
        GetType(frmMain).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, e})
    End Sub

    ''' <summary>
    ''' Answers the next dialog of type T (of the named type, when given) once it is open, from
    ''' inside its modal loop.
    ''' </summary>
    Sub AnswerDialog(Of T As Form)(ByVal Answer As Action(Of T), Optional ByVal TypeName As String = Nothing)
        Dim Timer As New Timer With {.Interval = 100}
        AddHandler Timer.Tick, Sub()
                                   For Each Open As Form In Application.OpenForms
                                       If TypeOf Open Is T AndAlso Open.Visible AndAlso (TypeName Is Nothing OrElse Open.GetType().Name = TypeName) Then
                                           Timer.Stop()
                                           Answer(CType(Open, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Timer.Start()
    End Sub

    ''' <summary>
    ''' Clicks the button with this text in the next message box.
    ''' </summary>
    Sub AnswerMsgBox(ByVal ButtonText As String)
        AnswerDialog(Of Form)(Sub(Box)
                                  MsgBoxesAnswered += 1
                                  For Each Control As Control In Box.Controls
                                      If TypeOf Control Is Button AndAlso Control.Text.Replace("&", "") = ButtonText Then CType(Control, Button).PerformClick()
                                  Next
                              End Sub, "MessageBoxForm")
    End Sub

End Module
