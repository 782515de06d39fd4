' Stand-in additions for the Outlook stand-in (see stubs/Outlook): CommandBars.OnUpdate of
' Microsoft.Office.Core, and the e-mail documents that Word, as Outlook's e-mail editor, holds for a
' mail window (Interop.Word).
Namespace Microsoft.Office.Core

    Partial Public Class CommandBars
        ''' <summary>
        ''' Office raises it whenever the state of the bars may have changed, e.g. after a window of
        ''' the host came to the front.
        ''' </summary>
        Public Event OnUpdate()

        Public Sub RaiseOnUpdate()
            RaiseEvent OnUpdate()
        End Sub
    End Class

End Namespace

Namespace Interop.Word

    Partial Public Class Documents
        ''' <summary>
        ''' The body of a mail opened in Word for a mail window: an e-mail document whose envelope
        ''' holds the mail item. It becomes the active document when the window is activated.
        ''' </summary>
        Public Function AddMail(ByVal wordML As String, ByVal name As String, ByVal mailItem As Object) As Document
            Dim content As New Xml.XmlDocument With {.PreserveWhitespace = True, .XmlResolver = Nothing}
            content.LoadXml(wordML)
            Dim doc As New Document(app, name, content) With {.Kind = WdDocumentKind.wdDocumentEmail}
            doc.MailEnvelope.Item = mailItem
            Attach(doc, False)
            Return doc
        End Function
    End Class

    Partial Public Class Document
        ''' <summary>
        ''' The document as it is now, as WordML.
        ''' </summary>
        Public ReadOnly Property WordML As String
            Get
                Return Content.OuterXml
            End Get
        End Property
    End Class

End Namespace
