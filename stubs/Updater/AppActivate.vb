' Stand-in for Visual Basic's AppActivate, which throws under Mono: it can't find windows by their
' title. Compiled into the Updater, in its root namespace, so that the Updater's own call binds to it.
Module modAppActivate

    ''' <summary>
    ''' Activates the program's own open form whose text is Title; throws as AppActivate does when
    ''' there is none.
    ''' </summary>
    Public Sub AppActivate(ByVal Title As String)
        For Each frm As Form In Application.OpenForms
            If frm.Text = Title Then
                frm.Invoke(New MethodInvoker(AddressOf frm.Activate))
                Exit Sub
            End If
        Next
        Throw New ArgumentException("Process '" & Title & "' was not found.")
    End Sub

End Module
