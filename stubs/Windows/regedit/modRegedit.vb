' Stand-in for Windows' regedit.exe, for Autoplay Repair under Mono on Linux. It works on Mono's
' registry, the store the program itself uses:
'   regedit /e <file> <key>   exports the key with its subkeys and values to a .reg file
'   regedit /s <file>         imports a .reg file without asking
'   regedit                   stands in for the Registry Editor window and says it opened
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Public Module modRegedit

    Function Main() As Integer
        Dim Args As String = Command().Replace("""", "").Trim()
        Try
            If Args.StartsWith("/e", StringComparison.OrdinalIgnoreCase) Then
                ' The file and the key are two arguments, each quoted when it holds spaces.
                Dim Argv As String() = Environment.GetCommandLineArgs()
                ExportKey(Argv(2), If(Argv.Length > 3, Argv(3), ""))
            ElseIf Args.StartsWith("/s", StringComparison.OrdinalIgnoreCase) Then
                ImportFile(Args.Substring(2).Trim())
            Else
                Console.WriteLine("Registry Editor opened.")
            End If
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("regedit: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Opens a key by its full name, such as "HKEY_LOCAL_MACHINE\SOFTWARE\Classes".
    ''' </summary>
    Function OpenKey(ByVal KeyPath As String, ByVal Create As Boolean) As RegistryKey
        Dim Hive As String = KeyPath.Split("\"c)(0)
        Dim SubKey As String = KeyPath.Substring(Hive.Length).Trim("\"c)
        Dim Root As RegistryKey
        Select Case Hive.ToUpper()
            Case "HKEY_LOCAL_MACHINE", "HKLM"
                Root = Registry.LocalMachine
            Case "HKEY_CURRENT_USER", "HKCU"
                Root = Registry.CurrentUser
            Case "HKEY_CLASSES_ROOT", "HKCR"
                Root = Registry.ClassesRoot
            Case "HKEY_USERS", "HKU"
                Root = Registry.Users
            Case Else
                Throw New ArgumentException("Invalid key name: " & KeyPath)
        End Select
        If SubKey = "" Then Return Root
        If Create Then Return Root.CreateSubKey(SubKey)
        Return Root.OpenSubKey(SubKey, True)
    End Function

    Sub ExportKey(ByVal FileName As String, ByVal KeyPath As String)
        Dim Key As RegistryKey = OpenKey(KeyPath, False)
        If Key Is Nothing Then Throw New ArgumentException("Cannot export " & KeyPath & ": the key does not exist.")
        Dim Text As New StringBuilder("Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf)
        WriteKey(Text, Key)
        File.WriteAllText(FileName, Text.ToString(), Encoding.Unicode)
    End Sub

    Sub WriteKey(ByVal Text As StringBuilder, ByVal Key As RegistryKey)
        Text.Append("[" & Key.Name & "]" & vbCrLf)
        For Each Name As String In Key.GetValueNames()
            Text.Append(If(Name = "", "@", Quote(Name)) & "=" & FormatValue(Key, Name) & vbCrLf)
        Next
        Text.Append(vbCrLf)
        For Each SubKeyName As String In Key.GetSubKeyNames()
            WriteKey(Text, Key.OpenSubKey(SubKeyName))
        Next
    End Sub

    Function FormatValue(ByVal Key As RegistryKey, ByVal Name As String) As String
        Dim Value As Object = Key.GetValue(Name, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
        Select Case Key.GetValueKind(Name)
            Case RegistryValueKind.String
                Return Quote(CStr(Value))
            Case RegistryValueKind.DWord
                Return "dword:" & CInt(Value).ToString("x8")
            Case RegistryValueKind.QWord
                Return "hex(b):" & HexBytes(BitConverter.GetBytes(CLng(Value)))
            Case RegistryValueKind.ExpandString
                Return "hex(2):" & HexBytes(Encoding.Unicode.GetBytes(CStr(Value) & vbNullChar))
            Case RegistryValueKind.MultiString
                Return "hex(7):" & HexBytes(Encoding.Unicode.GetBytes(String.Join(vbNullChar, CType(Value, String())) & vbNullChar & vbNullChar))
            Case Else
                Return "hex:" & HexBytes(CType(Value, Byte()))
        End Select
    End Function

    Function Quote(ByVal Text As String) As String
        Return """" & Text.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Function HexBytes(ByVal Bytes As Byte()) As String
        Return BitConverter.ToString(Bytes).Replace("-", ",").ToLower()
    End Function

    ''' <summary>
    ''' Imports every section of the file. Header lines may stand anywhere, since the program's
    ''' merged backups join several exported files; "[-key]" deletes a key and "name"=- a value.
    ''' </summary>
    Sub ImportFile(ByVal FileName As String)
        Dim Key As RegistryKey = Nothing
        Dim Pending As String = ""
        For Each Line As String In File.ReadAllLines(FileName)
            ' Hex data may run over several lines, each but the last ending in "\".
            Line = Pending & Line.Trim()
            Pending = ""
            If Line.EndsWith("\") Then
                Pending = Line.Substring(0, Line.Length - 1)
            ElseIf Line.StartsWith("[-") AndAlso Line.EndsWith("]") Then
                DeleteKey(Line.Substring(2, Line.Length - 3))
                Key = Nothing
            ElseIf Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                ' Each key is written to the store before the next, as regedit writes through.
                If Key IsNot Nothing Then Key.Flush()
                Key = OpenKey(Line.Substring(1, Line.Length - 2), True)
            ElseIf Key IsNot Nothing AndAlso (Line.StartsWith("""") OrElse Line.StartsWith("@")) Then
                SetValue(Key, Line)
            End If
        Next
        If Key IsNot Nothing Then Key.Flush()
    End Sub

    Sub DeleteKey(ByVal KeyPath As String)
        Dim Parent As RegistryKey = OpenKey(KeyPath.Substring(0, KeyPath.LastIndexOf("\"c)), False)
        Dim Name As String = KeyPath.Substring(KeyPath.LastIndexOf("\"c) + 1)
        If Parent IsNot Nothing AndAlso Parent.OpenSubKey(Name) IsNot Nothing Then Parent.DeleteSubKeyTree(Name)
    End Sub

    Sub SetValue(ByVal Key As RegistryKey, ByVal Line As String)
        Dim Name As String = ""
        Dim i As Integer = 1
        If Line.StartsWith("""") Then
            Name = Unquote(Line, i)
        End If
        Dim Data As String = Line.Substring(Line.IndexOf("="c, i) + 1).Trim()

        If Data = "-" Then
            Key.DeleteValue(Name, False)
        ElseIf Data.StartsWith("""") Then
            Key.SetValue(Name, Unquote(Data, 1), RegistryValueKind.String)
        ElseIf Data.StartsWith("dword:", StringComparison.OrdinalIgnoreCase) Then
            Key.SetValue(Name, Convert.ToInt32(Data.Substring(6), 16), RegistryValueKind.DWord)
        Else
            ' hex: is binary data, hex(2): expandable text, hex(7): several texts and hex(b): a
            ' QWORD, each written as its bytes.
            Dim Colon As Integer = Data.IndexOf(":"c)
            Dim Bytes As New List(Of Byte)
            For Each Part As String In Data.Substring(Colon + 1).Split(","c)
                If Part.Trim() <> "" Then Bytes.Add(Convert.ToByte(Part.Trim(), 16))
            Next
            Select Case Data.Substring(0, Colon).ToLower()
                Case "hex(2)"
                    Key.SetValue(Name, Encoding.Unicode.GetString(Bytes.ToArray()).TrimEnd(ControlChars.NullChar), RegistryValueKind.ExpandString)
                Case "hex(7)"
                    Key.SetValue(Name, Encoding.Unicode.GetString(Bytes.ToArray()).TrimEnd(ControlChars.NullChar).Split(ControlChars.NullChar), RegistryValueKind.MultiString)
                Case "hex(b)"
                    Key.SetValue(Name, BitConverter.ToInt64(Bytes.ToArray(), 0), RegistryValueKind.QWord)
                Case Else
                    Key.SetValue(Name, Bytes.ToArray(), RegistryValueKind.Binary)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads the quoted text that starts after position Start - 1, where \\ stands for \ and \"
    ''' for ", and leaves Start after the closing quote.
    ''' </summary>
    Function Unquote(ByVal Text As String, ByRef Start As Integer) As String
        Dim Result As New StringBuilder
        Do While Start < Text.Length AndAlso Text(Start) <> """"c
            If Text(Start) = "\"c Then Start += 1
            Result.Append(Text(Start))
            Start += 1
        Loop
        Start += 1
        Return Result.ToString()
    End Function

End Module
