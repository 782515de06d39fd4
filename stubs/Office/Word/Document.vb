' Stand-in for Microsoft.Office.Interop.Word documents: each document is a WordML (Word 2003 XML)
' file held in memory. Positions count as Word counts them in the main story: one per character of
' the text runs and one per paragraph mark.
Imports System.IO
Imports System.Xml

Namespace Interop.Word

    Partial Public Class Documents
        Private ReadOnly app As Application
        Private ReadOnly docs As New List(Of Document)
        Private newCount As Integer

        Friend Sub New(ByVal application As Application)
            app = application
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return docs.Count
            End Get
        End Property

        ''' <summary>
        ''' Opens a WordML file; a visible document becomes the active one.
        ''' </summary>
        Public Function Open(ByVal FileName As Object, Optional ByVal Visible As Object = True) As Document
            Dim content As New XmlDocument With {.PreserveWhitespace = True, .XmlResolver = Nothing}
            ' Only WordML (XML) files can be opened here, and this load throws on any file that is
            ' not XML, whereas Word also opens its binary and other formats.
            content.Load(CStr(FileName))
            Dim doc As New Document(app, Path.GetFullPath(CStr(FileName)), content)
            Attach(doc, CBool(Visible))
            app.RecentFiles.Remember(doc.FullName)
            Return doc
        End Function

        ''' <summary>
        ''' A new empty document, named Document1, Document2, ...
        ''' </summary>
        Public Function Add() As Document
            newCount += 1
            Dim content As New XmlDocument With {.PreserveWhitespace = True}
            content.LoadXml("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><?mso-application progid=""Word.Document""?>" &
                            "<w:wordDocument xmlns:w=""" & Document.WordNs & """ xmlns:wx=""" & Document.AuxNs & """><w:body><w:p/></w:body></w:wordDocument>")
            Dim doc As New Document(app, "Document" & newCount, content)
            Attach(doc, True)
            Return doc
        End Function

        Friend Sub Attach(ByVal doc As Document, ByVal visible As Boolean)
            doc.Visible = visible
            docs.Add(doc)
            If visible Then app.SetActive(doc)
        End Sub

        Friend Sub Remove(ByVal doc As Document)
            docs.Remove(doc)
        End Sub

        Friend Function LastVisible() As Document
            Return docs.LastOrDefault(Function(d) d.Visible)
        End Function
    End Class

    Partial Public Class Document
        Friend Const WordNs As String = "http://schemas.microsoft.com/office/word/2003/wordml"
        Friend Const AuxNs As String = "http://schemas.microsoft.com/office/word/2003/auxHint"
        Private Shared ReadOnly protections As String() = {"trackedChanges", "comments", "forms", "readOnly"}

        Private ReadOnly app As Application
        Private ReadOnly ns As XmlNamespaceManager
        Private docFullName As String
        Private envelope As MailEnvelope
        Friend ReadOnly Content As XmlDocument
        Friend ReadOnly DocWindow As Window
        Friend Visible As Boolean

        ''' <summary>
        ''' A document of the application holding the WordML content; fullName is its file, or
        ''' only a name while it was never saved. Documents.Open and Add make and list them.
        ''' </summary>
        Public Sub New(ByVal application As Application, ByVal fullName As String, ByVal wordML As XmlDocument)
            app = application
            docFullName = fullName
            Content = wordML
            ns = New XmlNamespaceManager(wordML.NameTable)
            ns.AddNamespace("w", WordNs)
            ns.AddNamespace("wx", AuxNs)
            DocWindow = New Window(Me)
        End Sub

        Public Property Kind As WdDocumentKind = WdDocumentKind.wdDocumentNotSpecified

        Public ReadOnly Property Application As Application
            Get
                Return app
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return docFullName
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return FileNameOf(docFullName)
            End Get
        End Property

        ''' <summary>
        ''' The e-mail envelope of a document that is an e-mail message; its Item is the message.
        ''' </summary>
        Public ReadOnly Property MailEnvelope As MailEnvelope
            Get
                If envelope Is Nothing Then envelope = New MailEnvelope
                Return envelope
            End Get
        End Property

        Public Sub Activate()
            app.SetActive(Me)
        End Sub

        ''' <summary>
        ''' Writes the document as WordML (the only format of this stand-in) and makes the new file
        ''' the document's file.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As Object, Optional ByVal FileFormat As Object = WdSaveFormat.wdFormatXML)
            ' FileFormat is ignored, so the file is always written as WordML, whereas Word writes
            ' the format that is asked for.
            Content.Save(CStr(FileName))
            docFullName = Path.GetFullPath(CStr(FileName))
            app.RecentFiles.Remember(docFullName)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = False)
            ' SaveChanges is read as a Boolean, so wdPromptToSaveChanges (-2) saves at once
            ' without asking, where Word would prompt the user first.
            If CBool(SaveChanges) Then Content.Save(docFullName)
            app.Documents.Remove(Me)
            app.Closed(Me)
        End Sub

        ''' <summary>
        ''' The protection enforced in the document settings (w:docPr/w:documentProtection).
        ''' </summary>
        Public ReadOnly Property ProtectionType As WdProtectionType
            Get
                Dim protection As XmlElement = CType(Content.SelectSingleNode("//w:docPr/w:documentProtection[@w:enforcement='on' or @w:enforcement='1']", ns), XmlElement)
                If protection Is Nothing Then Return WdProtectionType.wdNoProtection
                Return CType(Array.IndexOf(protections, protection.GetAttribute("edit", WordNs)), WdProtectionType)
            End Get
        End Property

        Public Sub Unprotect(Optional ByVal Password As Object = Nothing)
            ' Password is ignored, and every protection element is removed whether it is enforced
            ' or not, whereas Word raises an error when the password given does not match.
            For Each protection As XmlNode In Content.SelectNodes("//w:docPr/w:documentProtection", ns)
                protection.ParentNode.RemoveChild(protection)
            Next
        End Sub

        ''' <summary>
        ''' The range Start..End of the main story; without arguments the whole story.
        ''' </summary>
        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Return New Range(Me, If(Start Is Nothing, 0, CInt(Start)), If([End] Is Nothing, StoryLength(), CInt([End])))
        End Function

        Public Sub PrintOut(Optional ByVal Background As Object = Nothing)
            ' Background is ignored, and the job is written to a file through
            ' PrinterStandIn.Printer instead of going to a printer.
            PrinterStandIn.Printer.PrintJob(Name, Content.OuterXml)
        End Sub

        Friend Shared Function FileNameOf(ByVal fullName As String) As String
            Return Path.GetFileName(fullName.Replace("\", "/"))
        End Function

#Region "WordML main story"

        ''' <summary>
        ''' A run (w:r, its text's length) or a paragraph mark (w:p, length 1) at a position.
        ''' </summary>
        Friend Class Piece
            Public Node As XmlElement
            Public Start, Length As Integer
        End Class

        Friend Function Pieces() As List(Of Piece)
            Dim list As New List(Of Piece)
            Dim body As XmlNode = Content.SelectSingleNode("/w:wordDocument/w:body", ns)
            If body IsNot Nothing Then AddPieces(body, list, 0)
            Return list
        End Function

        Private Function AddPieces(ByVal parent As XmlNode, ByVal list As List(Of Piece), ByVal pos As Integer) As Integer
            For Each child As XmlNode In parent.ChildNodes
                If TypeOf child Is XmlElement Then
                    If IsWord(child, "r") Then
                        list.Add(New Piece With {.Node = CType(child, XmlElement), .Start = pos, .Length = RunText(child).Length})
                        pos += list(list.Count - 1).Length
                    Else
                        pos = AddPieces(child, list, pos)
                        If IsWord(child, "p") Then
                            list.Add(New Piece With {.Node = CType(child, XmlElement), .Start = pos, .Length = 1})
                            pos += 1
                        End If
                    End If
                End If
            Next
            Return pos
        End Function

        Friend Shared Function IsWord(ByVal node As XmlNode, ByVal localName As String) As Boolean
            Return node.NamespaceURI = WordNs AndAlso node.LocalName = localName
        End Function

        Private Function RunText(ByVal run As XmlNode) As String
            Return String.Concat(run.SelectNodes("w:t", ns).Cast(Of XmlNode)().Select(Function(t) t.InnerText))
        End Function

        Friend Function StoryLength() As Integer
            Dim list As List(Of Piece) = Pieces()
            Return If(list.Count = 0, 0, list(list.Count - 1).Start + list(list.Count - 1).Length)
        End Function

        ''' <summary>
        ''' Splits the run holding pos, so that a run starts at pos.
        ''' </summary>
        Friend Sub SplitAt(ByVal pos As Integer)
            For Each p As Piece In Pieces()
                If IsWord(p.Node, "r") AndAlso p.Start < pos AndAlso pos < p.Start + p.Length Then
                    Dim second As XmlElement = CType(p.Node.CloneNode(True), XmlElement)
                    KeepText(p.Node, 0, pos - p.Start)
                    KeepText(second, pos - p.Start, p.Length)
                    p.Node.ParentNode.InsertAfter(second, p.Node)
                    Exit Sub
                End If
            Next
        End Sub

        ' Keeps the characters fromPos..toPos of a run's text, over its w:t elements.
        Private Sub KeepText(ByVal run As XmlElement, ByVal fromPos As Integer, ByVal toPos As Integer)
            Dim offset As Integer = 0
            For Each t As XmlNode In run.SelectNodes("w:t", ns).Cast(Of XmlNode)().ToList()
                Dim text As String = t.InnerText
                Dim a As Integer = Math.Max(fromPos - offset, 0), b As Integer = Math.Min(toPos - offset, text.Length)
                If b > a Then t.InnerText = text.Substring(a, b - a) Else run.RemoveChild(t)
                offset += text.Length
            Next
        End Sub

        ''' <summary>
        ''' The runs lying in start..end, split at both ends first.
        ''' </summary>
        Friend Function RunsIn(ByVal start As Integer, ByVal [end] As Integer) As List(Of XmlElement)
            SplitAt(start)
            SplitAt([end])
            Return Pieces().Where(Function(p) IsWord(p.Node, "r") AndAlso p.Start >= start AndAlso p.Start + p.Length <= [end] AndAlso (p.Length > 0 OrElse p.Start < [end])).Select(Function(p) p.Node).ToList()
        End Function

        Friend Sub SetRunFont(ByVal run As XmlElement, ByVal fontName As String)
            Dim rPr As XmlElement = Child(run, "rPr", WordNs, Nothing)
            Dim rFonts As XmlElement = Child(rPr, "rFonts", WordNs, rPr.SelectSingleNode("w:rStyle", ns))
            rFonts.SetAttribute("ascii", WordNs, fontName)
            rFonts.SetAttribute("h-ansi", WordNs, fontName)
            Child(rPr, "font", AuxNs, rFonts).SetAttribute("val", AuxNs, fontName)
        End Sub

        ' The child element, made after "after" (or first) when missing.
        Private Function Child(ByVal parent As XmlElement, ByVal localName As String, ByVal nsUri As String, ByVal after As XmlNode) As XmlElement
            Dim found As XmlElement = parent.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(e) e.LocalName = localName AndAlso e.NamespaceURI = nsUri)
            If found Is Nothing Then
                found = Content.CreateElement(If(nsUri = WordNs, "w", "wx"), localName, nsUri)
                If after Is Nothing Then parent.PrependChild(found) Else parent.InsertAfter(found, after)
            End If
            Return found
        End Function

        ''' <summary>
        ''' Replaces the paragraphs and tables touched by start..end with the body of a WordML file.
        ''' </summary>
        Friend Sub ReplaceWithFile(ByVal start As Integer, ByVal [end] As Integer, ByVal fileName As String)
            Dim inserted As New XmlDocument With {.PreserveWhitespace = True, .XmlResolver = Nothing}
            inserted.Load(fileName)
            Dim blocksXPath As String = "/w:wordDocument/w:body//*[(self::w:p or self::w:tbl) and not(ancestor::w:p) and not(ancestor::w:tbl)]"
            Dim insertedNs As New XmlNamespaceManager(inserted.NameTable)
            insertedNs.AddNamespace("w", WordNs)
            Dim list As List(Of Piece) = Pieces()
            Dim touched As New List(Of XmlNode)
            For Each block As XmlNode In Content.SelectNodes(blocksXPath, ns)
                Dim inBlock As List(Of Piece) = list.Where(Function(p) p.Node Is block OrElse IsInside(p.Node, block)).ToList()
                If inBlock.Count > 0 AndAlso inBlock.Last().Start + 1 > start AndAlso inBlock.First().Start < Math.Max([end], start + 1) Then touched.Add(block)
            Next
            If touched.Count = 0 Then Exit Sub
            For Each block As XmlNode In inserted.SelectNodes(blocksXPath, insertedNs)
                touched(0).ParentNode.InsertBefore(Content.ImportNode(block, True), touched(0))
            Next
            For Each block As XmlNode In touched
                block.ParentNode.RemoveChild(block)
            Next
        End Sub

        Private Shared Function IsInside(ByVal node As XmlNode, ByVal ancestor As XmlNode) As Boolean
            Dim parent As XmlNode = node.ParentNode
            While parent IsNot Nothing
                If parent Is ancestor Then Return True
                parent = parent.ParentNode
            End While
            Return False
        End Function

        ''' <summary>
        ''' Prints only start..end: the runs inside it and the paragraphs holding them.
        ''' </summary>
        Friend Sub PrintPart(ByVal start As Integer, ByVal [end] As Integer)
            Excerpt(start, [end]).PrintOut()
        End Sub

        ''' <summary>
        ''' A copy of the document holding only start..end.
        ''' </summary>
        Friend Function Excerpt(ByVal start As Integer, ByVal [end] As Integer) As Document
            Dim part As New Document(app, docFullName, CType(Content.CloneNode(True), XmlDocument))
            Dim keep As List(Of XmlElement) = part.RunsIn(start, [end])
            For Each p As Piece In part.Pieces()
                If IsWord(p.Node, "r") AndAlso Not keep.Contains(p.Node) Then
                    p.Node.ParentNode.RemoveChild(p.Node)
                ElseIf IsWord(p.Node, "p") AndAlso Not (p.Start >= start AndAlso p.Start < [end]) AndAlso p.Node.SelectSingleNode(".//w:r", part.ns) Is Nothing Then
                    p.Node.ParentNode.RemoveChild(p.Node)
                End If
            Next
            Return part
        End Function

#End Region
    End Class

    Partial Public Class MailEnvelope
        Public Property Item As Object
    End Class

    Partial Public Class Range
        Private ReadOnly doc As Document

        Friend Sub New(ByVal document As Document, ByVal rangeStart As Integer, ByVal rangeEnd As Integer)
            doc = document
            Start = rangeStart
            [End] = rangeEnd
        End Sub

        Public Property Start As Integer
        Public Property [End] As Integer

        Public ReadOnly Property Font As Font
            Get
                Return New Font(doc, Me)
            End Get
        End Property

        Public Sub Collapse(Optional ByVal Direction As Object = WdCollapseDirection.wdCollapseStart)
            If CType(Direction, WdCollapseDirection) = WdCollapseDirection.wdCollapseStart Then [End] = Start Else Start = [End]
        End Sub

        ''' <summary>
        ''' The range as a WordML document; the whole story gives the document as it is now.
        ''' </summary>
        Public ReadOnly Property XML(Optional ByVal DataOnly As Boolean = False) As String
            Get
                ' DataOnly is ignored, so the result always carries the full WordML markup of the
                ' excerpt.
                Return doc.Excerpt(Start, [End]).Content.OuterXml
            End Get
        End Property

        ''' <summary>
        ''' Puts the body of a WordML file in place of the range.
        ''' </summary>
        Public Sub InsertFile(ByVal FileName As String, Optional ByVal Range As Object = Nothing, Optional ByVal ConfirmConversions As Object = Nothing, Optional ByVal Link As Object = Nothing, Optional ByVal Attachment As Object = Nothing)
            ' Word inserts the file at the range, but here every whole paragraph and table touched
            ' by the range is replaced. The Range, ConfirmConversions, Link and Attachment
            ' arguments are ignored.
            doc.ReplaceWithFile(Start, [End], FileName)
        End Sub
    End Class

    Partial Public Class Font
        Private ReadOnly doc As Document
        Private ReadOnly fontRange As Range

        Friend Sub New(ByVal document As Document, ByVal range As Range)
            doc = document
            fontRange = range
        End Sub

        ''' <summary>
        ''' Gives every text run in the range this font.
        ''' </summary>
        Public WriteOnly Property Name As String
            Set(ByVal value As String)
                ' Name can only be set in this stub; in Word, Font.Name can also be read.
                For Each run As XmlElement In doc.RunsIn(fontRange.Start, fontRange.End)
                    doc.SetRunFont(run, value)
                Next
            End Set
        End Property
    End Class

    Partial Public Class Selection
        Private ReadOnly doc As Document

        Friend Sub New(ByVal document As Document)
            doc = document
        End Sub

        Public Property Start As Integer
        Public Property [End] As Integer

        ''' <summary>
        ''' True when the selection was made backwards, so the caret is at its start.
        ''' </summary>
        Public Property StartIsActive As Boolean

        Public Sub SetRange(ByVal Start As Integer, ByVal [End] As Integer)
            Me.Start = Start
            Me.End = [End]
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(doc, Start, [End])
            End Get
        End Property
    End Class

End Namespace
