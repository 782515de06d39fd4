Imports Outlook = Interop.Outlook
Imports Word = Interop.Word

Partial Public Class Connect

    ''' <summary>
    ''' The ribbon's print (Outlook 2007 and later); Nothing means the active inspector. A copy of
    ''' the mail gets the eco fonts through MSHTML: the rules of its style sheets, its font elements
    ''' and its inline styles. A plain-text body is taken as HTML, in the plain-text mail font. The
    ''' copy is printed from its own window, where the print buttons are hidden, and is deleted at
    ''' the next window activation (RemovePrintedMailItems).
    ''' </summary>
    Public Sub ProcessAndPrint(ByVal WithDialog As Boolean, ByVal processInspector As Outlook.Inspector)
        Dim baseInspector As Outlook.Inspector = processInspector
        Dim newItem As Outlook.MailItem = Nothing
        Dim oInsp As Outlook.Inspector = Nothing
        Dim ruleStyles As New List(Of mshtml.IHTMLRuleStyle)
        Dim cssText As String = ""

        ixneBex.LibCommon.mFonts.installMidaNors()
        ' As in ProcessAndPrintOutlook2003: cancelling the options dialog prints nothing.
        If WithDialog And ixneBex.LibCommon.fontSettings.savingsDialog Then
            ixneBex.LibCommon.fontSettings.readSaveOptionsSettings()
            If New ixneBex.SaveOptionsSettings().ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Return
            End If
        End If
        If baseInspector Is Nothing Then baseInspector = OutlookApp.ActiveInspector

        Try
            Dim foundMailItem As Outlook.MailItem = CType(baseInspector.CurrentItem, Outlook.MailItem)
            plainText = (foundMailItem.BodyFormat = Outlook.OlBodyFormat.olFormatPlain)
            newItem = CType(foundMailItem.Copy(), Outlook.MailItem)
            htmlDocument = New mshtml.HTMLDocument
            htmlDocument.write(newItem.HTMLBody)
            htmlDocument.close()

            ' All rules are listed first, so that the normal style is known as the default of the
            ' rules and elements that name no font or size of their own.
            styleSheetsRules = New Microsoft.VisualBasic.Collection
            For Each sheet As mshtml.IHTMLStyleSheet In htmlDocument.styleSheets
                For Each rule As mshtml.IHTMLStyleSheetRule In sheet.rules
                    oStyleSheetStyle = New clsStyleSheetRuleStyle
                    oStyleSheetStyle.styleName = rule.selectorText
                    oStyleSheetStyle.fontName = ""
                    If Not rule.style.fontFamily Is Nothing Then oStyleSheetStyle.fontName = getCleanFontName(rule.style.fontFamily)
                    oStyleSheetStyle.fontsize = getFontSizeInPoint(rule.style.fontSize)
                    styleSheetsRules.Add(oStyleSheetStyle)
                    ruleStyles.Add(rule.style)
                Next
            Next
            baseDefaultStyle = getStyleClass("MsoNormal")
            defaultStyle = baseDefaultStyle
            For Each ruleStyle As mshtml.IHTMLRuleStyle In ruleStyles
                ProcessRuleStyleElement(ruleStyle, plainText)
            Next
            ' An element's default is the style of the nearest class up the tree, else the normal one.
            For Each element As mshtml.IHTMLElement In htmlDocument.all
                tmpDefaultStyle = Nothing
                Dim classElement As mshtml.IHTMLElement = element
                Do While tmpDefaultStyle Is Nothing And Not classElement Is Nothing
                    If Not String.IsNullOrEmpty(classElement.className) Then tmpDefaultStyle = getStyleClass(classElement.className)
                    classElement = classElement.parentElement
                Loop
                defaultStyle = If(tmpDefaultStyle, baseDefaultStyle)
                If element.tagName = "FONT" Then ProcessFontElement(element, plainText)
                If Not element.style.fontFamily Is Nothing Or Not element.style.fontSize Is Nothing Then ProcessStyleElement(element.style, plainText)
            Next
            ' MSHTML keeps the changed rules in the style sheets, not in the document's text.
            For Each sheet As mshtml.IHTMLStyleSheet In htmlDocument.styleSheets
                cssText &= sheet.cssText
            Next
            newItem.HTMLBody = "<html><head><style>" & cssText & "</style></head>" & htmlDocument.body.outerHTML & "</html>"
            newItem.Save()

            ' The copy's window is shown before its EntryID is listed, so that this activation does
            ' not remove it. Its print buttons are hidden while it is the active window.
            oInsp = newItem.GetInspector
            oInsp.Activate()
            objInspectorEntryID.Add(newItem.EntryID)
            Common.colPrintInspectors.Add(New PrintInspectorWrapper(oInsp, Me))
            invalidateRibbon()
            If WithDialog Then
                ' Word, the e-mail editor, prints the copy's window through its print dialog.
                Dim dlg As Word.Dialog = CType(oInsp.WordEditor, Word.Document).Application.Dialogs(Word.WdWordDialog.wdDialogFilePrint)
                If dlg.Display = -1 Then dlg.Execute()
            Else
                newItem.PrintOut()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Midanor")
        Finally
            ixneBex.LibCommon.fontSettings.readSaveOptionsSettings()
            ' A copy that was not printed is not kept.
            If Not newItem Is Nothing AndAlso Not objInspectorEntryID.Contains(newItem.EntryID) Then newItem.Delete()
            newItem = Nothing
            oInsp = Nothing
            htmlDocument = Nothing
            styleSheetsRules = Nothing
            oStyleSheetStyle = Nothing
            defaultStyle = Nothing
            baseDefaultStyle = Nothing
            tmpDefaultStyle = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The Outlook 2003 button in a mail window that Word edits. What is written so far is saved
    ''' into the mail first, since the copy is made from the saved item; the rest is
    ''' ProcessAndPrintOutlook2003.
    ''' </summary>
    Public Sub ProcessAndPrintWord2003(ByVal WithDialog As Boolean, ByRef processInspector As Outlook.Inspector)
        CType(processInspector.CurrentItem, Outlook.MailItem).Save()
        ProcessAndPrintOutlook2003(WithDialog, processInspector)
    End Sub

End Class
