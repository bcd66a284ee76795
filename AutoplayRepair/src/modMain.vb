' Shared helpers for the Autoplay Repair forms. Part of the module wraps Windows shell and user32
' calls: the Properties dialog, string resources read from a DLL, and icons taken from files or
' from the shell's file associations. Other parts map AutoPlay handler categories to their event
' key names, start the external Updater.exe with a "*"-separated argument string, and split a
' command line into a program path and its arguments. The GDI+ routines take a control and the
' Graphics from its Paint event, and they share the module-level fonts created once below. GetIcon
' falls back to Shell32Path, and UpdateApp stores the launched process id in PID_Updater.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Drawing.Drawing2D

Public Module modMain

#Region "WinAPI"
    ''' <summary>
    ''' Flags for SHELLEXECUTEINFO.fMask, combined with Or in ShowFileProperties.
    ''' </summary>
    Public Const SEE_MASK_INVOKEIDLIST As Integer = &HC
    Public Const SEE_MASK_NOCLOSEPROCESS As Integer = &H40
    Public Const SEE_MASK_FLAG_NO_UI As Integer = &H400

    ' Deklarationen für ShellExecuteEx
    Private Declare Function ShellExecuteEx Lib "shell32.dll" Alias "ShellExecuteEx" (ByRef SEI As SHELLEXECUTEINFO) As Integer

    ' The struct, SHELLEXECUTEINFO contains information about a certain process.
    ' The API Call, ShellExecuteEx, uses it to control the process. 
    ' In your program you do not need to deal with it directly. 
    Private Structure SHELLEXECUTEINFO
        ''' <summary>
        ''' The field order must match the native SHELLEXECUTEINFO layout that ShellExecuteEx reads,
        ''' so fields cannot be reordered or dropped.
        ''' </summary>
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim hwnd As Integer
        Dim lpVerb As String
        Dim lpFile As String
        Dim lpParameters As String
        Dim lpDirectory As String
        Dim nShow As Integer
        Dim hInstApp As Integer
        Dim lpIDList As Integer
        Dim lpClass As String
        Dim hkeyClass As Integer
        Dim dwHotKey As Integer
        Dim hIcon As Integer
        Dim hProcess As Integer
    End Structure

    ''' <summary>
    ''' Opens the shell Properties dialog for File by invoking the "properties" verb through the
    ''' item's context menu (INVOKEIDLIST). FLAG_NO_UI stops the shell from showing its own error
    ''' dialog. The return value of ShellExecuteEx is discarded, so a failure is silent and the
    ''' caller gets no result. The Long hwnd is narrowed into the Integer field.
    ''' </summary>
    Public Sub ShowFileProperties(ByVal hwnd As Long, ByVal File As String)
        Dim sei As New SHELLEXECUTEINFO

        With sei
            .lpFile = File
            .hwnd = hwnd
            .fMask = SEE_MASK_NOCLOSEPROCESS Or SEE_MASK_INVOKEIDLIST Or SEE_MASK_FLAG_NO_UI
            .lpVerb = "properties"
            .lpParameters = ControlChars.NullChar
            .lpDirectory = ControlChars.NullChar
            ' cbSize tells the API which structure size it was given, so it has to be set before
            ' the call.
            .cbSize = Len(sei)
            .nShow = 0
            .hInstApp = 0
            .lpIDList = 0
        End With

        ShellExecuteEx(sei)

    End Sub

    Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As Integer
    Private Declare Function LoadString Lib "user32" Alias "LoadStringA" (ByVal hInstance As Integer, ByVal wID As Integer, ByVal lpBuffer As String, ByVal nBufferMax As Integer) As Integer
    Private Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As Integer) As Integer

    ''' <summary>
    ''' Loads the library, copies string resource ID into a 255-character ANSI buffer, frees the
    ''' library, and strips the NullChar padding from both ends. The copied length in retval is not
    ''' checked. If nothing is written, the padding is all that remains and the result is an empty
    ''' string. Longer resources are cut to fit the buffer.
    ''' </summary>
    Public Function GetStringFromDLL(ByVal Filename As String, ByVal ID As Integer) As String

        Dim hModule As Integer
        Dim retval As Integer
        Dim Buffer As String = New String(ControlChars.NullChar, 255)
        hModule = LoadLibrary(Filename)
        retval = LoadString(hModule, ID, Buffer, 255)
        ' The text has already been copied into Buffer, so the module can be released before the
        ' result is returned.
        FreeLibrary(hModule)
        Return (Buffer.Trim(ControlChars.NullChar))

    End Function


    ''' <summary>
    ''' SHGFI_LARGEICON is zero, so Or-ing it in leaves only SHGFI_ICON, and the shell then returns
    ''' its default large icon.
    ''' </summary>
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_LARGEICON As Integer = &H0

    ''' <summary>
    ''' Output buffer for SHGetFileInfo. Only hIcon is read afterwards.
    ''' </summary>
    Private Structure SHFILEINFO
        Dim hIcon As IntPtr
        Dim iIcon As Integer
        Dim dwAttributes As Integer
        Dim szDisplayName As String
        Dim szTypeName As String
    End Structure

    '*************************************
    '* IconSize is obvious
    '*************************************
    Public Enum IconSize As Integer
        ''' <summary>
        ''' GetIcon treats every value other than Large as small.
        ''' </summary>
        Small = 1
        Large = 2
    End Enum

    '************************************************************************************************
    '* ExtractIconEx must be imported to give us the handles, larger values retrieve larger sizes
    '************************************************************************************************
    Public Declare Auto Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconEx" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByVal phiconLarge() As IntPtr, ByVal phiconSmall() As IntPtr, ByVal nIcons As Integer) As IntPtr

    '********************************************************************
    '* DestroyIcon will free the icon from memory, stop potential leak
    '********************************************************************
    Public Declare Auto Function DestroyIcon Lib "User32.dll" (ByVal phicon As IntPtr) As Boolean

    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" _
          (ByVal pszPath As String, _
           ByVal dwFileAttributes As Integer, _
           ByRef psfi As SHFILEINFO, _
           ByVal cbFileInfo As Integer, _
           ByVal uFlags As Integer) _
        As IntPtr

    ''' <summary>
    ''' ExtractIconEx fills one large and one small handle for the icon at Index in File. If File
    ''' does not exist, the fixed Index -338 is used with Shell32Path instead. A negative index
    ''' makes ExtractIconEx select the icon by resource identifier rather than by position.
    ''' </summary>
    Public Function GetIcon(ByVal File As String, ByVal Index As Integer, ByVal size As IconSize) As Icon

        Dim phiconSmall() As IntPtr = {New IntPtr}
        Dim phiconLarge() As IntPtr = {New IntPtr}
        '* Extract the icons
        If System.IO.File.Exists(File) = False Then
            File = Shell32Path
            Index = -338
        End If
        ExtractIconEx(File, Index, phiconLarge, phiconSmall, 1)

        If size = IconSize.Large Then
            ' Clone gives an Icon that does not depend on the native handle, so both extracted
            ' handles can be destroyed right away. That includes the size that was not requested.
            ' For example, Small returns the clone of phiconSmall(0) and frees both handles.
            GetIcon = CType(System.Drawing.Icon.FromHandle(phiconLarge(0)).Clone, Icon)
            DestroyIcon(phiconLarge(0))
            DestroyIcon(phiconSmall(0))
        Else
            GetIcon = CType(System.Drawing.Icon.FromHandle(phiconSmall(0)).Clone, Icon)
            DestroyIcon(phiconSmall(0))
            DestroyIcon(phiconLarge(0))
        End If
    End Function

    ''' <summary>
    ''' Numeric categories 0 to 6. GetHandlerCategoryKeyName turns each one into its AutoPlay event
    ''' name.
    ''' </summary>
    Public Enum _EventHandlers As Integer
        MusikFiles = 0
        Pictures = 1
        VideoFiles = 2
        MixedContent = 3
        AudioCD = 4
        DVD = 5
        Burn = 6
    End Enum

    ''' <summary>
    ''' Returns the AutoPlay event key name for a category. Any value outside the seven defined
    ''' members returns "???" instead of failing.
    ''' </summary>
    Public Function GetHandlerCategoryKeyName(ByVal EventhandlerIndex As _EventHandlers) As String

        Select Case EventhandlerIndex
            Case _EventHandlers.AudioCD
                Return "PlayCDAudioOnArrival"
            Case _EventHandlers.DVD
                Return "PlayDVDMovieOnArrival"
            Case _EventHandlers.MixedContent
                Return "MixedContentOnArrival"
            Case _EventHandlers.MusikFiles
                Return "PlayMusicFilesOnArrival"
            Case _EventHandlers.Pictures
                Return "ShowPicturesOnArrival"
            Case _EventHandlers.VideoFiles
                Return "PlayVideoFilesOnArrival"
            Case _EventHandlers.Burn
                Return "HandleCDBurningOnArrival"
            Case Else
                Return "???"
        End Select

    End Function

    ''' <summary>
    ''' Asks the shell for the icon associated with the path in arg, in small or large size. Like
    ''' GetIcon, it returns a clone and destroys the native handle. Any exception returns Nothing,
    ''' so callers must handle a missing icon.
    ''' </summary>
    Public Function GetDefaultIcon(ByVal arg As String, ByVal IconSize As IconSize) As Icon

        Try
            Dim uFlags As Long
            Dim flag As String
            Dim shinfo As SHFILEINFO
            Dim ReturnValue As IntPtr

            If IconSize = IconSize.Small Then
                flag = SHGFI_SMALLICON
            Else
                flag = SHGFI_LARGEICON
            End If

            ' Small gives &H100 Or &H1 = &H101. Large gives &H100 alone, the shell's large icon.
            uFlags = SHGFI_ICON Or flag
            ReturnValue = SHGetFileInfo(arg, 0, shinfo, Marshal.SizeOf(shinfo), uFlags)
            ' The Icon is a copy, so the handle from SHGetFileInfo is destroyed here. Any exception
            ' returns Nothing.
            GetDefaultIcon = CType(System.Drawing.Icon.FromHandle(shinfo.hIcon).Clone, Icon)
            DestroyIcon(shinfo.hIcon)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region

    Public SelItem As ListBoxExItem

    Public Enum _Panels As Integer
        AutoplayHandler = 0
        DisableAutoplay = 1
        Autorun = 2
        RestoreBackup = 3
        About = 4
        Settings = 5
    End Enum

    ''' <summary>
    ''' Bundles an open RegistryKey with a key name, a value, and a parent flag, so the key and its
    ''' data can be passed around together.
    ''' </summary>
    Public Structure _regkey_tag
        Public regkey As Microsoft.Win32.RegistryKey
        Public KeyName As String
        Public Value As String
        Public isParent As Boolean
    End Structure

    Public Const APR_REG As String = "Software\APR"
    ''' <summary>
    ''' Built from the SystemRoot environment variable. GetIcon falls back to this file when its own
    ''' file is missing.
    ''' </summary>
    Public Shell32Path As String = Environment.GetEnvironmentVariable("SystemRoot") & "\System32\shell32.dll"
    ''' <summary>
    ''' The parent of System32 is the SystemRoot folder itself. For example, C:\Windows\System32
    ''' leads to C:\Windows\regedit.exe.
    ''' </summary>
    Public RegEditPath As String = System.IO.Directory.GetParent(Environment.GetEnvironmentVariable("SystemRoot") & "\System32").FullName & "\regedit.exe"
    ''' <summary>
    ''' Process id returned by Shell in UpdateApp. It stays 0 until Updater.exe has been launched.
    ''' </summary>
    Public PID_Updater As Integer = 0
    Public Panel_Index As Integer = 0 'Last selected Panel Index in TreeView

    Public Const WEBSITE As String = "http://www.vendor.example/"
    Public Const FORUM As String = "http://www.vendor.example/forum/index.php"
    Public Const DONATE As String = "http://www.vendor.example/donate.php"
    Public Const EMAIL As String = "support@vendor.example"

    ''' <summary>
    ''' Runs the silent update on a new thread so the caller is not held up while the updater is
    ''' started. The thread is a foreground thread, so the process stays alive until it ends.
    ''' </summary>
    Public Sub thread_StartUpdateApp()
        Dim UpdateThread As New Thread(AddressOf thread_SilentUpdateApp)
        UpdateThread.Start()
    End Sub

    Public Sub thread_SilentUpdateApp()
        Call UpdateApp(1)
    End Sub

    ''' <summary>
    ''' Builds one argument string for Updater.exe and starts it with Shell. Every value ends in
    ''' "*", and the updater reads the values by position, so their order below must not change.
    ''' SilentUpdate = 1 starts the updater without taking focus. Any other value starts it with
    ''' focus. If Updater.exe is not beside the executable, nothing happens and PID_Updater keeps
    ''' its old value.
    ''' </summary>
    Public Sub UpdateApp(ByVal SilentUpdate As Integer)

        '####################################
        '#############   DOWNLOAD   #########
        '####################################
        Dim New_AppInfoFile_URL As String = ("http://updates.vendor.example/~appdev/" & "*")
        Dim New_Updater_FilePathName As String = "updates/apr_en.info*"
        Dim New_AutoplayRepair_FilePathName As String = "updates/apr/*"

        '#######################################
        '#############   UPDATER   #############
        '#######################################
        Dim ParentDir As String = (Application.StartupPath & "\" & "*")
        Dim App_Name As String = "Autoplay Repair" & "*"
        Dim UpdatesSubDir As String = Application.StartupPath & "\" & "Updates\" & "*"
        Dim Exe_FileName As String = Application.ExecutablePath & "*"
        Dim Version As String = Application.ProductVersion & "*"
        ' No process id is passed to the updater, so this slot always carries "0*".
        Dim Needed_KillProcess_ID As String = CStr(0) & "*"
        Dim SilentUpdate_ As String = SilentUpdate & "*"
        Dim WinStyle As AppWinStyle = AppWinStyle.NormalFocus
        Dim UpdaterExePath As String = Application.StartupPath & "\Updater.exe"

        If SilentUpdate = 1 Then WinStyle = AppWinStyle.NormalNoFocus

        '##############################################################################################
        'Paths muessen mit "*" durch Updater.exe getrennt werden Der Weget der durch gefuehrt werden
        ' soll, muss immer als erstes stehen. Alle Angehangen Parameter sind optiona.
        'Beispiel:
        ' Shell("D:\Application\Updater\Updater.exe", "*", Parameter1*, Parameter2*, ..Parameter_later)
        'jeder Parameter wird dann wie folgt ausgelesen ( in diesem Beispiel ) : 
        'Command(1) = D:\Application\Updater\Updater.exe 
        'Command(2) = Parameter1
        'Command(3) = Parameter2
        '##############################################################################################

        If System.IO.File.Exists(UpdaterExePath) = True Then

            ' Each piece already ends in "*", so plain concatenation yields path " *" then
            ' url*info*dir*startup*name*updates*exe*version*0*silent*. Following the format
            ' described above, the " *" after the path separates it from the first parameter.
            PID_Updater = Shell(UpdaterExePath & " *" & New_AppInfoFile_URL & New_Updater_FilePathName & New_AutoplayRepair_FilePathName & ParentDir & App_Name & UpdatesSubDir & Exe_FileName & Version & Needed_KillProcess_ID & SilentUpdate_, WinStyle)

        End If

    End Sub

    ''' <summary>
    ''' Turns a command line into a program path. Quotes are removed first. A bare name is looked up
    ''' in the System folder and then in its parent. Otherwise the words are joined one at a time
    ''' until a file exists. If nothing matches, an existing directory gets a trailing "\" and any
    ''' other string comes back unquoted but otherwise unchanged. With ReturnArguments, what follows
    ''' the program path found is returned instead, and "" when none was found.
    ''' </summary>
    Public Function getappstring(ByVal commandstring As String, Optional ByVal ReturnArguments As Boolean = False) As String
        Dim arInfo() As String
        Dim found As Boolean = False

        'drive&file name extract
        commandstring = commandstring.Replace(Chr(34), "")

        'get filename path if necessary

        If InStr(commandstring, "\") < 1 Then
            ' Reached only when the string contains no backslash, such as a bare "rundll32.exe
            ' shell32.dll,X". The System32 folder is checked first, then its parent.
            Dim arpath(1) As String

            arpath(0) = System.Environment.GetEnvironmentVariable("SystemRoot") & "\System32"
            arpath(1) = System.IO.Directory.GetParent(arpath(0)).FullName()
            Dim c As String = commandstring

            ' Split always returns at least one element, so c becomes the first space-separated
            ' word. In the example above, c is "rundll32.exe" and the arguments returned are
            ' "shell32.dll,X".
            If commandstring.Split(Chr(32)).Length > 0 Then
                c = commandstring.Split(Chr(32)).GetValue(0)
            End If

            For Each path As String In arpath
                If System.IO.File.Exists(path & ("\") & c) Then
                    If ReturnArguments Then Return commandstring.Substring(c.Length).Trim()
                    Return path & ("\") & c
                End If
            Next
        End If


        ' Joins 1, 2, 3... words until a file exists, so the shortest existing prefix wins. For
        ' "C:\Program Files\App\app.exe -x", "C:\Program" fails and "C:\Program Files\App\app.exe"
        ' matches, leaving "-x" as the arguments.
        arInfo = commandstring.Split(Chr(32))
        If arInfo.Length > 0 Then
            Dim apppath As String
            For i As Integer = 0 To arInfo.Length - 1
                apppath = String.Join(Chr(32), arInfo, 0, i + 1)
                If System.IO.File.Exists(apppath) Then
                    If ReturnArguments Then Return commandstring.Substring(apppath.Length).Trim()
                    Return apppath
                End If
            Next
        End If

        If System.IO.Directory.Exists(commandstring) Then
            If commandstring.EndsWith("\") Then

            Else
                commandstring = commandstring & ("\")
            End If
        End If

        If ReturnArguments Then Return ""
        Return commandstring
    End Function

    ''' <summary>
    ''' Takes the part of the installed UI culture name before the first "-". For example, "de-DE"
    ''' gives "de". An empty culture name gives "", and an exception falls back to "en".
    ''' </summary>
    Public Function GetMajorCultureID() As String
        Dim lang As String
        Try
            Dim split As String() = System.Globalization.CultureInfo.InstalledUICulture.Name.Split(Chr(45))
            lang = split.GetValue(0).ToString
        Catch ex As Exception
            lang = "en"
        End Try
        Return lang
    End Function


#Region "Graphics"


    ''' <summary>
    ''' The fonts are created once and shared by every paint call. headerfont uses
    ''' GraphicsUnit.World, so its size follows the Graphics units rather than points.
    ''' </summary>
    Private headerfont As New System.Drawing.Font("Tahoma", 11, FontStyle.Bold, GraphicsUnit.World)
    Private FontAboutHeadLine As New System.Drawing.Font("Tahoma", 18, FontStyle.Regular, GraphicsUnit.Point)
    Private FontAboutRegular As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular, GraphicsUnit.Point)
    Private FontAboutBold As New System.Drawing.Font("Tahoma", 8, FontStyle.Bold, GraphicsUnit.Point)

    ''' <summary>
    ''' Expands the localized template: "/n" becomes CR LF and "%s" becomes the exception message.
    ''' </summary>
    Public Sub ShowErrorMsg(ByVal ex As Exception)
        MsgBox(modLang.Msg_ErrorOccurred.Replace("/n", Chr(13) & Chr(10)).Replace("%s", ex.Message), MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Opens URL with the shell's default handler. Failures are shown as an information box instead
    ''' of being thrown.
    ''' </summary>
    Public Sub GotoURL(ByVal URL As String)
        Try
            Process.Start(URL)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the default mail client with the address and an empty subject. Errors are reported the
    ''' same way as in GotoURL.
    ''' </summary>
    Public Sub WriteEmail(ByVal adress As String)
        Try
            Process.Start("mailto:" & adress & "?Subject=")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The subject carries the product version so feedback can be matched to a build.
    ''' </summary>
    Public Sub Help_WriteFeedback()
        Dim str As String = "Feedback Autoplay Repair " & Application.ProductVersion
        Try
            Process.Start("mailto:" & EMAIL & "?Subject=" & str)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Stacks the text blocks from a 20-pixel margin. The app name is at y 44 to 72, the version
    ''' string at 88 to 104, the build date at 104 to 120, and the author line at 132 to 172. The
    ''' about text starts at 276 - 76 - 20 = 180 and is 120 high. The rounded frame runs from y 28
    ''' with height 276, so it ends at 304 and encloses all blocks.
    ''' </summary>
    Public Sub DrawPanelAbout(ByVal frm As Control, ByVal g As Graphics)
        'height has to be 276
        Dim ClientWidth As Integer = frm.ClientRectangle.Width
        Dim ClientHeight As Integer = frm.ClientRectangle.Height
        Dim margin As Integer = 20
        Dim readmore_Height As Integer = 276

        Dim AppName As New RectangleF(margin, margin + 24, ClientWidth - 2 * margin, 28)

        Dim YearBuild As New RectangleF(margin, AppName.Bottom + 16, ClientWidth - 2 * margin, 16)
        Dim VersionRect As New RectangleF(margin, YearBuild.Bottom, ClientWidth - 2 * margin, 16)
        Dim RectAboutBy As New RectangleF(margin, VersionRect.Bottom + 12, ClientWidth - 2 * margin, 40)

        Dim TextArea As New RectangleF(margin, readmore_Height - 76 - margin, ClientWidth - 2 * margin, 120)

        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center 'Drawing by = bigger, but no trimming
        Dim AppName_ As String = "Autoplay Repair"
        Dim AboutBy As String = modLang.AboutBy.Replace("%s", "Jordan Sample")
        Dim Version_ As String = "Version " & Left(Application.ProductVersion, 5)
        ' The build date is the executable's last write time, formatted like "Jan 05, 2010" style
        ' month-day-year text.
        Dim BuildDate As String = modLang.AboutCompiled.Replace("%s", Strings.Format(File.GetLastWriteTime(Application.ExecutablePath), "MMM dd, yyyy"))
        Dim AboutText As String = modLang.AboutText

        g.DrawString(AppName_, FontAboutHeadLine, New SolidBrush(Color.FromArgb(50, 50, 50)), AppName, format)
        g.DrawString(Version_, FontAboutBold, New SolidBrush(Color.FromArgb(110, 110, 110)), YearBuild, format)
        g.DrawString(BuildDate, FontAboutRegular, New SolidBrush(Color.FromArgb(150, 150, 150)), VersionRect, format)

        g.DrawString(AboutBy, FontAboutBold, New SolidBrush(Color.FromArgb(100, 100, 100)), RectAboutBy, format)
        g.DrawString(AboutText, FontAboutRegular, New SolidBrush(Color.FromArgb(50, 50, 50)), TextArea, format)

        DrawRoundRect(g, New Pen(Color.LightGray), 10, 28, ClientWidth - 20, readmore_Height, 8)
        format.Dispose()
    End Sub

    ''' <summary>
    ''' Traces the outline clockwise: top edge, top-right arc from 270 degrees, right edge,
    ''' bottom-right arc from 0, bottom edge, bottom-left arc from 90, left edge, and top-left arc
    ''' from 180. Each corner arc sits in a 2*radius square. GraphicsPath joins consecutive segments
    ''' with straight lines, and CloseFigure closes the last gap back to the start.
    ''' </summary>
    Public Sub DrawRoundRect(ByVal g As Graphics, ByVal p As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal radius As Single)
        Dim gp As GraphicsPath = New GraphicsPath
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
    ''' Fills the control with a horizontal gradient. SetSigmaBellShape(0.5, 1) puts white at the
    ''' centre and fades back to light blue at both edges. The text comes from frm.Tag. A Tag of
    ''' Nothing compares equal to "", so no text is drawn in that case. The text is centred
    ''' vertically, and a grey line is drawn on the last pixel row.
    ''' </summary>
    Public Sub DrawPanelGardient(ByVal frm As Control, ByVal g As Graphics) '
        Dim ClientWidth As Integer = frm.ClientRectangle.Width
        Dim ClientHeight As Integer = frm.ClientRectangle.Height
        Dim rectBackground As New Rectangle(0, 0, ClientWidth, ClientHeight)
        Dim color1, color2 As Color
        color1 = Color.FromArgb(201, 216, 245)
        color2 = Color.White
        Dim startX As Integer = 10
        Dim mystring As String = frm.Tag
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center 'Drawing by = bigger, but no trimming
        Dim TextArea As New RectangleF(0, frm.Height / 2 - frm.Font.Height / 2, ClientWidth, frm.Font.Height)

        Dim linearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(rectBackground, color1, color2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
        linearBrush.SetSigmaBellShape(0.5, 1)
        g.FillRectangle(linearBrush, rectBackground)

        If mystring <> "" Then
            g.DrawString(mystring, headerfont, New SolidBrush(Color.FromArgb(64, 64, 64)), TextArea, format)
        End If

        g.DrawLine(Pens.LightGray, 0, ClientHeight - 1, ClientWidth, ClientHeight - 1)
        linearBrush.Dispose()
        format.Dispose()
    End Sub
    ''' <summary>
    ''' Uses Width - 1 and Height - 1 because a drawn rectangle covers one extra pixel. This keeps
    ''' the right and bottom edges of the white outline inside the client area.
    ''' </summary>
    Public Sub DrawPanelRectangle(ByVal frm As Control, ByVal g As Graphics)
        Dim ClientWidth As Integer = frm.ClientRectangle.Width
        Dim ClientHeight As Integer = frm.ClientRectangle.Height
        Dim rect As New Rectangle(0, 0, frm.ClientRectangle.Width - 1, frm.ClientRectangle.Height - 1)
        Dim rectpath As New Drawing2D.GraphicsPath
        rectpath.AddRectangle(rect)

        g.DrawPath(Pens.White, rectpath)

        rectpath.Dispose()
    End Sub
    ''' <summary>
    ''' The four 10 by 10 arcs form a rounded shape filled with a blue gradient. The bottom arcs
    ''' start at y = ClientHeight, below the client area, so only the top corners show as rounded.
    ''' An icon is drawn at x 10, centred vertically, and shifts the text 20 pixels right. For
    ''' example, a height of 24 with a 16-pixel icon places the icon at y 4.
    ''' </summary>
    Public Sub DrawPanelFrame(ByVal frm As Control, ByVal g As Graphics, ByVal Text As String, Optional ByVal Icon As Icon = Nothing) '
        Dim ClientWidth As Integer = frm.ClientRectangle.Width
        Dim ClientHeight As Integer = frm.ClientRectangle.Height
        Dim rectBackground As New Rectangle(0, 0, frm.ClientRectangle.Width, frm.ClientRectangle.Height)
        Dim color1, color2 As Color
        color1 = Color.FromArgb(125, 163, 235)
        color2 = Color.FromArgb(187, 210, 255)
        Dim startX As Integer = 10
        Dim linearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(rectBackground, color1, color2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
        Dim Arc As New Drawing2D.GraphicsPath
        Arc.AddArc(-1, 0, 10, 10, 185, 80)
        Arc.AddArc(ClientWidth - 10, 0, 10, 10, 270, 90)
        Arc.AddArc(ClientWidth - 10, ClientHeight, 10, 10, 0, 90)
        Arc.AddArc(-1, ClientHeight, 10, 10, 95, 90)
        g.FillPath(linearBrush, Arc)

        If Icon IsNot Nothing Then
            g.DrawIcon(Icon, startX, ClientHeight / 2 - Icon.Height / 2)
            startX += 20
        End If

        g.DrawString(Text, headerfont, New SolidBrush(Color.FromArgb(50, 50, 50)), startX, ClientHeight / 2 - frm.Font.Height / 2)

        Arc.Dispose()
        linearBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Diagonal white to pale blue fill over the client area, with Text drawn at (10, 10) in the
    ''' control's own font.
    ''' </summary>
    Public Sub DrawPanelBackground(ByVal frm As Control, ByVal g As Graphics, ByVal Text As String)
        Dim ClientWidth As Integer = frm.ClientRectangle.Width
        Dim ClientHeight As Integer = frm.ClientRectangle.Height
        Dim rectBackground As New Rectangle(0, 0, frm.ClientRectangle.Width, frm.ClientRectangle.Height)

        Dim color1 As Color = Color.White
        Dim color2 As Color = Color.FromArgb(234, 238, 255)

        Dim linearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(rectBackground, color1, color2, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
        g.FillRectangle(linearBrush, frm.ClientRectangle)

        g.DrawString(Text, frm.Font, New SolidBrush(Color.FromArgb(64, 64, 64)), 10, 10)
        linearBrush.Dispose()
    End Sub

    ''' <summary>
    ''' ClientWidth is fixed at 200 regardless of the control's width. The vertical blue gradient
    ''' fills the whole client area. A white rounded panel spans x 10 to 189. An inner path inset
    ''' one more pixel is then filled with a bell-shaped gradient peaking at 30% of the width, so a
    ''' 1-pixel white border stays visible. adj shifts only the bottom corners and is 0 here.
    ''' </summary>
    Public Sub DrawVisualFrame(ByVal frm As Control, ByVal g As Graphics)

        Dim ClientWidth As Integer = 200
        Dim ClientHeight As Integer = frm.ClientRectangle.Height
        Dim rectBackground As New Rectangle(0, 0, ClientWidth, ClientHeight)

        Dim color1 As Color = Color.FromArgb(98, 168, 232)
        Dim color2 As Color = Color.FromArgb(83, 115, 191)

        Dim adj As Integer = 0

        Dim linearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(rectBackground, color1, color2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

        g.FillRectangle(linearBrush, frm.ClientRectangle)

        Dim brush As New SolidBrush(Color.White)
        Dim Arc As New Drawing2D.GraphicsPath
        Arc.AddArc(10, 10, 10, 10, 185, 80)
        Arc.AddArc(ClientWidth - 21, 10, 10, 10, 270, 90)
        Arc.AddArc(ClientWidth - 21, ClientHeight - 20 - adj, 10, 10, 0, 90)
        Arc.AddArc(10, ClientHeight - 20 - adj, 10, 10, 95, 90)
        g.FillPath(brush, Arc)

        color1 = Color.FromArgb(205, 215, 255)
        color2 = Color.FromArgb(247, 247, 255)
        rectBackground = New Rectangle(0, 0, ClientWidth - 20, ClientHeight - 20)
        Dim linearBrush2 As New System.Drawing.Drawing2D.LinearGradientBrush(rectBackground, color1, color2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
        linearBrush2.SetSigmaBellShape(0.3, 1)

        Dim Arc2 As New Drawing2D.GraphicsPath
        Arc2.AddArc(11, 11, 10, 10, 185, 80)
        Arc2.AddArc(ClientWidth - 22, 11, 10, 10, 270, 90)
        Arc2.AddArc(ClientWidth - 22, ClientHeight - 21 - adj, 10, 10, 0, 90)
        Arc2.AddArc(11, ClientHeight - 21 - adj, 8, 10, 95, 90)

        g.FillPath(linearBrush2, Arc2)

        Arc2.Dispose()
        Arc.Dispose()
        brush.Dispose()
        linearBrush.Dispose()
        linearBrush2.Dispose()
    End Sub

#End Region

End Module
