Imports System.IO

''' <summary>
''' Holds the settings that ReadCommands fills from the command line and the worker thread shared
''' with the form. It also holds the final copy step, the status messages and the drawing helpers
''' for the form and its status panel.
''' </summary>
Module modMain
    Public URL_Root As String
    Public URL_INFO As String
    Public URL_Update_Dir As String
    Public App_Dir As String
    Public AppName As String
    Public Temp_Update_Dir As String

    Public Exec_File As String
    Public Version As String

    ''' <summary>
    ''' Set to 1 to ask before Exec_File is started after the copy.
    ''' </summary>
    Public Ask_Run_Exec_File As Integer
    ''' <summary>
    ''' Nonzero runs the check silently; 1 also hides the window.
    ''' </summary>
    Public Run_SILENT As Integer
    ''' <summary>
    ''' Worker thread running Check_Update; the form's button resumes or aborts it through this
    ''' field.
    ''' </summary>
    Public upt As System.Threading.Thread


    Public Sub UpdateFiles()
        Dim fn As String
        Dim strfls() As String
        Dim strfl As String
        Dim ret As MsgBoxResult
        Try


            ' Each downloaded file is copied over the file of the same name in App_Dir, and
            ' App_Dir must end with a separator because the name is appended directly. A failure
            ' part way through leaves the earlier files already replaced and is reported by the
            ' message box below.
            strfls = Directory.GetFiles(Temp_Update_Dir)
            For Each strfl In strfls
                fn = Path.GetFileName(strfl)
                File.Copy(strfl, App_Dir & fn, True)
            Next strfl
            Directory.Delete(Temp_Update_Dir, True)


            ' Any value other than 1 starts the program without asking; answering No leaves the
            ' files updated and returns to Check_Update, whose Finally ends the process.
            If Ask_Run_Exec_File = 1 Then
                ret = MsgBox("Run '" & Path.GetFileName(Exec_File) & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                If ret = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' After starting the program, End stops the updater at once.
            Process.Start(Exec_File)
            End
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#Region "Design Panel and it's content"

    ''' <summary>
    ''' Messages containing '%s' get the application's name filled in, by ShowUpdateStatus or, for
    ''' Msg_Restart, by Check_Update itself.
    ''' </summary>
    Public Const Msg_CheckNow As String = "Check for Updates now?"
    Public Const Msg_Abort As String = "Update process has been aborted by the user."
    Public Const Msg_Downloading As String = "Downloading..."
    Public Const Msg_Complete As String = "Download complete."
    Public Const Msg_Connecting As String = "Connecting to server..."
    Public Const Msg_LookUp As String = "Looking up information..."
    Public Const Msg_LookUpComplete As String = "Look up complete."
    Public Const Msg_Old As String = "A new version of '%s' is out!"
    Public Const Msg_UpToDate As String = "'%s' is up to date."
    Public Const Msg_UpdateNow As String = "Do you want to update '%s' now?"
    Public Const Msg_Error As String = "An error has occured during update process."
    Public Const Msg_Restart As String = "Download complete. '%s' will restart now..."

    ''' <summary>
    ''' Draws the status panel: an optional icon taken from the panel's Tag, the text wrapped and
    ''' centred vertically, and a rounded border. An empty text draws nothing and makes the
    ''' background transparent.
    ''' </summary>
    Public Sub DrawUpdateStatus(ByVal frm As Panel, ByVal g As Graphics, ByVal text As String)
        Dim w As Integer = frm.ClientRectangle.Width
        Dim h As Integer = frm.ClientRectangle.Height
        Dim str As String = text
        Dim left As Integer = frm.ClientRectangle.Left + 10
        Dim sf As New StringFormat()

        If str <> "" Then ' if status text is not blank
            If Not frm.Tag Is Nothing Then ' draw icon
                ' The icon is placed at x 14 and centred for a 32-pixel height, and the text moves
                ' 48 pixels right; on a panel 300 wide, left becomes 58 and the text gets 300 − 58
                ' − 10 = 232 pixels.
                g.DrawIcon(frm.Tag, 14, h / 2 - 16)
                left += 48
            End If

            ' Measuring with that width gives the wrapped height, which is used to centre the text
            ' block vertically.
            Dim size As SizeF = g.MeasureString(text, frm.Font, (w - left - 10)) ' using MeasureString, find out the size
            Dim rect As New RectangleF(left, h / 2 - size.Height / 2, w - left - 10, h - 20) ' and calculate the rectangle of the text
            Using TextFont As New Font(frm.Font, FontStyle.Regular), TextBrush As New SolidBrush(Color.FromArgb(50, 50, 50))
                g.DrawString(str, TextFont, TextBrush, rect, sf) ' draw the text according to the calculations above
            End Using

            ' draw the border
            Using BorderPen As New Pen(Color.FromArgb(190, 190, 190))
                ' Right − 1 and Bottom − 1 keep the one-pixel pen inside the client area.
                DrawRoundRect(g, BorderPen, 0, 0, frm.ClientRectangle.Right - 1, frm.ClientRectangle.Bottom - 1, 8)
            End Using
        Else ' otherwise, make the background transparent
            frm.BackColor = Color.Transparent
        End If
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a closed outline from four straight edges and four quarter arcs of diameter 2 ×
    ''' radius, going clockwise from the top edge. GraphicsPath joins each segment's end to the next
    ''' one's start with a straight line, so the edges need not meet the arcs exactly.
    ''' </summary>
    Public Sub DrawRoundRect(ByVal g As Graphics, ByVal p As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal radius As Single)
        Dim gp As New Drawing2D.GraphicsPath()
        gp.AddLine(x + radius, y, x + width - (radius * 2), y)
        gp.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90)
        gp.AddLine(x + width, y + radius, x + width, y + height - (radius * 2))
        gp.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90)
        gp.AddLine(x + width - (radius * 2), y + height, x + radius, y + height)
        gp.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90)
        gp.AddLine(x, y + height - (radius * 2), x, y + radius)
        gp.AddArc(x, y, radius * 2, radius * 2, 180, 90)
        gp.CloseFigure()
        g.DrawPath(p, gp)
        gp.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the form's client area with a diagonal gradient from white to pale blue and draws Text
    ''' at (10, 10); the form passes an empty text, so only the gradient shows.
    ''' </summary>
    Public Sub DrawPanelBackground(ByVal frm As System.Windows.Forms.Form, ByVal g As Graphics, ByVal Text As String)
        Dim w As Integer = frm.ClientRectangle.Width
        Dim h As Integer = frm.ClientRectangle.Height
        Dim rect_main As New Rectangle(0, 0, w, h)
        Dim col_main_1 As Color = Color.White
        Dim col_main_2 As Color = Color.FromArgb(234, 238, 255)
        Dim col_main As New System.Drawing.Drawing2D.LinearGradientBrush(rect_main, col_main_1, col_main_2, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

        g.FillRectangle(col_main, frm.ClientRectangle)
        Using TextBrush As New SolidBrush(Color.FromArgb(64, 64, 64))
            g.DrawString(Text, frm.Font, TextBrush, 10, 10)
        End Using

        col_main.Dispose()

    End Sub

#End Region


End Module
