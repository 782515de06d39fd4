''' <summary>
''' Wraps one Word XML node, finds its run-properties element and the size, colour and font children
''' beneath it, then can force the colour to auto and remap the font through the mFonts table. The
''' constructor resolves pNode first, because every helper that adds a node appends to pNode and
''' does nothing when it is Nothing. The child nodes it finds are cached in fields. The public
''' properties read and write their attributes directly, so setting a property edits the shared XML
''' document in place. checkAndSet runs last, once those fields are filled, because its choices
''' depend on which font attributes are already present.
''' </summary>
Public Class clsParNode
    ''' <summary>
    ''' The properties container that the helpers append new nodes to; for a listPr node it is
    ''' setNode itself.
    ''' </summary>
    Private pNode As Xml.XmlNode = Nothing
    ''' <summary>
    ''' These cached children are looked up once in the constructor and are not refreshed when the
    ''' helpers add new nodes.
    ''' </summary>
    Private szNode As Xml.XmlNode = Nothing
    Private szcsNode As Xml.XmlNode = Nothing
    Private colorNode As Xml.XmlNode = Nothing
    Private rFontNode As Xml.XmlNode = Nothing
    Private fontNode As Xml.XmlNode = Nothing

    Public Sub New()
    End Sub

    Public Sub New(ByVal setNode As Xml.XmlNode)
        Dim oText As Xml.XmlElement = Nothing
        Dim oNewNode As Xml.XmlElement = Nothing
        ' subPath sends the later descendant searches through a w:rPr element; it is blanked when
        ' the node itself is the properties container.
        Dim subPath As String = "w:rPr/"
        oText = Nothing
        If Not setNode Is Nothing Then
            ' Takes the first w:rPr anywhere below setNode, not only a direct child.
            pNode = setNode.SelectSingleNode(".//w:rPr", nsmgr)
            If pNode Is Nothing Then
                ' A listPr element holds its properties directly, so it becomes pNode and the
                ' searches below look for w:sz and the rest without the w:rPr step.
                If setNode.LocalName.ToUpper = "LISTPR" Then
                    pNode = setNode
                    subPath = ""
                Else
                    ' With no properties element, one is created only when a w:t exists, and it is
                    ' placed before that text so that new font and colour nodes have a container.
                    ' A node with neither ends with pNode Nothing, and every helper below then
                    ' does nothing.
                    oText = setNode.SelectSingleNode(".//w:t", nsmgr)
                    If Not oText Is Nothing Then
                        oNewNode = setNode.OwnerDocument.CreateElement("rPr", nsmgr.LookupNamespace("w"))
                        oNewNode.Prefix = "w"
                        pNode = setNode.InsertBefore(oNewNode, oText)
                    End If
                End If
            End If
            ' These searches still start from setNode with the w:rPr step, so a freshly inserted
            ' empty w:rPr gives Nothing for every cached child.
            szNode = setNode.SelectSingleNode(".//" & subPath & "w:sz", nsmgr)
            szcsNode = setNode.SelectSingleNode(".//" & subPath & "w:sz-cs", nsmgr)
            ' When colour conversion is on, an existing w:color is reused or a new one is
            ' appended, and its w:val is then set to auto either way. If pNode is Nothing, no node
            ' is created and the setter changes nothing.
            If fontSettings.convertColorToBlack Then
                colorNode = setNode.SelectSingleNode(".//" & subPath & "w:color", nsmgr)
                If colorNode Is Nothing Then
                    colorNode = adColorNode()
                End If
                fontColor = "auto"
            End If
            rFontNode = setNode.SelectSingleNode(".//" & subPath & "w:rFonts", nsmgr)
            fontNode = setNode.SelectSingleNode(".//" & subPath & "wx:font", nsmgr)
            ' Must run after the font and size fields are filled, because it branches on whether
            ' fontName and fontNameAscii are empty.
            checkAndSet()
        End If
        oNewNode = Nothing
        oText = Nothing
    End Sub

    ''' <summary>
    ''' Uses the first enabled entry in mFonts whose name matches, ignoring case, and swaps in its
    ''' MidaNorName only if the size lies in MinSize..MaxSize inclusive. A name match outside that
    ''' range still ends the search. Any exception is swallowed and can leave the document partly
    ''' changed.
    ''' </summary>
    Private Sub checkAndSet()
        Dim iSz As Integer = 0
        Dim cFont As clsFont = Nothing
        Try
            ' fontSz is 0 when there is no w:sz or it fails to parse, so the style's size stands
            ' in. For example, w:sz val 24 gives 12, which an entry with MinSize 10 and MaxSize 14
            ' accepts.
            If fontSz = 0 Then
                iSz = processStyle.sizeSz
            Else
                iSz = fontSz
            End If
            ' Neither font is set on the node, so the style's font name is matched, and new
            ' w:rFonts and wx:font nodes are appended to pNode. The rFontNode and fontNode fields
            ' are not updated, so the properties still read empty afterwards.
            If fontName.Length = 0 And fontNameAscii.Length = 0 Then
                For Each cFont In mFonts
                    If processStyle.fontName.ToUpper = cFont.fontName.ToUpper And Not cFont.Disabled Then
                        If iSz >= cFont.MinSize And iSz <= cFont.MaxSize Then
                            ad_rFontNode(cFont.MidaNorName)
                            ad_FontNode(cFont.MidaNorName)
                        End If
                        Exit For
                    End If
                Next
            ElseIf fontName.Length > 0 And fontNameAscii.Length > 0 Then
                For Each cFont In mFonts
                    If fontNameAscii.ToUpper = cFont.fontName.ToUpper And Not cFont.Disabled Then
                        If iSz >= cFont.MinSize And iSz <= cFont.MaxSize Then
                            fontNameAnsi = cFont.MidaNorName
                            fontNameAscii = cFont.MidaNorName
                            fontNameCs = cFont.MidaNorName
                            fontNameFareast = cFont.MidaNorName
                        End If
                        Exit For
                    ElseIf fontName.ToUpper = cFont.fontName.ToUpper And Not cFont.Disabled Then
                        If iSz >= cFont.MinSize And iSz <= cFont.MaxSize Then
                            fontName = cFont.MidaNorName
                        End If
                        Exit For
                    End If
                Next
            ElseIf fontName.Length = 0 And fontNameAscii.Length > 0 Then
                For Each cFont In mFonts
                    If fontNameAscii.ToUpper = cFont.fontName.ToUpper And Not cFont.Disabled Then
                        If iSz >= cFont.MinSize And iSz <= cFont.MaxSize Then
                            fontNameAnsi = cFont.MidaNorName
                            fontNameAscii = cFont.MidaNorName
                            fontNameCs = cFont.MidaNorName
                            fontNameFareast = cFont.MidaNorName
                            ad_FontNode(cFont.MidaNorName)
                        End If
                        Exit For
                    End If
                Next
            ElseIf fontName.Length > 0 And fontNameAscii.Length = 0 Then
                For Each cFont In mFonts
                    If fontName.ToUpper = cFont.fontName.ToUpper And Not cFont.Disabled Then
                        If iSz >= cFont.MinSize And iSz <= cFont.MaxSize Then
                            ad_rFontNode(cFont.MidaNorName)
                            fontName = cFont.MidaNorName
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch
        Finally
            cFont = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds a w:rFonts element with ascii, h-ansi, fareast and cs all set to the given name, and
    ''' appends it as pNode's last child. Nothing happens without pNode, and any failure is
    ''' swallowed.
    ''' </summary>
    Private Sub ad_rFontNode(ByVal MidaNorName As String)
        Dim NewNode As Xml.XmlElement = Nothing
        Dim newAttr As Xml.XmlAttribute = Nothing
        NewNode = Nothing
        newAttr = Nothing
        Try
            If Not pNode Is Nothing Then
                NewNode = pNode.OwnerDocument.CreateElement("rFonts", nsmgr.LookupNamespace("w"))
                NewNode.Prefix = "w"
                newAttr = pNode.OwnerDocument.CreateAttribute("ascii", nsmgr.LookupNamespace("w"))
                newAttr.Prefix = "w"
                newAttr.Value = MidaNorName
                NewNode.Attributes.Append(newAttr)
                newAttr = pNode.OwnerDocument.CreateAttribute("h-ansi", nsmgr.LookupNamespace("w"))
                newAttr.Prefix = "w"
                newAttr.Value = MidaNorName
                NewNode.Attributes.Append(newAttr)
                newAttr = pNode.OwnerDocument.CreateAttribute("fareast", nsmgr.LookupNamespace("w"))
                newAttr.Prefix = "w"
                newAttr.Value = MidaNorName
                NewNode.Attributes.Append(newAttr)
                newAttr = pNode.OwnerDocument.CreateAttribute("cs", nsmgr.LookupNamespace("w"))
                newAttr.Prefix = "w"
                newAttr.Value = MidaNorName
                NewNode.Attributes.Append(newAttr)
                Call pNode.AppendChild(NewNode)
            End If
        Catch
        Finally
            NewNode = Nothing
            newAttr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds a wx:font element whose wx:val is the given name at the end of pNode. On an empty
    ''' pNode, LastChild is Nothing and InsertAfter places the element first, which is the same
    ''' position.
    ''' </summary>
    Private Sub ad_FontNode(ByVal MidaNorName As String)
        Dim NewNode As Xml.XmlElement = Nothing
        Dim newAttr As Xml.XmlAttribute = Nothing
        NewNode = Nothing
        newAttr = Nothing
        Try
            If Not pNode Is Nothing Then
                NewNode = pNode.OwnerDocument.CreateElement("font", nsmgr.LookupNamespace("wx"))
                NewNode.Prefix = "wx"
                newAttr = pNode.OwnerDocument.CreateAttribute("val", nsmgr.LookupNamespace("wx"))
                newAttr.Prefix = "wx"
                newAttr.Value = MidaNorName
                NewNode.Attributes.Append(newAttr)
                Call pNode.InsertAfter(NewNode, pNode.LastChild)
            End If
        Catch
        Finally
            NewNode = Nothing
            newAttr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Appends a w:color with w:val auto to pNode and returns it so the constructor can cache it.
    ''' It returns Nothing when pNode is missing.
    ''' </summary>
    Private Function adColorNode() As Xml.XmlNode
        Dim NewNode As Xml.XmlElement = Nothing
        Dim newAttr As Xml.XmlAttribute = Nothing
        NewNode = Nothing
        newAttr = Nothing
        Try
            If Not pNode Is Nothing Then
                NewNode = pNode.OwnerDocument.CreateElement("color", nsmgr.LookupNamespace("w"))
                NewNode.Prefix = "w"
                newAttr = pNode.OwnerDocument.CreateAttribute("val", nsmgr.LookupNamespace("w"))
                newAttr.Prefix = "w"
                newAttr.Value = "auto"
                NewNode.Attributes.Append(newAttr)
                Call pNode.AppendChild(NewNode)
            End If
        Catch
        Finally
            newAttr = Nothing
        End Try
        Return NewNode
    End Function

    ''' <summary>
    ''' Reads and writes wx:val on the cached wx:font node. A missing node or attribute reads as an
    ''' empty string and makes the setter do nothing, because GetNamedItem returns Nothing and the
    ''' resulting exception is caught.
    ''' </summary>
    Public Property fontName() As String
        Get
            Try
                If Not fontNode Is Nothing Then
                    Return fontNode.Attributes.GetNamedItem("wx:val").Value
                Else
                    Return ""
                End If
            Catch
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If Not fontNode Is Nothing Then
                    fontNode.Attributes.GetNamedItem("wx:val").Value = value
                End If
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The four rFonts properties follow the same pattern on w:ascii, w:h-ansi, w:fareast and w:cs
    ''' of the cached w:rFonts node.
    ''' </summary>
    Public Property fontNameAscii() As String
        Get
            Try
                If Not rFontNode Is Nothing Then
                    Return rFontNode.Attributes.GetNamedItem("w:ascii").Value
                Else
                    Return ""
                End If
            Catch
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If Not rFontNode Is Nothing Then
                    rFontNode.Attributes.GetNamedItem("w:ascii").Value = value
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property fontNameAnsi() As String
        Get
            Try
                If Not rFontNode Is Nothing Then
                    Return rFontNode.Attributes.GetNamedItem("w:h-ansi").Value
                Else
                    Return ""
                End If
            Catch
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If Not rFontNode Is Nothing Then
                    rFontNode.Attributes.GetNamedItem("w:h-ansi").Value = value
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property fontNameFareast() As String
        Get
            Try
                If Not rFontNode Is Nothing Then
                    Return rFontNode.Attributes.GetNamedItem("w:fareast").Value
                Else
                    Return ""
                End If
            Catch
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If Not rFontNode Is Nothing Then
                    rFontNode.Attributes.GetNamedItem("w:fareast").Value = value
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property fontNameCs() As String
        Get
            Try
                If Not rFontNode Is Nothing Then
                    Return rFontNode.Attributes.GetNamedItem("w:cs").Value
                Else
                    Return ""
                End If
            Catch
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If Not rFontNode Is Nothing Then
                    rFontNode.Attributes.GetNamedItem("w:cs").Value = value
                End If
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern on w:val of the cached w:color node.
    ''' </summary>
    Public Property fontColor() As String
        Get
            Try
                If Not colorNode Is Nothing Then
                    Return colorNode.Attributes.GetNamedItem("w:val").Value
                Else
                    Return ""
                End If
            Catch
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If Not colorNode Is Nothing Then
                    colorNode.Attributes.GetNamedItem("w:val").Value = value
                End If
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' w:val holds half-points, so it is halved. The division yields a Double, and CShort rounds
    ''' halves to even, so 25 gives 12 and 27 gives 14. A missing node, a non-numeric value or one
    ''' beyond the Short range returns 0.
    ''' </summary>
    Public ReadOnly Property fontSz() As Short
        Get
            Try
                If Not szNode Is Nothing Then
                    Return CShort(CShort(szNode.Attributes.GetNamedItem("w:val").Value) / 2)
                Else
                    Return 0
                End If
            Catch
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Applies the same conversion to w:sz-cs; nothing in this class reads it.
    ''' </summary>
    Public ReadOnly Property fontSzCs() As Short
        Get
            Try
                If Not szcsNode Is Nothing Then
                    Return CShort(CShort(szcsNode.Attributes.GetNamedItem("w:val").Value) / 2)
                Else
                    Return 0
                End If
            Catch
                Return 0
            End Try
        End Get
    End Property
End Class
