Imports ixneBex
Imports Xunit

''' <summary>
''' LibCommon.processXML: small WordML documents converted with a font list set by the test.
''' </summary>
Public Class ProcessXmlTests
    ''' <summary>
    ''' WordML, its auxiliary hints, VML and Office namespaces; Convert declares them on the root
    ''' and registers them for XPath.
    ''' </summary>
    Private Const W As String = "http://schemas.microsoft.com/office/word/2003/wordml"
    Private Const WX As String = "http://schemas.microsoft.com/office/word/2003/auxHint"
    Private Const V As String = "urn:schemas-microsoft-com:vml"
    Private Const O As String = "urn:schemas-microsoft-com:office:office"
    ''' <summary>
    ''' Rebuilt by each Convert over the result's name table. Attr depends on it, so Convert must
    ''' run first.
    ''' </summary>
    Private ns As Xml.XmlNamespaceManager

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test starts from fresh default settings and
    ''' the same three fonts.
    ''' </summary>
    Public Sub New()
        LibCommon.fontSettings = New MidaNorSettings
        LibCommon.mFonts = New clsFonts
        ' In WordML, w:sz is in half-points: Times maps only from 8 to 14pt (16 to 28
        ' half-points), Arial from 6 to 72pt. Courier is listed but disabled.
        LibCommon.mFonts.Add(NewFont("Times New Roman", "Midanor Times", 8, 14, False))
        LibCommon.mFonts.Add(NewFont("Arial", "Midanor Arial", 6, 72, False))
        LibCommon.mFonts.Add(NewFont("Courier New", "Midanor Courier", 6, 72, True))
    End Sub

    Private Shared Function NewFont(fontName As String, ecoName As String, minSize As Integer, maxSize As Integer, disabled As Boolean) As clsFont
        Dim f As New clsFont
        f.fontName = fontName
        f.MidaNorName = ecoName
        f.MinSize = minSize
        f.MaxSize = maxSize
        f.Disabled = disabled
        Return f
    End Function

    ''' <summary>Wraps styles and body in a Word 2003 XML document, converts it and reads the result.</summary>
    Private Function Convert(styles As String, body As String) As Xml.XmlDocument
        ' The mso-application instruction is included so the test can check that the output keeps
        ' it.
        Dim source As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" &
            "<?mso-application progid=""Word.Document""?>" &
            "<w:wordDocument xmlns:w=""" & W & """ xmlns:wx=""" & WX & """ xmlns:v=""" & V & """ xmlns:o=""" & O & """>" &
            "<w:styles>" & styles & "</w:styles><w:body>" & body & "</w:body></w:wordDocument>"
        ' A unique temp file, deleted in Finally even when processXML or Load throws.
        Dim outFile As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Dim result As New Xml.XmlDocument
        Try
            LibCommon.processXML(source, outFile)
            result.Load(outFile)
        Finally
            IO.File.Delete(outFile)
        End Try
        ns = New Xml.XmlNamespaceManager(result.NameTable)
        ns.AddNamespace("w", W)
        ns.AddNamespace("wx", WX)
        ns.AddNamespace("v", V)
        ns.AddNamespace("o", O)
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing when the XPath matches nothing, which lets Assert.Null check that an
    ''' attribute is absent.
    ''' </summary>
    Private Function Attr(doc As Xml.XmlDocument, xpath As String) As String
        Dim node As Xml.XmlNode = doc.SelectSingleNode(xpath, ns)
        If node Is Nothing Then Return Nothing
        Return node.Value
    End Function

    ''' <summary>
    ''' The run's text doubles as its id, which XPath selects with w:t='id'.
    ''' </summary>
    Private Shared Function Run(id As String, props As String) As String
        Return "<w:r><w:rPr>" & props & "</w:rPr><w:t>" & id & "</w:t></w:r>"
    End Function

    ''' <summary>
    ''' Sets all four w:rFonts attributes and the wx:font hint to the same name.
    ''' </summary>
    Private Shared Function Fonts(name As String) As String
        Return "<w:rFonts w:ascii=""" & name & """ w:h-ansi=""" & name & """ w:fareast=""" & name & """ w:cs=""" & name & """/><wx:font wx:val=""" & name & """/>"
    End Function

    ''' <summary>
    ''' Normal: Times at 24 half-points (12pt, in range). Heading1: Arial at 16pt, in range. Big:
    ''' Times at 24pt, above 14. Emph: Arial with no size. Bold: no font at all.
    ''' </summary>
    Private Const StyleSheet As String =
        "<w:style w:type=""paragraph"" w:default=""on"" w:styleId=""Normal""><w:name w:val=""Normal""/><w:rPr><wx:font wx:val=""Times New Roman""/><w:sz w:val=""24""/></w:rPr></w:style>" &
        "<w:style w:type=""paragraph"" w:styleId=""Heading1""><w:name w:val=""heading 1""/><w:rPr><w:rFonts w:ascii=""Arial"" w:h-ansi=""Arial""/><wx:font wx:val=""Arial""/><w:sz w:val=""32""/></w:rPr></w:style>" &
        "<w:style w:type=""paragraph"" w:styleId=""Big""><w:name w:val=""Big""/><w:rPr><wx:font wx:val=""Times New Roman""/><w:sz w:val=""48""/></w:rPr></w:style>" &
        "<w:style w:type=""character"" w:styleId=""Emph""><w:name w:val=""Emph""/><w:rPr><wx:font wx:val=""Arial""/></w:rPr></w:style>" &
        "<w:style w:type=""character"" w:styleId=""Bold""><w:name w:val=""Bold""/><w:rPr><w:b/></w:rPr></w:style>"

    <Fact>
    Public Sub ConvertsRunsListsAndStylesToTheEcoFonts()
        LibCommon.fontSettings.convertColorToBlack = True
        Dim doc As Xml.XmlDocument = Convert(StyleSheet,
            "<w:p>" & Run("inRange", Fonts("Times New Roman") & "<w:color w:val=""FF0000""/>") &
                      Run("hintOnly", "<wx:font wx:val=""Times New Roman""/>") &
                      Run("tooBig", Fonts("Times New Roman") & "<w:sz w:val=""40""/>") &
                      Run("disabled", Fonts("Courier New")) &
                      Run("charStyle", "<w:rStyle w:val=""Emph""/>") & "</w:p>" &
            "<w:p><w:pPr><w:pStyle w:val=""Heading1""/></w:pPr><w:r><w:t>heading</w:t></w:r>" & Run("bold", "<w:rStyle w:val=""Bold""/>") & "</w:p>" &
            "<w:p><w:pPr><w:pStyle w:val=""Big""/></w:pPr><w:r><w:t>big</w:t></w:r></w:p>" &
            "<w:p><w:pPr><w:listPr><w:ilvl w:val=""0""/><w:ilfo w:val=""1""/><wx:t wx:val=""-""/><wx:font wx:val=""Arial""/></w:listPr></w:pPr>" &
                      Run("item", "") & "</w:p>")
        ' Template for the rPr of the run whose text is {0}.
        Dim r As String = "//w:r[w:t='{0}']/w:rPr/"

        ' Written as Word 2003 XML that Word opens again.
        Assert.Equal("wordDocument", doc.DocumentElement.LocalName)
        Assert.NotNull(doc.SelectSingleNode("/processing-instruction('mso-application')"))

        For Each name As String In {"w:rFonts/@w:ascii", "w:rFonts/@w:h-ansi", "w:rFonts/@w:fareast", "w:rFonts/@w:cs", "wx:font/@wx:val"}
            ' hintOnly had only the wx:font hint, yet all four rFonts attributes come out mapped.
            ' tooBig is 40 half-points, that is 20pt, above Times's 14, so it stays. disabled
            ' stays because Courier is disabled.
            If name.StartsWith("w:") Then Assert.Equal("Midanor Times", Attr(doc, String.Format(r, "inRange") & name))
            Assert.Equal("Midanor Times", Attr(doc, String.Format(r, "hintOnly") & name))
            Assert.Equal("Times New Roman", Attr(doc, String.Format(r, "tooBig") & name))
            Assert.Equal("Courier New", Attr(doc, String.Format(r, "disabled") & name))
        Next
        ' With convertColorToBlack, red becomes auto, and the heading run, which had no colour,
        ' gets auto as well.
        Assert.Equal("auto", Attr(doc, String.Format(r, "inRange") & "w:color/@w:val"))
        Assert.Equal("auto", Attr(doc, String.Format(r, "heading") & "w:color/@w:val"))

        ' No font of its own: the character style's, else the paragraph style's, within its size.
        Assert.Equal("Midanor Arial", Attr(doc, String.Format(r, "charStyle") & "w:rFonts/@w:ascii"))
        For Each name As String In {"w:rFonts/@w:ascii", "w:rFonts/@w:h-ansi", "w:rFonts/@w:fareast", "w:rFonts/@w:cs", "wx:font/@wx:val"}
            Assert.Equal("Midanor Arial", Attr(doc, String.Format(r, "heading") & name))
        Next
        ' Bold has no font, so the run falls back to Heading1's Arial.
        Assert.Equal("Midanor Arial", Attr(doc, String.Format(r, "bold") & "w:rFonts/@w:ascii"))
        ' Big's Times at 24pt is out of range, so no rFonts is added at all.
        Assert.Null(Attr(doc, String.Format(r, "big") & "w:rFonts/@w:ascii"))
        ' No style of its own: Normal's Times at 12pt applies.
        Assert.Equal("Midanor Times", Attr(doc, String.Format(r, "item") & "w:rFonts/@w:ascii"))

        ' The list's bullet font, and the styles' fonts where they lie within the range.
        Assert.Equal("Midanor Arial", Attr(doc, "//w:listPr/wx:font/@wx:val"))
        Assert.Equal("Midanor Times", Attr(doc, "//w:style[@w:styleId='Normal']/w:rPr/wx:font/@wx:val"))
        Assert.Equal("Midanor Arial", Attr(doc, "//w:style[@w:styleId='Heading1']/w:rPr/wx:font/@wx:val"))
        Assert.Equal("Times New Roman", Attr(doc, "//w:style[@w:styleId='Big']/w:rPr/wx:font/@wx:val"))
    End Sub

    <Fact>
    Public Sub ColourStaysWhenNotConvertedToBlack()
        LibCommon.fontSettings.convertColorToBlack = False
        Dim doc As Xml.XmlDocument = Convert(StyleSheet, "<w:p>" & Run("red", Fonts("Arial") & "<w:color w:val=""FF0000""/>") & "</w:p>")
        Assert.Equal("FF0000", Attr(doc, "//w:r/w:rPr/w:color/@w:val"))
        Assert.Equal("Midanor Arial", Attr(doc, "//w:r/w:rPr/w:rFonts/@w:ascii"))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub TableShadingTurnsToTheGreyOfTheSameLightness(convertTables As Boolean)
        ' Runs once with table conversion and once without.
        LibCommon.fontSettings.convertTables = convertTables
        Dim doc As Xml.XmlDocument = Convert(StyleSheet &
            "<w:style w:type=""table"" w:styleId=""Grid""><w:name w:val=""Grid""/><w:tblPr><w:shd w:val=""clear"" w:color=""auto"" w:fill=""00FF00""/></w:tblPr></w:style>",
            "<w:tbl><w:tblPr><w:shd w:val=""clear"" w:color=""auto"" w:fill=""336699""/></w:tblPr><w:tr><w:tc>" &
            "<w:tcPr><w:shd w:val=""pct20"" w:color=""000080"" w:fill=""FF0000"" wx:bgcolor=""FF0000""/></w:tcPr><w:p/></w:tc></w:tr></w:tbl>" &
            "<w:p><w:pPr><w:shd w:val=""clear"" w:color=""auto"" w:fill=""FF0000""/></w:pPr></w:p>")
        If convertTables Then
            ' Expected greys equal the lightness (max+min)/2 of each colour: 336699 gives
            ' (0x99+0x33)/2 = 0x66, so 666666; FF0000 gives 0x80 (127.5 rounded up); the pattern
            ' colour 000080 gives 0x40; the style's 00FF00 gives 808080.
            Assert.Equal("666666", Attr(doc, "//w:tbl/w:tblPr/w:shd/@w:fill"))
            Assert.Equal("auto", Attr(doc, "//w:tbl/w:tblPr/w:shd/@w:color"))
            Assert.Equal("808080", Attr(doc, "//w:tcPr/w:shd/@w:fill"))
            Assert.Equal("808080", Attr(doc, "//w:tcPr/w:shd/@wx:bgcolor"))
            Assert.Equal("404040", Attr(doc, "//w:tcPr/w:shd/@w:color"))
            Assert.Equal("808080", Attr(doc, "//w:style[@w:styleId='Grid']//w:shd/@w:fill"))
        Else
            Assert.Equal("336699", Attr(doc, "//w:tbl/w:tblPr/w:shd/@w:fill"))
            Assert.Equal("FF0000", Attr(doc, "//w:tcPr/w:shd/@w:fill"))
            Assert.Equal("00FF00", Attr(doc, "//w:style[@w:styleId='Grid']//w:shd/@w:fill"))
        End If
        ' Shading outside a table is no table shading.
        Assert.Equal("FF0000", Attr(doc, "//w:body/w:p/w:pPr/w:shd/@w:fill"))
    End Sub

    ''' <summary>
    ''' printPictures 1 leaves pictures out (slideText: wholly, else an empty shape of the same size),
    ''' 2 keeps them in grayscale (slideText has no say), 3 prints them as they are. A drawn shape
    ''' without image data is no picture.
    ''' </summary>
    <Theory>
    <InlineData(1, True, False, False, Nothing)>
    <InlineData(1, False, True, False, Nothing)>
    <InlineData(2, True, True, True, "t")>
    <InlineData(3, True, True, True, Nothing)>
    Public Sub PictureOptions(printPictures As Integer, slideText As Boolean, shapeKept As Boolean, imageKept As Boolean, grayscale As String)
        ' Cases: mode 1 with slideText drops the shape entirely, mode 1 without it keeps the shape
        ' but without image data, mode 2 keeps the image in grayscale ("t"), and mode 3 keeps it
        ' unchanged.
        LibCommon.fontSettings.printPictures = printPictures
        LibCommon.fontSettings.slideText = slideText
        Dim doc As Xml.XmlDocument = Convert(StyleSheet,
            "<w:p><w:r><w:t>before</w:t></w:r><w:r><w:pict><w:binData w:name=""wordml://1.png"">iVBORw0KGgo=</w:binData>" &
            "<v:shape id=""pic"" type=""#_x0000_t75"" style=""width:100pt;height:50pt""><v:imagedata src=""wordml://1.png"" o:title=""""/></v:shape></w:pict></w:r>" &
            "<w:r><w:pict><v:rect id=""box"" style=""width:20pt;height:20pt""/></w:pict></w:r><w:r><w:t>after</w:t></w:r></w:p>")
        Assert.Equal(shapeKept, doc.SelectSingleNode("//v:shape[@id='pic']", ns) IsNot Nothing)
        ' A kept shape keeps its size.
        If shapeKept Then Assert.Equal("width:100pt;height:50pt", Attr(doc, "//v:shape[@id='pic']/@style"))
        Assert.Equal(imageKept, doc.SelectSingleNode("//v:imagedata", ns) IsNot Nothing)
        Assert.Equal(imageKept, doc.SelectSingleNode("//w:binData", ns) IsNot Nothing)
        Assert.Equal(grayscale, Attr(doc, "//v:imagedata/@grayscale"))
        ' The rectangle has no imagedata, so it stays in every case. The runs before and after the
        ' pictures always keep their text.
        Assert.NotNull(doc.SelectSingleNode("//v:rect[@id='box']", ns))
        Assert.Equal(2, doc.SelectNodes("//w:t", ns).Count)
    End Sub
End Class
