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

    Function HandlerList(ByVal frm As frmMain) As ListBoxEx
        Return CType(GetType(frmMain).GetField("Box", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), ListBoxEx)
    End Function

    ''' <summary>
    ''' Answers the next dialog of type T once it is open, from inside its modal loop.
    ''' </summary>
    Sub AnswerDialog(Of T As Form)(ByVal Answer As Action(Of T))
        Dim Timer As New Timer With {.Interval = 100}
        AddHandler Timer.Tick, Sub()
                                   For Each Open As Form In Application.OpenForms
                                       If TypeOf Open Is T AndAlso Open.Visible Then
                                           Timer.Stop()
                                           Answer(CType(Open, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Timer.Start()
    End Sub

End Module
