' Stand-in for MSHTML (Microsoft.mshtml): an HTML document written from a string, its elements with
' their attributes and inline styles, and its style sheets with their rules. The work is handed on to
' AngleSharp and AngleSharp.Css. As in MSHTML, a style property that is not set reads as Nothing.
Imports AngleSharp
Imports AngleSharp.Css.Dom
Imports AngleSharp.Dom
Imports AngleSharp.Html.Parser

Namespace mshtml

    Partial Public Interface IHTMLDocument2
        Sub write(ByVal ParamArray psarray() As Object)
        Sub close()
        ReadOnly Property body As IHTMLElement
        ReadOnly Property all As IHTMLElementCollection
        ReadOnly Property styleSheets As IHTMLStyleSheetsCollection
    End Interface

    ''' <summary>
    ''' The document: what write gives is parsed when close is called.
    ''' </summary>
    Partial Public Class HTMLDocument
        Implements IHTMLDocument2

        Private ReadOnly written As New System.Text.StringBuilder
        Private doc As IDocument

        Public Sub write(ByVal ParamArray psarray() As Object) Implements IHTMLDocument2.write
            For Each part As Object In psarray
                written.Append(CStr(part))
            Next
        End Sub

        Public Sub close() Implements IHTMLDocument2.close
            doc = Parse(written.ToString())
        End Sub

        ''' <summary>
        ''' An HTML document with its style sheets and the styles that CSS gives its elements.
        ''' </summary>
        Friend Shared Function Parse(ByVal source As String) As IDocument
            Return BrowsingContext.[New](Configuration.Default.WithCss()).GetService(Of IHtmlParser)().ParseDocument(source)
        End Function

        Public ReadOnly Property body As IHTMLElement Implements IHTMLDocument2.body
            Get
                Return New IHTMLElement(doc.Body)
            End Get
        End Property

        Public ReadOnly Property all As IHTMLElementCollection Implements IHTMLDocument2.all
            Get
                Return New IHTMLElementCollection(doc.All)
            End Get
        End Property

        Public ReadOnly Property styleSheets As IHTMLStyleSheetsCollection Implements IHTMLDocument2.styleSheets
            Get
                Return New IHTMLStyleSheetsCollection(doc.StyleSheets)
            End Get
        End Property
    End Class

    Partial Public Class IHTMLElementCollection
        Inherits List(Of IHTMLElement)

        Friend Sub New(ByVal found As IEnumerable(Of IElement))
            MyBase.New(found.Select(Function(e) New IHTMLElement(e)))
        End Sub
    End Class

    Partial Public Class IHTMLElement
        Private ReadOnly element As IElement

        Friend Sub New(ByVal node As IElement)
            element = node
        End Sub

        ''' <summary>
        ''' Upper case, as MSHTML gives it: "FONT", "P".
        ''' </summary>
        Public ReadOnly Property tagName As String
            Get
                Return element.LocalName.ToUpperInvariant()
            End Get
        End Property

        Public ReadOnly Property className As String
            Get
                Return element.ClassName
            End Get
        End Property

        Public ReadOnly Property parentElement As IHTMLElement
            Get
                If element.ParentElement Is Nothing Then Return Nothing
                Return New IHTMLElement(element.ParentElement)
            End Get
        End Property

        ''' <summary>
        ''' The attribute's value, or Nothing when the element has no such attribute.
        ''' </summary>
        Public Function getAttribute(ByVal strAttributeName As String, Optional ByVal lFlags As Integer = 0) As Object
            Return element.GetAttribute(strAttributeName)
        End Function

        Public Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object, Optional ByVal lFlags As Integer = 1)
            element.SetAttribute(strAttributeName, CStr(AttributeValue))
        End Sub

        ''' <summary>
        ''' The inline style; a change is written back into the style attribute.
        ''' </summary>
        Public ReadOnly Property style As IHTMLStyle
            Get
                Return New IHTMLStyle(element.GetStyle())
            End Get
        End Property

        Public ReadOnly Property outerHTML As String
            Get
                Return element.OuterHtml
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The font properties of a CSS declaration block, shared by inline styles and rules.
    ''' </summary>
    Partial Public MustInherit Class CssFontStyle
        Private ReadOnly declaration As ICssStyleDeclaration

        Friend Sub New(ByVal block As ICssStyleDeclaration)
            declaration = block
        End Sub

        Public Property fontFamily As String
            Get
                Return ValueOrNothing("font-family")
            End Get
            Set(ByVal value As String)
                declaration.SetProperty("font-family", value)
            End Set
        End Property

        Public ReadOnly Property fontSize As Object
            Get
                Return ValueOrNothing("font-size")
            End Get
        End Property

        Private Function ValueOrNothing(ByVal name As String) As String
            Dim value As String = declaration.GetPropertyValue(name)
            If String.IsNullOrEmpty(value) Then Return Nothing
            Return value
        End Function
    End Class

    Partial Public Class IHTMLStyle
        Inherits CssFontStyle

        Friend Sub New(ByVal block As ICssStyleDeclaration)
            MyBase.New(block)
        End Sub
    End Class

    Partial Public Class IHTMLRuleStyle
        Inherits CssFontStyle

        Friend Sub New(ByVal block As ICssStyleDeclaration)
            MyBase.New(block)
        End Sub
    End Class

    Partial Public Class IHTMLStyleSheetsCollection
        Inherits List(Of IHTMLStyleSheet)

        Friend Sub New(ByVal list As IStyleSheetList)
            MyBase.New(list.OfType(Of ICssStyleSheet)().Select(Function(sheet) New IHTMLStyleSheet(sheet)))
        End Sub
    End Class

    Partial Public Class IHTMLStyleSheet
        Private ReadOnly sheet As ICssStyleSheet

        Friend Sub New(ByVal cssSheet As ICssStyleSheet)
            sheet = cssSheet
        End Sub

        ''' <summary>
        ''' The style rules (other rules, such as @page, are left out as MSHTML's rules collection does).
        ''' </summary>
        Public ReadOnly Property rules As IHTMLStyleSheetRulesCollection
            Get
                Return New IHTMLStyleSheetRulesCollection(sheet.Rules.OfType(Of ICssStyleRule)())
            End Get
        End Property

        ''' <summary>
        ''' The sheet as text, with every change made through its rules.
        ''' </summary>
        Public ReadOnly Property cssText As String
            Get
                Return sheet.ToCss()
            End Get
        End Property
    End Class

    Partial Public Class IHTMLStyleSheetRulesCollection
        Inherits List(Of IHTMLStyleSheetRule)

        Friend Sub New(ByVal styleRules As IEnumerable(Of ICssStyleRule))
            MyBase.New(styleRules.Select(Function(r) New IHTMLStyleSheetRule(r)))
        End Sub
    End Class

    Partial Public Class IHTMLStyleSheetRule
        Private ReadOnly rule As ICssStyleRule

        Friend Sub New(ByVal cssRule As ICssStyleRule)
            rule = cssRule
        End Sub

        Public ReadOnly Property selectorText As String
            Get
                Return rule.SelectorText
            End Get
        End Property

        Public ReadOnly Property style As IHTMLRuleStyle
            Get
                Return New IHTMLRuleStyle(rule.Style)
            End Get
        End Property
    End Class

End Namespace
