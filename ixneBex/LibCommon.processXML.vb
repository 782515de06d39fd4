''' <summary>
''' The WordML conversion: a document saved by Word as Word 2003 XML gets the eco fonts from
''' mFonts, and the print options of fontSettings, and is written back for Word to open or insert.
''' </summary>
Partial Public Module LibCommon
    Public nsmgr As Xml.XmlNamespaceManager = Nothing
    Public processStyle As clsStyle = Nothing
    Public normalStyle As clsStyle = Nothing
    Public normalStyleSize As Integer = 0

    ''' <summary>
    ''' Styles are read first, with the default paragraph style as normalStyle, so that every run
    ''' and list property can take the sizes and font of the style that applies to it. The
    ''' clsStyle getters keep the original font names after the swap, which runs without a font
    ''' of their own are matched against.
    ''' </summary>
    Public Sub processXML(ByVal xmlContent As String, ByVal outFile As String)
        Dim xmlDoc As New Xml.XmlDocument
        Dim styles As New Dictionary(Of String, clsStyle)(StringComparer.OrdinalIgnoreCase)
        Dim oStyle As clsStyle = Nothing
        Dim oParNode As clsParNode = Nothing
        Dim styleId As String = ""

        xmlDoc.XmlResolver = Nothing
        ' Keeps the spaces of w:t elements that hold nothing else.
        xmlDoc.PreserveWhitespace = True
        xmlDoc.LoadXml(xmlContent)
        nsmgr = New Xml.XmlNamespaceManager(xmlDoc.NameTable)
        For Each oAttr As Xml.XmlAttribute In xmlDoc.DocumentElement.Attributes
            If oAttr.Prefix = "xmlns" Then nsmgr.AddNamespace(oAttr.LocalName, oAttr.Value)
        Next
        ' The prefixes searched below must be known even when the document declares none of them.
        If nsmgr.LookupNamespace("w") Is Nothing Then nsmgr.AddNamespace("w", "http://schemas.microsoft.com/office/word/2003/wordml")
        If nsmgr.LookupNamespace("wx") Is Nothing Then nsmgr.AddNamespace("wx", "http://schemas.microsoft.com/office/word/2003/auxHint")
        If nsmgr.LookupNamespace("v") Is Nothing Then nsmgr.AddNamespace("v", "urn:schemas-microsoft-com:vml")
        If nsmgr.LookupNamespace("o") Is Nothing Then nsmgr.AddNamespace("o", "urn:schemas-microsoft-com:office:office")

        ' Word's own default is 10 points when the normal style names no size.
        normalStyle = Nothing
        normalStyleSize = 10
        normalStyle = New clsStyle(xmlDoc.SelectSingleNode("//w:styles/w:style[@w:type='paragraph' and @w:default='on']", nsmgr))
        If normalStyle.sizeSz = 0 Then normalStyle.sizeSz = normalStyleSize
        normalStyleSize = normalStyle.sizeSz
        For Each oNode As Xml.XmlNode In xmlDoc.SelectNodes("//w:styles/w:style", nsmgr)
            oStyle = New clsStyle(oNode)
            styleId = styleAttr(oNode, "w:styleId")
            If styleId.Length > 0 And Not styles.ContainsKey(styleId) Then styles.Add(styleId, oStyle)
            If Not String.IsNullOrEmpty(oStyle.fontName) Then
                For Each cFont As clsFont In mFonts
                    If oStyle.fontName.ToUpper = cFont.fontName.ToUpper And Not cFont.Disabled Then
                        If oStyle.sizeSz >= cFont.MinSize And oStyle.sizeSz <= cFont.MaxSize Then
                            oStyle.fontName = cFont.MidaNorName
                        End If
                        Exit For
                    End If
                Next
            End If
        Next

        ' A run's character style counts when it names a font, else its paragraph's style, else
        ' the normal style. A list property takes its paragraph's style.
        For Each oNode As Xml.XmlNode In xmlDoc.SelectNodes("//w:body//w:r | //w:body//w:listPr", nsmgr).Cast(Of Xml.XmlNode).ToList
            processStyle = normalStyle
            If styles.TryGetValue(styleAttr(oNode.SelectSingleNode("ancestor::w:p[1]/w:pPr/w:pStyle", nsmgr), "w:val"), oStyle) Then processStyle = oStyle
            If oNode.LocalName = "r" AndAlso styles.TryGetValue(styleAttr(oNode.SelectSingleNode("w:rPr/w:rStyle", nsmgr), "w:val"), oStyle) Then
                If Not String.IsNullOrEmpty(oStyle.fontName) Then processStyle = oStyle
            End If
            oParNode = New clsParNode(oNode)
        Next
        processStyle = Nothing

        ' Shading of tables and table styles, its fill and pattern colours given as RRGGBB, becomes
        ' the grey of the same lightness; "auto" stays.
        If fontSettings.convertTables Then
            For Each oNode As Xml.XmlNode In xmlDoc.SelectNodes("//w:tbl//w:shd | //w:style[@w:type='table']//w:shd", nsmgr)
                For Each oAttr As Xml.XmlAttribute In oNode.Attributes
                    If System.Text.RegularExpressions.Regex.IsMatch(oAttr.Value, "^[0-9A-Fa-f]{6}$") Then
                        Dim grey As Integer = CInt(Math.Round(ColorTranslator.FromHtml("#" & oAttr.Value).GetBrightness * 255))
                        oAttr.Value = grey.ToString("X2") & grey.ToString("X2") & grey.ToString("X2")
                    End If
                Next
            Next
        End If

        ' A picture is a w:pict showing image data. Without pictures it is left out: with slideText
        ' the whole picture goes and the text closes up; otherwise only its image goes and the
        ' shape keeps its size as an empty box. In grayscale the image is drawn in greys.
        For Each oNode As Xml.XmlNode In xmlDoc.SelectNodes("//w:pict[.//v:imagedata]", nsmgr).Cast(Of Xml.XmlNode).ToList
            Select Case fontSettings.printPictures
                Case MidaNorSettings.PictureOption.withoutPictures
                    If fontSettings.slideText Then
                        oNode.ParentNode.RemoveChild(oNode)
                    Else
                        For Each oImage As Xml.XmlNode In oNode.SelectNodes(".//v:imagedata | .//w:binData", nsmgr).Cast(Of Xml.XmlNode).ToList
                            oImage.ParentNode.RemoveChild(oImage)
                        Next
                    End If
                Case MidaNorSettings.PictureOption.grayscalePicures
                    For Each oImage As Xml.XmlElement In oNode.SelectNodes(".//v:imagedata", nsmgr)
                        oImage.SetAttribute("grayscale", "t")
                    Next
            End Select
        Next

        xmlDoc.Save(outFile)
        xmlDoc = Nothing
        oStyle = Nothing
        oParNode = Nothing
    End Sub

    ''' <summary>
    ''' An attribute's value by its qualified name, or "" when the node or the attribute is missing.
    ''' </summary>
    Private Function styleAttr(ByVal oNode As Xml.XmlNode, ByVal attrName As String) As String
        If oNode Is Nothing OrElse oNode.Attributes.GetNamedItem(attrName) Is Nothing Then Return ""
        Return oNode.Attributes.GetNamedItem(attrName).Value
    End Function
End Module
