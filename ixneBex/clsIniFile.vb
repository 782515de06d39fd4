' Keeps INI-style settings in an in-memory XML document whose root element holds Section elements,
' each containing Key elements with name and value attributes. Section and key lookups walk the
' children of mainDataXmlNode and match the name attribute case-insensitively, so that node must
' be set, for example by CreateIniFile, before SetKeyValue, GetKeyValue and the other section
' calls can do anything. SetKeyValue, DeleteKey and DeleteSection record edits in hasChanged, and
' CreateIniFile writes the file through saveXML. The XPath methods instead query the whole
' document, with case-sensitive names.
Imports System.Collections.ObjectModel

Partial Public Class clsIniFile

    ''' <summary>
    ''' Starts as an empty document; CreateIniFile reloads it with a single root element, and
    ''' newXmlDocument replaces it.
    ''' </summary>
    Private c_Dom As New System.Xml.XmlDocument
    Private mainDataXmlNode As System.Xml.XmlNode = Nothing     'node to store all data below
    Private m_FileName As String
    Private baseSection As String = "configuration"
    ''' <summary>
    ''' Set by CreateIniFile once it has assigned a file name.
    ''' </summary>
    Private m_fileSet As Boolean
    ''' <summary>
    ''' Set by any successful edit; no method here sets it back to False.
    ''' </summary>
    Private hasChanged As Boolean

    ' Kontruktor
    Public Sub New()
        'keine Aktion
    End Sub

    ' Properties
    Public ReadOnly Property fileName() As String
        Get
            Return m_FileName
        End Get
    End Property

    Public ReadOnly Property fileSet() As Boolean
        Get
            Return m_fileSet
        End Get
    End Property

    ' Ini-Datei anlegen
    Public Function CreateNewIniFile(ByRef sFullName As String) As Boolean
        Return CreateIniFile(sFullName)
    End Function
    ''' <summary>
    ''' Returns False without changes when Dir finds the file already, showing a message only if
    ''' showFileExistMsg is True. Otherwise the document is reset to &lt;?xml version="1.0"
    ''' encoding="Windows-1252"?&gt;&lt;configuration/&gt;, saved, and True is returned only when
    ''' the file exists afterwards.
    ''' </summary>
    Public Function CreateIniFile(ByRef fullFileName As String, Optional ByRef showFileExistMsg As Boolean = False) As Boolean
        Dim xmlHeader As System.Xml.XmlProcessingInstruction
        If Len(Dir(fullFileName)) > 0 Then
            If showFileExistMsg Then
                MessageBox.Show("File '" & fullFileName & "' already exists, action will be canceled!", "Midanor", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            If Len(fullFileName) > 0 Then
                If Not c_Dom Is Nothing Then
                    c_Dom.LoadXml("<" & Me.baseSection & "/>")
                    mainDataXmlNode = c_Dom.DocumentElement
                    xmlHeader = c_Dom.CreateProcessingInstruction("xml", "version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "Windows-1252" & Chr(34))
                    If Not xmlHeader Is Nothing Then
                        ' Inserting before FirstChild puts the declaration ahead of the root
                        ' element, so afterwards FirstChild is the declaration.
                        c_Dom.InsertBefore(xmlHeader, c_Dom.FirstChild)
                        If Not mainDataXmlNode Is Nothing Then
                            m_FileName = fullFileName
                            m_fileSet = True
                            Call Me.saveXML("")
                            If Len(Dir(fullFileName)) > 0 Then
                                m_fileSet = True
                                CreateIniFile = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ' Ini-Wert schreiben
    Public Function SetKeyValue(ByRef sSection As String, ByRef sKey As String, ByRef sKeyValue As String) As Boolean
        ' An existing key only has its value attribute updated, which returns False if that key
        ' has none. A missing key is created, along with its section if needed, so
        ' SetKeyValue("Fonts", "Size", "10") on an empty root adds <Section name="Fonts"><Key
        ' name="Size" value="10"/></Section>.
        Dim tSectionNode As System.Xml.XmlNode = Nothing
        Dim tKeyNode As System.Xml.XmlNode = Nothing
        Dim tNodeAttr As System.Xml.XmlNode = Nothing
        tKeyNode = getKeyNode(sSection, sKey)
        If tKeyNode Is Nothing Then
            tSectionNode = getSectionNode(sSection)
            If tSectionNode Is Nothing Then
                tSectionNode = Me.CreateNode(sSection, True, mainDataXmlNode)
            End If
            ' If mainDataXmlNode is Nothing, no section can be created and the result stays False.
            If Not tSectionNode Is Nothing Then
                tKeyNode = CreateNode(sKey, False, tSectionNode)
                If Not tKeyNode Is Nothing Then
                    tNodeAttr = Me.NodeAppendAttribute("value", sKeyValue, tKeyNode)
                End If
                SetKeyValue = Not tNodeAttr Is Nothing
            End If
        Else
            SetKeyValue = Me.setAttributeValue("value", sKeyValue, tKeyNode)
        End If
        ' A later failing call does not clear a hasChanged that is already True.
        If Not Me.hasChanged Then Me.hasChanged = SetKeyValue
    End Function

    ' Funktion, um einen Eintrag in Section zu löschen
    Public Function DeleteKey(ByRef sSection As String, ByRef sKeyToDelete As String) As Boolean
        ' Removes only the first key whose name matches, ignoring case; a duplicate key with the
        ' same name stays in the section.
        Dim tKeyNode As System.Xml.XmlNode = Nothing
        tKeyNode = getKeyNode(sSection, sKeyToDelete)
        If Not tKeyNode Is Nothing Then
            tKeyNode.ParentNode.RemoveChild(tKeyNode)
            Me.hasChanged = True
            DeleteKey = True
        Else
            DeleteKey = False
        End If
    End Function

    ' Funktion, um eine Section zu löschen
    Public Function DeleteSection(ByRef sSection As String) As Boolean
        Dim tSection As System.Xml.XmlNode = Nothing
        tSection = getSectionNode(sSection)
        If Not tSection Is Nothing Then
            tSection.ParentNode.RemoveChild(tSection)
            Me.hasChanged = True
            DeleteSection = True
        Else
            DeleteSection = False
        End If
    End Function

    ' Funktion, um Sektionen auszulesen
    Public Function GetAllSections(Optional ByRef bIncludeValues As Object = False) As Collection
        ' Returns the name attribute of each child of the root in document order, with Nothing for
        ' a child that has no name; the Collection is 1-based.
        Dim retVal As New Collection
        Dim tmpNode As System.Xml.XmlNode = Nothing
        If Not c_Dom Is Nothing And Not mainDataXmlNode Is Nothing Then
            For Each tmpNode In mainDataXmlNode.ChildNodes
                retVal.Add(Me.getAttributeValue("name", tmpNode))
            Next
        End If
        Return retVal
    End Function

    ' Ini-Wert lesen
    Public Function GetKeyValue(ByRef strSection As String, ByRef strKey As String) As String
        ' Returns Nothing, not "", when the section, key or value attribute is missing; VB's =
        ' still treats Nothing as equal to "".
        Dim tKeyNode As System.Xml.XmlNode = Nothing
        tKeyNode = getKeyNode(strSection, strKey)
        GetKeyValue = Me.getAttributeValue("value", tKeyNode)
    End Function

    ' Knoten ueber XPath-Ausdruck auslesen
    Public Function GetNodeByXpath(ByRef xPathQuery As String) As System.Xml.XmlNode
        ' Paths start at the document root, for example
        ' /configuration/Section[@name='Fonts']/Key[@name='Size'], and here element and attribute
        ' names are case-sensitive.
        Return c_Dom.SelectSingleNode(xPathQuery)
    End Function

    ' Knotenliste über XPath-Ausdruck auslesen
    Public Function GetNodesByXpath(ByRef xPathQuery As String) As System.Xml.XmlNodeList
        Return c_Dom.SelectNodes(xPathQuery)
    End Function

    ' Knotenwert über XPath-Ausdruck lesen
    Public Function GetNodeValueByXpath(ByRef xPathQuery As String) As String
        ' XmlNode.Value is Nothing for an element, so the query must select an attribute or text
        ' node, such as .../Key[@name='Size']/@value; "" is returned only when nothing matches.
        Dim xResult As System.Xml.XmlNode = GetNodeByXpath(xPathQuery)
        If Not xResult Is Nothing Then
            Return xResult.Value
        Else
            Return ""
        End If
    End Function

    ' Knotenattributwert über XPath-Ausdruck lesen
    Public Function GetNodeAttributeValueByXpath(ByRef xPathQuery As String, ByVal attributeName As String) As String
        ' Only the XPath part is case-sensitive; the attribute name is matched ignoring case
        ' through getAttributeValue.
        Dim xResult As System.Xml.XmlNode = GetNodeByXpath(xPathQuery)
        If Not xResult Is Nothing Then
            Return getAttributeValue(attributeName, xResult)
        Else
            Return ""
        End If
    End Function

    ' Funktion, um Eintraege auszulesen
    Public Function GetAllKeys(ByRef sSection As String) As Collection
        ' An unknown section, or no root node, gives an empty Collection.
        Dim newCol As New Collection
        Dim tmpNode As System.Xml.XmlNode = Nothing
        Dim tSectionNode As System.Xml.XmlNode = Nothing
        If Not c_Dom Is Nothing And Not mainDataXmlNode Is Nothing Then
            tSectionNode = getSectionNode(sSection)
            If Not tSectionNode Is Nothing Then
                For Each tmpNode In tSectionNode.ChildNodes
                    newCol.Add(Me.getAttributeValue("name", tmpNode))
                Next
            End If
        End If
        Return newCol
    End Function

    ''' <summary>
    ''' Looks only at top-level nodes, skipping the XML declaration, and returns the first one whose
    ''' name equals baseSection, ignoring case.
    ''' </summary>
    Private Function getFirstMainDataNode() As System.Xml.XmlNode
        Dim tmpNode As System.Xml.XmlNode = Nothing
        If Not c_Dom Is Nothing Then
            For Each tmpNode In c_Dom.ChildNodes
                If Not tmpNode.NodeType = Xml.XmlNodeType.ProcessingInstruction And UCase(tmpNode.Name) = UCase(baseSection) Then
                    Return tmpNode
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Function getSectionNode(ByRef sSection As String) As System.Xml.XmlNode
        Dim tmpNode As System.Xml.XmlNode = Nothing
        If Not c_Dom Is Nothing And Not mainDataXmlNode Is Nothing Then
            For Each tmpNode In mainDataXmlNode.ChildNodes
                ' The element name is not checked, so any child with a matching name attribute
                ' counts as the section.
                If Not tmpNode.NodeType = Xml.XmlNodeType.ProcessingInstruction And UCase(Me.getAttributeValue("name", tmpNode)) = UCase(sSection) Then
                    Return tmpNode
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Both names are compared ignoring case, so ("fonts", "SIZE") finds key Size in section Fonts.
    ''' </summary>
    Private Function getKeyNode(ByRef sSection As String, ByRef sKey As String) As System.Xml.XmlNode
        Dim tSectionNode As System.Xml.XmlNode = Nothing
        Dim tmpNode As System.Xml.XmlNode = Nothing
        If Not c_Dom Is Nothing And Not mainDataXmlNode Is Nothing Then
            tSectionNode = getSectionNode(sSection)
            If Not tSectionNode Is Nothing Then
                For Each tmpNode In tSectionNode.ChildNodes
                    If Not tmpNode.NodeType = Xml.XmlNodeType.ProcessingInstruction And UCase(Me.getAttributeValue("name", tmpNode)) = UCase(sKey) Then
                        Return tmpNode
                    End If
                Next
            End If

        End If
        Return Nothing
    End Function


    '****************************************************************************
    '   Stuff to deal with the xml data file
    '****************************************************************************
    Private Function newXmlDocument(ByRef rootNodeName As String, Optional ByRef fileName As String = "") As System.Xml.XmlNode
        ' Builds a fresh XmlDocument containing only the given root, dropping all earlier content;
        ' m_FileName changes only for a non-empty fileName, and mainDataXmlNode is not updated
        ' here.
        newXmlDocument = Nothing
        c_Dom = New System.Xml.XmlDocument()
        c_Dom.LoadXml("<" & rootNodeName & "/>")
        newXmlDocument = c_Dom.DocumentElement
        If Not newXmlDocument Is Nothing Then
            If Len(fileName) > 0 Then
                m_FileName = fileName
            End If
            Return newXmlDocument
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Creates a Section or Key element carrying the name attribute and appends it as the last
    ''' child of parentNode; returns Nothing when the document or parent is missing.
    ''' </summary>
    Private Function CreateNode(ByRef nodeName As String, ByRef isSection As Boolean, ByRef parentNode As System.Xml.XmlNode) As System.Xml.XmlNode
        Dim newNode As System.Xml.XmlNode = Nothing
        Dim nodeType As String
        If Not c_Dom Is Nothing And Not parentNode Is Nothing Then
            If isSection Then
                nodeType = "Section"
            Else
                nodeType = "Key"
            End If
            newNode = c_Dom.CreateElement(nodeType)
            If Not newNode Is Nothing Then
                NodeAppendAttribute("name", nodeName, newNode)
                parentNode.AppendChild(newNode)
                Return newNode
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the document's first child; after CreateIniFile that is the XML declaration, not the
    ''' configuration element.
    ''' </summary>
    Private Function getRootNode() As System.Xml.XmlNode
        If Not c_Dom Is Nothing Then
            If c_Dom.ChildNodes.Count > 0 Then
                Return (c_Dom.FirstChild)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Searches the whole document for elements with that tag, compared case-sensitively, and
    ''' matches the attribute value ignoring case; for example ("Section", "name", "fonts") finds
    ''' &lt;Section name="Fonts"&gt;.
    ''' </summary>
    Private Function getNodeByAttributeValue(ByRef nodeName As String, ByRef attributeName As String, ByRef attrbuteValue As String) As System.Xml.XmlNode
        Dim iCntr As Integer
        Dim xNodes As System.Xml.XmlNodeList = Nothing
        getNodeByAttributeValue = Nothing
        If Len(nodeName) > 0 And Not c_Dom Is Nothing And Len(attributeName) > 0 Then
            xNodes = c_Dom.GetElementsByTagName(nodeName)
        End If
        If Not xNodes Is Nothing Then
            If xNodes.Count > 0 Then
                For iCntr = 0 To xNodes.Count - 1
                    If UCase(getAttributeValue(attributeName, xNodes.Item(iCntr))) = UCase(attrbuteValue) Then
                        Return xNodes.Item(iCntr)
                    End If
                Next
            End If
        End If
        Return Nothing
    End Function
    Private Function getChildNodeByName(ByRef parentNode As System.Xml.XmlNode, ByRef name As String) As System.Xml.XmlNode
        Dim iCntr As Integer
        If Not parentNode Is Nothing And Not c_Dom Is Nothing And Len(name) > 0 Then
            For iCntr = 0 To parentNode.ChildNodes.Count - 1
                If UCase(parentNode.ChildNodes.Item(iCntr).Name) = UCase(name) Then
                    Return parentNode.ChildNodes.Item(iCntr)
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' An existing attribute with the same name is replaced through SetNamedItem; SetKeyValue uses
    ''' a non-Nothing result as its success flag.
    ''' </summary>
    Private Function NodeAppendAttribute(ByVal attrName As String, ByVal attrValue As String, ByRef Node As System.Xml.XmlNode) As System.Xml.XmlAttribute
        Dim attr As System.Xml.XmlAttribute = Nothing
        If Not c_Dom Is Nothing And Not Node Is Nothing Then
            attr = c_Dom.CreateAttribute(attrName)
            If Not attr Is Nothing Then
                attr.Value = attrValue
                Return Node.Attributes.SetNamedItem(attr)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Attribute names match ignoring case, so "Value" finds value; a missing node or attribute
    ''' gives Nothing.
    ''' </summary>
    Public Function getAttributeValue(ByRef attributeName As String, ByRef Node As System.Xml.XmlNode) As String
        Dim iCntr As Integer
        Dim tmpAttribute As System.Xml.XmlAttribute = Nothing
        If Not Node Is Nothing Then
            For iCntr = 0 To Node.Attributes.Count - 1
                If UCase(Node.Attributes.Item(iCntr).Name) = UCase(attributeName) Then
                    tmpAttribute = Node.Attributes.Item(iCntr)
                    Exit For
                End If
            Next
            If Not tmpAttribute Is Nothing Then
                Return tmpAttribute.Value
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Updates an existing attribute only and creates nothing; returns False when the node or
    ''' attribute is missing, and hasChanged is not set.
    ''' </summary>
    Public Function setAttributeValueByXpath(ByRef attributeName As String, ByRef attributeValue As String, XpathQuery As String) As Boolean
        Dim iCntr As Integer
        Dim tmpAttribute As System.Xml.XmlAttribute = Nothing
        Dim mNode As System.Xml.XmlNode

        mNode = GetNodeByXpath(XpathQuery)
        If Not mNode Is Nothing Then
            For iCntr = 0 To mNode.Attributes.Count - 1
                If UCase(mNode.Attributes.Item(iCntr).Name) = UCase(attributeName) Then
                    tmpAttribute = mNode.Attributes.Item(iCntr)
                    Exit For
                End If
            Next
            If Not tmpAttribute Is Nothing Then
                tmpAttribute.Value = attributeValue
                Return (tmpAttribute.Value = attributeValue)
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Does the same update on a node that is passed in; SetKeyValue turns its result into
    ''' hasChanged.
    ''' </summary>
    Public Function setAttributeValue(ByRef attributeName As String, ByRef attributeValue As String, ByRef Node As System.Xml.XmlNode) As Boolean
        Dim iCntr As Integer
        Dim tmpAttribute As System.Xml.XmlAttribute = Nothing
        If Not Node Is Nothing Then
            For iCntr = 0 To Node.Attributes.Count - 1
                If UCase(Node.Attributes.Item(iCntr).Name) = UCase(attributeName) Then
                    tmpAttribute = Node.Attributes.Item(iCntr)
                    Exit For
                End If
            Next
            If Not tmpAttribute Is Nothing Then
                tmpAttribute.Value = attributeValue
                Return (tmpAttribute.Value = attributeValue)
            End If
        End If
        Return False
    End Function

End Class
