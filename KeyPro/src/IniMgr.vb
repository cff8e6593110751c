' Stores string values in an XML file laid out like an INI file: a root element holds "section"
' elements, each named by a "name" attribute and holding "key" elements whose text is the value.
' The constructor makes sure the file exists and loads it once into moXmlDoc, which every method
' then reads and changes. Reads come from that in-memory copy, so edits made to the file by
' anything else after construction are not seen. SetKeyValue, DeleteSection and DeleteKey save the
' whole document to msFileName as soon as they change it. Element names and name attributes are
' matched without regard to case through UCase.
Imports System
Imports System.IO
Imports System.Xml


public class IniMgr

#Region " Declarations "

   Private moXmlDoc As New XmlDocument
   Private msFileName As String
#End Region

#Region " Instantialization "
   ''' <summary>
   ''' Load needs an existing file, so a missing one is first written as a document with an empty
   ''' "ini" root, which the methods below then fill.
   ''' </summary>
   Public Sub New(ByVal sFileName As String)
      Dim oWriter As XmlTextWriter

      msFileName = sFileName
      If Not File.Exists(msFileName) Then
         oWriter = New XmlTextWriter(msFileName, System.Text.Encoding.ASCII)
         With oWriter
            .Formatting = Formatting.Indented
            .WriteStartDocument()
            .WriteStartElement("ini")
            .WriteWhitespace("    ")
            .WriteEndElement()
            .WriteEndDocument()
            .Flush()
            .Close()
         End With
      End If      

      ' With no resolver, Load does not fetch external resources such as DTDs that the file refers
      ' to.
      moXmlDoc.XmlResolver = Nothing
      moXmlDoc.Load(msFileName)
      
   End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Returns sDefault when no key matches. A key that exists but has no text returns an empty
    ''' string, not the default. Example: asking for ("general", "PORT") matches section
    ''' name="General" with key name="port".
    ''' </summary>
    Public Function GetKeyValue(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
        Dim bFound As Boolean
        Dim oNode As XmlNode
        Dim oSection As XmlElement
        Dim oKeyNode As XmlNode
        Dim oKey As XmlElement
        Dim sValue As String

        sValue = sDefault

        Try
            For Each oNode In moXmlDoc.DocumentElement.ChildNodes
                ' Text, comment and whitespace nodes are skipped by the node type check, so only
                ' element children are compared.
                If oNode.NodeType = XmlNodeType.Element And UCase(oNode.Name) = "SECTION" Then
                    oSection = CType(oNode, XmlElement)
                    If UCase(oSection.GetAttribute("name")) = UCase(sSection) Then
                        For Each oKeyNode In oSection.ChildNodes
                            If oKeyNode.NodeType = XmlNodeType.Element And UCase(oKeyNode.Name) = "KEY" Then
                                oKey = CType(oKeyNode, XmlElement)
                                If UCase(oKey.GetAttribute("name")) = UCase(sKey) Then
                                    ' InnerText joins all text inside the key element, including
                                    ' text in any nested elements.
                                    sValue = oKey.InnerText
                                    bFound = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' The inner Exit For only leaves the key loop. If this section lacks the
                        ' key, the outer loop goes on, so a later section with the same name can
                        ' still supply it.
                        If bFound Then Exit For
                    End If
                End If
            Next
        Finally
            oNode = Nothing
            oSection = Nothing
            oKeyNode = Nothing
            oKey = Nothing
        End Try

        Return sValue
    End Function

    ''' <summary>
    ''' Unlike GetKeyValue, only the first section whose name matches is used. A missing section or
    ''' key is created, and the file is saved on every call.
    ''' </summary>
    Public Sub SetKeyValue(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        Dim bFound As Boolean
        Dim oNode As XmlNode
        Dim oSectionNode As XmlNode
        Dim oSection As XmlElement
        Dim oKey As XmlElement
        Dim oName As XmlAttribute

        Try
            For Each oNode In moXmlDoc.DocumentElement.ChildNodes
                If oNode.NodeType = XmlNodeType.Element And UCase(oNode.Name) = "SECTION" Then
                    oSection = CType(oNode, XmlElement)
                    If UCase(oSection.GetAttribute("name")) = UCase(sSection) Then
                        bFound = True
                        Exit For
                    End If
                End If
            Next

            ' oSection may still hold the last section the loop looked at. It is replaced here, so
            ' a new section is always built when no name matched.
            If Not bFound Then
                oName = moXmlDoc.CreateAttribute("name")
                oName.Value = sSection
                oSection = moXmlDoc.CreateElement("section")
                oSection.Attributes.Append(oName)
                ' Inserting after LastChild appends the section as the root's last child. The
                ' stored name keeps the caller's casing.
                moXmlDoc.DocumentElement.InsertAfter(oSection, moXmlDoc.DocumentElement.LastChild)
            End If

            ' bFound is reused for the key search, so it must be reset after the section search.
            bFound = False
            For Each oSectionNode In oSection.ChildNodes
                If oSectionNode.NodeType = XmlNodeType.Element And UCase(oSectionNode.Name) = "KEY" Then
                    oKey = CType(oSectionNode, XmlElement)
                    If UCase(oKey.GetAttribute("name")) = UCase(sKey) Then
                        bFound = True
                        Exit For
                    End If
                End If
            Next

            If Not bFound Then
                oName = moXmlDoc.CreateAttribute("name")
                oName.Value = sKey
                oKey = moXmlDoc.CreateElement("key")
                oKey.Attributes.Append(oName)
                oSection.InsertAfter(oKey, oSection.LastChild)
            End If

            ' Setting InnerText replaces whatever the key element held before.
            oKey.InnerText = sValue

            moXmlDoc.Save(msFileName)
        Finally
            oNode = Nothing
            oSection = Nothing
            oKey = Nothing
            oName = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only the first matching section is removed, and the file is saved only when something was
    ''' removed. Leaving the loop right after RemoveChild keeps it from enumerating a collection
    ''' that has just changed.
    ''' </summary>
    Public Sub DeleteSection(ByVal sSection As String)
        Dim oNode As XmlNode
        Dim oSection As XmlElement

        Try
            For Each oNode In moXmlDoc.DocumentElement.ChildNodes
                If oNode.NodeType = XmlNodeType.Element And UCase(oNode.Name) = "SECTION" Then
                    oSection = CType(oNode, XmlElement)
                    If UCase(oSection.GetAttribute("name")) = UCase(sSection) Then
                        moXmlDoc.DocumentElement.RemoveChild(oNode)
                        moXmlDoc.Save(msFileName)
                        Exit For
                    End If
                End If
            Next
        Finally
            oNode = Nothing
            oSection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first matching key from the first same-named section that contains it, saves,
    ''' and then stops both loops through bFound.
    ''' </summary>
    Public Sub DeleteKey(ByVal sSection As String, ByVal sKey As String)
        Dim bFound As Boolean
        Dim oNode As XmlNode
        Dim oSection As XmlElement
        Dim oSectionNode As XmlNode
        Dim oKey As XmlElement

        Try
            For Each oNode In moXmlDoc.DocumentElement.ChildNodes
                If oNode.NodeType = XmlNodeType.Element And UCase(oNode.Name) = "SECTION" Then
                    oSection = CType(oNode, XmlElement)
                    If UCase(oSection.GetAttribute("name")) = UCase(sSection) Then
                        For Each oSectionNode In oSection.ChildNodes
                            If oSectionNode.NodeType = XmlNodeType.Element And UCase(oSectionNode.Name) = "KEY" Then
                                oKey = CType(oSectionNode, XmlElement)
                                If UCase(oKey.GetAttribute("name")) = UCase(sKey) Then
                                    ' oNode is the same node as oSection, so the key is removed
                                    ' from the section just searched.
                                    oNode.RemoveChild(oSectionNode)
                                    moXmlDoc.Save(msFileName)
                                    bFound = True
                                    Exit For
                                End If
                            End If
                        Next

                        If bFound Then Exit For
                    End If
                End If
            Next
        Finally
            oNode = Nothing
            oSection = Nothing
            oSectionNode = Nothing
            oKey = Nothing
        End Try
    End Sub

#End Region

#Region " Public Properties "
    Public ReadOnly Property FileName() As String
        Get
            Return msFileName
        End Get
    End Property
#End Region

End Class
