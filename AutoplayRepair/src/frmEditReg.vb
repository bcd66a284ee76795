Imports Microsoft.Win32

''' <summary>
''' Edits one autorun entry: its name and its value, in the key the entry is stored in.
''' </summary>
Public Class frmEditReg
    Dim regkey As RegistryKey
    Dim OldName As String
    Dim NewName As String

    Public Sub New(ByVal key As RegistryKey, ByVal name As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        regkey = key
        OldName = name
        NewName = name
    End Sub

    ''' <summary>
    ''' The name the entry has after the dialog; the old name when it was cancelled.
    ''' </summary>
    Public ReadOnly Property GetNewName() As String
        Get
            Return NewName
        End Get
    End Property

    Public Sub SetLabels()
        Me.Text = modLang.frmRegEdit_Title
        Me.Label1.Text = modLang.frmRegEdit_Name
        Me.Label2.Text = modLang.frmRegEdit_Value
        Me.cmdApply.Text = modLang.sOK
        Me.cmdCancel.Text = modLang.sCancel
    End Sub

    Private Sub frmEditReg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetLabels()
        ' The value is shown as stored, so %variables% are not expanded into the box.
        TextBox1.Text = OldName
        TextBox2.Text = CStr(regkey.GetValue(OldName, "", RegistryValueOptions.DoNotExpandEnvironmentNames))
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            ' The value keeps its kind. It is written under the new name before the old name is
            ' deleted, so a failed write never loses the entry.
            Dim kind As RegistryValueKind = regkey.GetValueKind(OldName)
            regkey.SetValue(TextBox1.Text, TextBox2.Text, kind)
            If TextBox1.Text <> OldName Then regkey.DeleteValue(OldName, False)
            NewName = TextBox1.Text
        Catch ex As Exception
            ShowErrorMsg(ex)
        End Try
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
