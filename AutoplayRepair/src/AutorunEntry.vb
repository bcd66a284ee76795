' Wraps one open registry key that holds autorun values, and switches entries off by moving a
' value into a child subkey named by DEACTIVATED_ENTRIES and on again by moving it back. Callers
' list names through GetAllValueNames, pick the key with GetRegistryKeyFromName or IsActivated,
' and toggle with DeactivateEntry and ActivateEntry. Several read-only properties call
' CreateDeactivatedRegistryKey first, so merely reading can create the subkey or delete values.
' Each member reopens the subkey instead of caching it, so the wrapped key is the only state held.
Imports Microsoft.Win32

Public Class AutorunEntry
    Private Const DEACTIVATED_ENTRIES As String = "APR_DEACTIVATED"

    ''' <summary>
    ''' Must be opened with write access, because subkey creation and value deletion go through it.
    ''' </summary>
    Private m_regkey As RegistryKey

    Public Sub New(ByVal regkey As RegistryKey)
        m_regkey = regkey
    End Sub

    Public ReadOnly Property GetEntryName() As String
        Get
            ' Keeps only the text after the last backslash, so a key ending in "...\Run" gives
            ' "Run".
            Return System.IO.Path.GetFileName(m_regkey.Name)
        End Get
    End Property

    Public ReadOnly Property GetEntryFullName() As String
        Get
            ' For example "HKEY_CURRENT_USER\Software\X" becomes "HKCU\Software\X".
            Return m_regkey.Name.Replace("HKEY_LOCAL_MACHINE", "HKLM").Replace("HKEY_CURRENT_USER", "HKCU")
        End Get
    End Property

    Public ReadOnly Property GetValueNames() As Array
        Get
            Return m_regkey.GetValueNames
        End Get
    End Property

    Default Public ReadOnly Property GetValue(ByVal name As String) As String
        Get
            ' A missing value name yields "" instead of Nothing.
            Return m_regkey.GetValue(name, "")
        End Get
    End Property

    Public ReadOnly Property GetRegistryKey() As RegistryKey
        Get
            Return m_regkey
        End Get
    End Property

    Public ReadOnly Property GetRegistryKeyFromName(ByVal name As String) As RegistryKey
        Get
            ' A name found in neither place still returns the subkey, which is created first if
            ' needed.
            If Me.IsActivated(name) = True Then
                Return m_regkey
            Else
                Me.CreateDeactivatedRegistryKey()
                Return m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True)
            End If
        End Get
    End Property

    Public ReadOnly Property GetRegistryKeyDeactivated() As RegistryKey
        Get
            Me.CreateDeactivatedRegistryKey()
            Return m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True)
        End Get
    End Property


    Public ReadOnly Property GetDeactivatedValueNames() As Array
        Get
            '---Deletes dublettes---
            Me.CreateDeactivatedRegistryKey()
            ' A name present both active and deactivated keeps its active copy: with active {A,B}
            ' and deactivated {B,C}, B is deleted from the subkey and {C} is returned.
            Dim aNames As Array = Me.GetValueNames
            Dim pNames As Array = m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True).GetValueNames()
            For Each str As String In pNames
                If Array.IndexOf(aNames, str) >= 0 Then
                    Me.GetRegistryKeyDeactivated.DeleteValue(str)
                End If
            Next str
            ' The subkey was created above, so the empty-array branch is only a fallback.
            If m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True) IsNot Nothing Then
                Return m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True).GetValueNames
            Else
                Return Array.CreateInstance(GetType(String), 0)
            End If
        End Get
    End Property

    Public ReadOnly Property GetDeactivatedValue(ByVal name As String) As String
        Get
            ' Unlike most members here, this one does not create the subkey when it is absent.
            If m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True) IsNot Nothing Then
                'key exists
                Return m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True).GetValue(name, "")
            Else
                'key doesn't exist
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property GetAllValueNames() As Array
        Get
            Dim a1() As String = Me.GetValueNames
            Dim a2() As String = Me.GetDeactivatedValueNames
            ' The duplicates were already removed, so each name appears once: {A,B} and {C} merge
            ' and sort to {A,B,C}.
            Dim aResult() As String = Array.CreateInstance(GetType(String), a1.Length + a2.Length)
            If a1.Length > 0 Then
                Array.Copy(a1, 0, aResult, 0, a1.Length)
            End If
            If a2.Length > 0 Then
                Array.Copy(a2, 0, aResult, a1.Length, a2.Length)
            End If
            Array.Sort(aResult)
            Return aResult
        End Get
    End Property

    Public Function DeactivateEntry(ByVal name As String) As Boolean
        Try
            Me.CreateDeactivatedRegistryKey()
            ' The value is copied as stored: %variables% unexpanded, texts and bytes as they are.
            Dim value As Object = m_regkey.GetValue(name, "", RegistryValueOptions.DoNotExpandEnvironmentNames)
            ' Throws when the name does not exist, which ends in the error message and a False
            ' result.
            Dim type As RegistryValueKind = m_regkey.GetValueKind(name)
            m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True).SetValue(name, value, type)
            m_regkey.DeleteValue(name)
            Return True
        Catch ex As Exception
            ShowErrorMsg(ex)
            Return False
        End Try
    End Function

    Public Function ActivateEntry(ByVal name As String) As Boolean
        Try
            ' No subkey means nothing was ever deactivated, so this returns False without showing
            ' an error.
            If m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True) Is Nothing Then
                'key doesn't exist
                Return False
            Else
                'key exists
                Dim value As Object = m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True).GetValue(name, "", RegistryValueOptions.DoNotExpandEnvironmentNames)
                Dim type As RegistryValueKind = m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True).GetValueKind(name)
                ' Any active value with the same name is overwritten by the restored one.
                m_regkey.SetValue(name, value, type)
                m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True).DeleteValue(name)
                Return True
            End If
        Catch ex As Exception
            ShowErrorMsg(ex)
            Return False
        End Try
    End Function

    Public Sub SetIconIndex(ByVal name As String, ByRef il As ImageList, ByRef child As System.Windows.Forms.TreeNode)
        '---Gets correct regkey---
        Me.CreateDeactivatedRegistryKey()
        Dim key As RegistryKey
        If Me.IsActivated(name) = True Then
            key = m_regkey
        Else
            key = m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True)
        End If
        '---Get autorun's commandline---
        Dim strValue As String = getappstring(key.GetValue(name, ""), False)
        '---Loads Icon---
        If IO.Directory.Exists(strValue) = True Then
            ' Image index 4 marks an entry that points at a folder.
            child.ImageIndex = 4
            child.SelectedImageIndex = child.ImageIndex
        ElseIf IO.File.Exists(strValue) = True Then
            Dim tmp As Icon = GetDefaultIcon(strValue, IconSize.Small)
            If tmp IsNot Nothing Then
                ' Every call that finds a file icon appends a new image, and the node takes that
                ' image's index.
                il.Images.Add(tmp)
                child.ImageIndex = il.Images.Count - 1
                child.SelectedImageIndex = child.ImageIndex
            Else
                ' Index 0 is used when no icon could be loaded or the path does not exist.
                child.ImageIndex = 0
                child.SelectedImageIndex = 0
            End If
        Else
            child.ImageIndex = 0
            child.SelectedImageIndex = 0
        End If
    End Sub

    Private Sub CreateDeactivatedRegistryKey()
        If m_regkey.OpenSubKey(DEACTIVATED_ENTRIES, True) Is Nothing Then
            ' Creates the subkey with read-write access to its whole subtree.
            m_regkey.CreateSubKey(DEACTIVATED_ENTRIES, RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If
    End Sub

    Public Function IsActivated(ByVal name As String) As Boolean
        ' An entry counts as active only if its name is among the wrapped key's own values,
        ' compared as an exact, case-sensitive string.
        Return (Array.IndexOf(Me.GetValueNames, name) >= 0)
    End Function
End Class
