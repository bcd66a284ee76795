' Stores each setting as an Element node with Name and Value attributes, grouped under a per-key
' element beneath a Settings root, in the file whose path is held in the shared CurrXML. Every
' read and write reloads the whole file through LoadSettingsXML. That function first creates an
' empty settings file when CurrXML is the config path. GetXMLValLng briefly points CurrXML at the
' language file and then restores the config path, so other calls read and write the config file.
' Errors give the default value on read and are ignored on write.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.Xml

Module XML

    Public CurrXML As String = modConfig.ConfigXML

    Public Function LoadSettingsXML(ByVal XMLDoc As System.Xml.XmlDocument) As Boolean
        ' Only the config file is created on demand; a missing language file makes this return
        ' False.
        If CurrXML = modConfig.ConfigXML Then CreateNewXMLIfEmpty()

        If Not System.IO.File.Exists(CurrXML) Then Return False

        Try
            XMLDoc.XmlResolver = Nothing
            XMLDoc.Load(CurrXML)
            LoadSettingsXML = True
        Catch ex As Exception
            ShowErrorMsg(ex)
            ' After a parse error the empty path makes later loads fail File.Exists and return
            ' defaults, until GetXMLValLng restores the config path.
            CurrXML = ""
            LoadSettingsXML = False
        End Try
    End Function

    Public Sub CreateNewXMLIfEmpty(Optional ByVal DeleteSettingsXML As Boolean = False)
        Try
            'Create new config folder/xml file if it doesn't exist
            If DeleteSettingsXML Then System.IO.File.Delete(CurrXML)

            If Not System.IO.File.Exists(CurrXML) Then
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(CurrXML))

                ' Produces a standalone UTF-8 declaration followed by an empty Settings root.
                With New XmlTextWriter(CurrXML, System.Text.Encoding.UTF8)
                    .WriteStartDocument(True)

                    .WriteStartElement("Settings")
                    .WriteEndElement()

                    .WriteEndDocument()
                    .Close()
                End With
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    Public Function GetXMLValLng(ByVal Key As String, ByVal Name As String, ByVal DefaultValue As String) As String
        'Get value from Language xml file
        CurrXML = modLang.LanguageXML
        GetXMLValLng = GetXMLVal(Key, Name, DefaultValue)
        CurrXML = modConfig.ConfigXML
    End Function

    Public Function GetXMLVal(ByVal Key As String, ByVal Name As String, ByVal DefaultValue As String) As String
        Dim XMLDoc As New XmlDocument, Node As XmlNode, Val As String

        Try
            'Load XML
            If Not LoadSettingsXML(XMLDoc) Then Return DefaultValue

            'Get value of Element <Key Name="Name">
            Node = XMLDoc.SelectSingleNode("Settings/" & Key & "/Element[@Name='" & Name & "']")

            ' Key and Name go into the XPath unescaped, so a Name containing an apostrophe makes
            ' the query throw and the default is returned.
            If Node Is Nothing Then
                Val = DefaultValue
            Else
                ' An Element without a Value attribute throws here, which is caught and yields
                ' DefaultValue.
                Val = Node.Attributes("Value").Value
            End If

            ' Applies to defaults too, so "a/nb" comes back as "a", a line break, then "b".
            Return Val.Replace("/n", vbNewLine)
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function

    Public Sub SaveXMLVal(ByVal Key As String, ByVal Name As String, ByVal Value As String)
        Dim XMLDoc As New XmlDocument, Node, NewNode As XmlNode, KeyNode As XmlElement

        Try
            'Load XML
            If Not LoadSettingsXML(XMLDoc) Then Exit Sub

            'Check if key exists. If not create one.
            Node = XMLDoc.SelectSingleNode("Settings/" & Key)
            ' Appending the key under the root lets DocumentElement(Key) below find it by name.
            If Node Is Nothing Then XMLDoc.DocumentElement.AppendChild(XMLDoc.CreateElement(Key))

            NewNode = XMLDoc.SelectSingleNode("Settings/" & Key & "/Element[@Name='" & Name & "']")

            If NewNode Is Nothing Then
                'Create key element <Key Name="Name" Value="Value" />
                KeyNode = XMLDoc.CreateElement("Element")
                KeyNode.SetAttribute("Name", Name)
                KeyNode.SetAttribute("Value", Value)

                NewNode = XMLDoc.DocumentElement(Key)
                NewNode.AppendChild(KeyNode)
            Else
                'Modify element value. <Key Name="Name" Value="Value" />
                NewNode.Attributes("Name").Value = Name
                ' A matching element is updated in place, so no duplicate Name entries are added.
                NewNode.Attributes("Value").Value = Value
            End If

            'Save XML
            XMLDoc.Save(CurrXML)
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub


End Module
