' Stand-in for Outlook's MailItem (Microsoft.Office.Interop.Outlook): a mail of the stand-in store with
' its recipients and its body as plain text, as HTML or, once Word has edited it, as WordML. Outlook
' shows a plain-text body as HTML; Word shows and prints an HTML body as WordML, each text run in the
' font and size its CSS gives it (computed by AngleSharp.Css).
Imports AngleSharp.Css.Dom
Imports AngleSharp.Dom
Imports Word = Interop.Word

Namespace Interop.Outlook

    Partial Public Class MailItem
        Private Shared ReadOnly w As XNamespace = "http://schemas.microsoft.com/office/word/2003/wordml"
        Private Shared ReadOnly wx As XNamespace = "http://schemas.microsoft.com/office/word/2003/auxHint"
        ' Elements that begin a new paragraph.
        Private Shared ReadOnly blocks As String() = {"p", "div", "li", "h1", "h2", "h3", "h4", "h5", "h6", "pre", "tr", "br", "blockquote", "table"}

        Friend ReadOnly Store As [NameSpace]
        Private itemEntryID As String = ""
        Private insp As InspectorClass
        Private plainBody As String = ""
        Private html As String
        Private wordML As String

        Friend Sub New(ByVal session As [NameSpace])
            Store = session
        End Sub

        Public Property Subject As String = ""
        Public Property [To] As String = ""
        Public Property CC As String = ""
        Public Property BCC As String = ""

        ''' <summary>
        ''' True for a mail that was sent or received, False for one being written.
        ''' </summary>
        Public Property Sent As Boolean

        Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatPlain

        ''' <summary>
        ''' Empty until the item is saved.
        ''' </summary>
        Public ReadOnly Property EntryID As String
            Get
                Return itemEntryID
            End Get
        End Property

        ''' <summary>
        ''' The text of the mail; setting it makes a plain-text mail.
        ''' </summary>
        Public Property Body As String
            Get
                Return plainBody
            End Get
            Set(ByVal value As String)
                plainBody = value
                html = Nothing
                wordML = Nothing
                BodyFormat = OlBodyFormat.olFormatPlain
            End Set
        End Property

        ''' <summary>
        ''' The body as HTML, also for a plain-text mail; setting it makes an HTML mail.
        ''' </summary>
        Public Property HTMLBody As String
            Get
                If wordML IsNot Nothing Then Return WordMLToHtml(wordML)
                If BodyFormat = OlBodyFormat.olFormatPlain Then Return PlainToHtml(plainBody)
                Return html
            End Get
            Set(ByVal value As String)
                html = value
                wordML = Nothing
                BodyFormat = OlBodyFormat.olFormatHTML
                plainBody = mshtml.HTMLDocument.Parse(value).Body.TextContent
            End Set
        End Property

        Public ReadOnly Property GetInspector As Inspector
            Get
                If insp Is Nothing Then
                    insp = New InspectorClass(Me)
                    Store.App.Inspectors.Add(insp)
                End If
                Return insp
            End Get
        End Property

        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            GetInspector.Activate()
        End Sub

        ''' <summary>
        ''' Saves the item in the store, with what Word holds of it when it is open in Word.
        ''' </summary>
        Public Sub Save()
            If insp IsNot Nothing AndAlso insp.EditedBody() IsNot Nothing Then wordML = insp.EditedBody()
            If itemEntryID.Length = 0 Then itemEntryID = Guid.NewGuid().ToString("N").ToUpperInvariant()
            Store.Store(Me)
        End Sub

        Public Sub Close(ByVal SaveMode As OlInspectorClose)
            If insp IsNot Nothing Then
                insp.Close(SaveMode)
            ElseIf SaveMode = OlInspectorClose.olSave Then
                Save()
            End If
        End Sub

        Public Sub Delete()
            If insp IsNot Nothing Then insp.Close(OlInspectorClose.olDiscard)
            Store.Remove(Me)
        End Sub

        ''' <summary>
        ''' A saved copy of the item.
        ''' </summary>
        Public Function Copy() As Object
            Dim duplicate As New MailItem(Store)
            duplicate.ReadFields(Fields())
            duplicate.Save()
            Return duplicate
        End Function

        ''' <summary>
        ''' Prints the item through Word, as Outlook 2007 and later do.
        ''' </summary>
        Public Sub PrintOut()
            Dim content As New Xml.XmlDocument With {.XmlResolver = Nothing}
            content.LoadXml(WordBody())
            Dim doc As New Word.Document(Store.App.WordApplication, Subject, content)
            doc.PrintOut()
        End Sub

        Friend Sub Closed()
            insp = Nothing
        End Sub

        Friend Function WordBody() As String
            If wordML IsNot Nothing Then Return wordML
            Return HtmlToWordML(HTMLBody)
        End Function

        ''' <summary>
        ''' The item's fields as XML, which is what a .msg file of this stand-in holds.
        ''' </summary>
        Friend Function Fields() As XElement
            Return New XElement("msg", New XElement("Subject", Subject), New XElement("To", [To]), New XElement("CC", CC), New XElement("BCC", BCC),
                                New XElement("Sent", Sent), New XElement("BodyFormat", CInt(BodyFormat)), New XElement("Body", plainBody),
                                If(html Is Nothing, Nothing, New XElement("HTMLBody", html)), If(wordML Is Nothing, Nothing, New XElement("WordML", wordML)))
        End Function

        Friend Sub ReadFields(ByVal msg As XElement)
            Subject = CStr(msg.Element("Subject"))
            [To] = CStr(msg.Element("To"))
            CC = CStr(msg.Element("CC"))
            BCC = CStr(msg.Element("BCC"))
            Sent = CBool(msg.Element("Sent"))
            BodyFormat = CType(CInt(msg.Element("BodyFormat")), OlBodyFormat)
            plainBody = CStr(msg.Element("Body"))
            html = CStr(msg.Element("HTMLBody"))
            wordML = CStr(msg.Element("WordML"))
        End Sub

#Region "Conversions of the body"

        ''' <summary>
        ''' As Outlook gives a plain-text mail as HTML: a paragraph a line, in the small font size.
        ''' </summary>
        Private Shared Function PlainToHtml(ByVal text As String) As String
            Dim lines As String() = text.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            Return "<html><head></head><body><!-- Converted from text/plain format -->" &
                   String.Concat(lines.Select(Function(line) "<p><font size=2>" & Net.WebUtility.HtmlEncode(line) & "</font></p>")) & "</body></html>"
        End Function

        ''' <summary>
        ''' A paragraph for each block of text, a run for each text, with its computed font family
        ''' (the first one named) and size.
        ''' </summary>
        Private Shared Function HtmlToWordML(ByVal source As String) As String
            Dim doc As IDocument = mshtml.HTMLDocument.Parse(source)
            Dim body As New XElement(w + "body")
            Dim paragraph As XElement = Nothing
            For Each node As INode In doc.Body.GetDescendants()
                If TypeOf node Is IElement AndAlso blocks.Contains(node.NodeName.ToLowerInvariant()) Then
                    paragraph = Nothing
                ElseIf node.NodeType = NodeType.Text AndAlso node.TextContent.Trim().Length > 0 AndAlso Not {"style", "script"}.Contains(node.ParentElement.LocalName) Then
                    If paragraph Is Nothing Then
                        paragraph = New XElement(w + "p")
                        body.Add(paragraph)
                    End If
                    Dim style As ICssStyleDeclaration = doc.DefaultView.GetComputedStyle(node.ParentElement)
                    Dim font As String = style.GetPropertyValue("font-family").Split(","c)(0).Trim(" "c, """"c, "'"c)
                    If font.Length = 0 Then font = "Times New Roman"
                    Dim halfPoints As Integer = CInt(Math.Round(PointsOf(style.GetPropertyValue("font-size")) * 2))
                    paragraph.Add(New XElement(w + "r",
                        New XElement(w + "rPr",
                            New XElement(w + "rFonts", New XAttribute(w + "ascii", font), New XAttribute(w + "h-ansi", font), New XAttribute(w + "cs", font)),
                            New XElement(wx + "font", New XAttribute(wx + "val", font)),
                            New XElement(w + "sz", New XAttribute(w + "val", halfPoints)),
                            New XElement(w + "sz-cs", New XAttribute(w + "val", halfPoints))),
                        New XElement(w + "t", New XAttribute(XNamespace.Xml + "space", "preserve"), System.Text.RegularExpressions.Regex.Replace(node.TextContent, "\s+", " "))))
                End If
            Next
            If Not body.HasElements Then body.Add(New XElement(w + "p"))
            Return New XDocument(New XProcessingInstruction("mso-application", "progid=""Word.Document"""),
                                 New XElement(w + "wordDocument", New XAttribute(XNamespace.Xmlns + "w", w.NamespaceName), New XAttribute(XNamespace.Xmlns + "wx", wx.NamespaceName), body)).ToString()
        End Function

        ' A computed CSS size in points: "16px" is 12, "10pt" is 10; none is the browser's 12.
        Private Shared Function PointsOf(ByVal cssSize As String) As Double
            If cssSize.EndsWith("px") Then Return Double.Parse(cssSize.Replace("px", ""), Globalization.CultureInfo.InvariantCulture) * 0.75
            If cssSize.EndsWith("pt") Then Return Double.Parse(cssSize.Replace("pt", ""), Globalization.CultureInfo.InvariantCulture)
            Return 12
        End Function

        ''' <summary>
        ''' A paragraph for each Word paragraph, a span in its font and size for each run.
        ''' </summary>
        Private Shared Function WordMLToHtml(ByVal source As String) As String
            Dim html As New System.Text.StringBuilder("<html><head></head><body>")
            For Each paragraph As XElement In XDocument.Parse(source).Descendants(w + "p")
                html.Append("<p>")
                For Each run As XElement In paragraph.Descendants(w + "r")
                    Dim fonts As XElement = run.Descendants(w + "rFonts").FirstOrDefault()
                    Dim size As XElement = run.Descendants(w + "sz").FirstOrDefault()
                    Dim style As String = If(fonts Is Nothing, "", "font-family:'" & CStr(fonts.Attribute(w + "ascii")) & "';") & If(size Is Nothing, "", "font-size:" & (CInt(size.Attribute(w + "val")) / 2).ToString(Globalization.CultureInfo.InvariantCulture) & "pt")
                    html.Append("<span style=""" & style & """>" & Net.WebUtility.HtmlEncode(String.Concat(run.Elements(w + "t").Select(Function(t) t.Value))) & "</span>")
                Next
                html.Append("</p>")
            Next
            Return html.Append("</body></html>").ToString()
        End Function

#End Region

    End Class

End Namespace
