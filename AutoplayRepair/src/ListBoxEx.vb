' Draws a list of two-line rows, each a ListBoxExItem with an optional icon, a main text and a
' grey subtext, in an owner-drawn ListBox with fixed 38-pixel rows. The constructor loads the
' embedded selection bitmap and two fonts once. OnDrawItem then paints each row, trims over-long
' main text with an ellipsis and records that on the item. The mouse-move handler reads that flag
' to show the full text as a tooltip, and clicking selects the row under the pointer.
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32

Public Class ListBoxEx
    Inherits ListBox 'Custom Listbox class.

    Public Sub New()
        ' Owner drawing with a fixed height makes OnDrawItem paint every row at ItemHeight, and 38
        ' matches the height at which the selection bitmap is drawn.
        DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        ItemHeight = 38
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)

        'Load embedded images.
        Dim OurAsm As Reflection.Assembly = Reflection.Assembly.LoadFrom(Application.ExecutablePath)
        Dim Resources As String() = OurAsm.GetManifestResourceNames()
        ' The font uses World units at size 11, and the bold variant is derived from it, so both
        ' fonts share family and size.
        fr = New Font("Tahoma", 11, FontStyle.Regular, GraphicsUnit.World)
        Try
            fb = New Font(fr, FontStyle.Bold)
        Catch ex As System.ArithmeticException
            fb = New Font(fr, FontStyle.Bold)
        End Try

        ' The bitmap must be embedded under exactly this name; if it is absent, IndexOf returns -1
        ' and the next line throws IndexOutOfRangeException.
        Dim idx As Integer = Array.IndexOf(Resources, "Autoplay_Repair.Select.png")
        Dim s As String = Resources(idx)
        Dim MyStream As IO.Stream = OurAsm.GetManifestResourceStream(s)

        b = Image.FromStream(MyStream)
    End Sub

    Dim b As Bitmap
    Dim tp As New ToolTip
    Dim fb As Font
    Dim fr As Font

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim brush_Main As Brush = New SolidBrush(SystemColors.MenuText)
        Dim brush_Sub As Brush = New SolidBrush(Color.Gray)

        Dim brush_controltext As Brush = brush_Main

        Dim f As Font = fr

        Dim g As Graphics = e.Graphics
        Dim x As Integer = e.Bounds.Left
        Dim y As Integer = e.Bounds.Top
        Dim itemText As String
        Dim Width As Integer = e.Bounds.Width
        Dim Height As Integer = e.Bounds.Height

        Dim LBWidth As Integer = Me.ClientRectangle.Width

        MyBase.OnDrawItem(e)

        If e.Index = -1 Then Exit Sub
        ' Items must hold ListBoxExItem objects, because anything else fails this conversion.
        Dim li As ListBoxExItem = Items(e.Index)
        itemText = li.Text
        ' A default item is drawn bold in its ItemColor, and its subtext brush is swapped too,
        ' though the subtext still uses the regular font.
        If li.DefaultItem Then
            brush_controltext = New SolidBrush(li.ItemColor)
            brush_Sub = brush_controltext
            f = fb
        End If
        ' Selection overrides the default styling: the bitmap is stretched across the full client
        ' width, and the text goes back to the main brush in bold.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            g.DrawImage(b, x, y, LBWidth, 38) 'Select.png
            f = fb
            brush_controltext = brush_Main
        Else
            g.FillRectangle(SystemBrushes.Window, e.Bounds)
        End If

        If Not li.Icon Is Nothing Then
            g.DrawIcon(li.Icon, x + 3, y + 3)
        End If

        Dim OriginalText As String = itemText
        ' The flag is reset on every draw so the tooltip in the mouse-move handler follows the
        ' latest measurement.
        li.TextStringTooLong = False
        ' Text is trimmed once it comes within 45 pixels of the client width. For example, a width
        ' of 300 gives a limit of 255, and the loop drops one trailing character at a time,
        ' appending "...", until the measured width is at most 255.
        If CInt(g.MeasureString(itemText, f).Width) >= LBWidth - 45 Then
            li.TextStringTooLong = True
            Dim counter As Integer
            For counter = itemText.Length To 0 Step -1
                OriginalText = itemText.Remove(counter, itemText.Length - counter) & "..."
                If CInt(g.MeasureString(OriginalText, f).Width) <= LBWidth - 45 Then
                    Exit For
                End If
            Next
            itemText = OriginalText
        End If

        If li.Text2 = "" Then 'Centre text vertically if there is no text2 to display.
            ' The vertical offset uses the control's Font height, not f; with a 38-pixel row and a
            ' Font.Height of 14, the text starts 12 pixels down. Text starts at x+42 to leave room
            ' for the icon drawn at x+3.
            g.DrawString(itemText, f, brush_controltext, New RectangleF(x + 42, y + Height / 2 - Font.Height / 2, Width - 42 - 2, Font.Height))
        Else 'Just draw Text & text2
            g.DrawString(itemText, f, brush_controltext, New RectangleF(x + 42, y + 6, Width - 42 - 2, Font.Height))
            ' The subtext is placed at y+6+Font.Height, just under the first line's box, and is
            ' always drawn in the regular font.
            g.DrawString(li.Text2, fr, brush_Sub, New RectangleF(x + 42, y + 7 + Font.Height - 1, Width - 42 - 2, Font.Height))
        End If
        brush_controltext.Dispose()
        brush_Main.Dispose()
        brush_Sub.Dispose()
    End Sub

    Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        MyBase.OnMeasureItem(e)
        e.ItemHeight = 17
        e.ItemWidth = Me.ClientRectangle.Width
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' IndexFromPoint gives -1 over empty space, and assigning that clears the selection.
        Me.SelectedIndex = Me.IndexFromPoint(e.X, e.Y)
    End Sub

    Private Sub ListBoxEx_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' This local shadows the control's SelectedIndex property and only identifies the hovered
        ' row.
        Dim SelectedIndex As Integer = Me.IndexFromPoint(e.X, e.Y)

        If SelectedIndex < 0 Then Exit Sub

        Dim li As ListBoxExItem = Me.Items(SelectedIndex)

        ' This relies on TextStringTooLong having been set by the last OnDrawItem for that row; a
        ' row that was never drawn keeps its initial False.
        If Not li.TextStringTooLong Then
            tp.RemoveAll()
        Else
            ' Set only when the row's text differs, so it is not reassigned on every mouse move.
            If tp.GetToolTip(Me) <> li.Text & vbNewLine & li.Text2 Then
                tp.SetToolTip(Me, li.Text & vbNewLine & li.Text2)
            End If
        End If

    End Sub

End Class

''' <summary>
''' Holds one row's display data, plus public handler strings and registry keys that ListBoxEx
''' itself does not read.
''' </summary>
Public Class ListBoxExItem
    ''' <summary>
    ''' Tag defaults to an empty string rather than Nothing, and text2 defaults to empty, which
    ''' makes OnDrawItem centre the main text.
    ''' </summary>
    Public Sub New(ByVal Text As String, Optional ByVal Tag As Object = "", _
                   Optional ByVal Image As Image = Nothing, _
                   Optional ByVal icon As Icon = Nothing, _
                   Optional ByVal text2 As String = "")
        Me.Icon = icon
        Me.Image = Image
        Me.Text = Text
        Me.Text2 = text2
        Me.Tag = Tag
    End Sub
    Dim ImageVal As Image
    Public Property Image() As Image
        Get
            Return ImageVal
        End Get
        Set(ByVal value As Image)
            ImageVal = value
        End Set
    End Property

    Dim IconVal As Icon
    Public Property Icon() As Icon
        Get
            Return IconVal
        End Get
        Set(ByVal value As Icon)
            IconVal = value
        End Set
    End Property

    Dim TagVal As Object
    Public Property Tag() As Object
        Get
            Return TagVal
        End Get
        Set(ByVal value As Object)
            TagVal = value
        End Set
    End Property

    Dim TextVal As String
    Public Property Text() As String
        Get
            Return TextVal
        End Get
        Set(ByVal value As String)
            TextVal = value
        End Set
    End Property

    Dim Text2Val As String
    Public Property Text2() As String
        Get
            Return Text2Val
        End Get
        Set(ByVal value As String)
            Text2Val = value
        End Set
    End Property

    Public ItemColor As Color = Color.DarkBlue
    Public DefaultItem As Boolean = False
    Public TextStringTooLong As Boolean = False

    Public sAction As String
    Public sProvider As String
    Public sIconFile As String
    Public sIconIndex As Integer

    Public UnUsed As Boolean = False

    Public EventHandlerName As String
    Public regkey_DefaultHandler As RegistryKey
    Public regkey_Handler As RegistryKey

End Class
