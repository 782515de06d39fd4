''' <summary>
''' The Word add-in driven as Word drives it: dorlaRio.Connect connected to the stand-in Word with a
''' WordML document open, its ribbon callbacks called by name as Office calls them, its toolbar
''' buttons clicked. What Word prints goes to the printer stand-in's folder.
''' </summary>
Public Class WordAddinTests

    ''' <summary>
    ''' The letter's w: prefix and the XPath lookups in PrintedRuns both use this namespace, so the
    ''' two must match or every lookup there finds nothing.
    ''' </summary>
    Private Const WordNs As String = "http://schemas.microsoft.com/office/word/2003/wordml"
    ''' <summary>
    ''' String.Format fills {0} with the protection markup inside w:docPr. The first run sets Arial
    ''' at 11 points (w:sz counts half-points: 22). The second run has no run properties, so it
    ''' takes the Normal style. That style names its font with wx:font, not w:rFonts.
    ''' </summary>
    Private Const Letter As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><?mso-application progid=""Word.Document""?>" &
        "<w:wordDocument xmlns:w=""" & WordNs & """ xmlns:wx=""http://schemas.microsoft.com/office/word/2003/auxHint"">" &
        "<w:fonts><w:defaultFonts w:ascii=""Times New Roman"" w:h-ansi=""Times New Roman"" w:cs=""Times New Roman""/></w:fonts>" &
        "<w:styles><w:style w:type=""paragraph"" w:default=""on"" w:styleId=""Normal""><w:name w:val=""Normal""/><w:rPr><wx:font wx:val=""Times New Roman""/><w:sz w:val=""24""/></w:rPr></w:style></w:styles>" &
        "<w:docPr>{0}</w:docPr><w:body><wx:sect>" &
        "<w:p><w:r><w:rPr><w:rFonts w:ascii=""Arial"" w:h-ansi=""Arial""/><w:sz w:val=""22""/></w:rPr><w:t>Dear customer,</w:t></w:r></w:p>" &
        "<w:p><w:r><w:t>The Normal style prints this line.</w:t></w:r></w:p>" &
        "<w:sectPr/></wx:sect></w:body></w:wordDocument>"

    Private word As Interop.Word.Application
    Private addIn As dorlaRio.Connect
    Private ribbon As HostRibbon
    Private letterFile As String
    Private printerDir As String
    ''' <summary>
    ''' The same empty array is passed as the custom argument to every OnConnection,
    ''' OnStartupComplete and OnDisconnection call.
    ''' </summary>
    Private custom As Array = New Object() {}

    ''' <summary>
    ''' Word starts with the letter open and loads the add-in; the start-up work (font set-up and
    ''' licence check) has finished when this returns. With behindLicence the test's own step
    ''' behind the licence check comes before Word 2003's start-up work, whose end sets the toolbar
    ''' buttons, and after the background work of later versions.
    ''' </summary>
    Private Sub StartWord(ByVal version As String, Optional ByVal behindLicence As Boolean = False, Optional ByVal protection As String = "")
        ' Each start resets the settings file, the registry and the shared globals, so a second
        ' StartWord within one test begins as fresh as the first.
        TestEnvironment.PrepareSettings()
        ' A new GUID folder per start means Printed() sees only what this start printed. The
        ' folder is not created here: until something prints, Printed() finds no folder and
        ' returns an empty array.
        printerDir = IO.Path.Combine(IO.Path.GetTempPath(), "midanor-word-tests", Guid.NewGuid().ToString("N"))
        ' Word's printing writes its output into the folder this variable names; the print test
        ' later points it elsewhere to make printing fail.
        Environment.SetEnvironmentVariable("MIDANOR_PRINTER_DIR", printerDir)
        ' Six hex characters of a GUID give each start its own letter file. Its name begins with
        ' "Letter", not "tmp", so the temp-file checks in AssertLetterUnchangedAndAlone never
        ' match it.
        letterFile = IO.Path.Combine(IO.Path.GetTempPath(), "midanor-word-tests", "Letter" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(letterFile))
        ' An empty protection string leaves w:docPr empty, so the letter is unprotected.
        IO.File.WriteAllText(letterFile, String.Format(Letter, protection))
        word = New Interop.Word.Application(version)
        word.Documents.Open(letterFile)
        addIn = New dorlaRio.Connect
        addIn.OnConnection(word, Extensibility.ext_ConnectMode.ext_cm_Startup, New Microsoft.Office.Core.COMAddIn, custom)
        ' Val reads the leading number, so "11.0" gives 11. For Word 2003 the licence step must
        ' come before OnStartupComplete, because that start-up work sets the toolbar buttons from
        ' the values in place.
        If behindLicence And Val(version) < 12 Then TestEnvironment.EnterBehindLicence()
        addIn.OnStartupComplete(custom)
        ribbon = New HostRibbon
        ' Only versions 12 and up get a ribbon. A HostRibbon is still made for every version, so
        ' ribbon is never Nothing when a test reads Invalidations.
        If Val(version) >= 12 Then addIn.ribbonLoaded(ribbon)
        ' The worker is read from a private field by reflection; when the field holds Nothing
        ' there is no background work to wait for.
        Dim worker As ComponentModel.BackgroundWorker = CType(GetType(dorlaRio.Connect).GetField("_backgroundworker", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(addIn), ComponentModel.BackgroundWorker)
        If worker IsNot Nothing Then
            Dim completed As New Threading.ManualResetEventSlim(False)
            ' The handler may be added after the work has already ended. In that case completed
            ' never gets set, and the loop below stops on IsBusy instead.
            AddHandler worker.RunWorkerCompleted, Sub() completed.Set()
            ' Once a form has been shown on this thread, the end of the work is posted to its
            ' message loop, as to Word's: pump it while waiting.
            Dim waited As Stopwatch = Stopwatch.StartNew()
            ' The loop stops when the worker is no longer busy, the completion event fires within
            ' a 20 ms wait, or 30 seconds have passed. DoEvents lets the posted completion
            ' actually run.
            Do While worker.IsBusy AndAlso Not completed.Wait(20) AndAlso waited.Elapsed.TotalSeconds < 30
                Application.DoEvents()
            Loop
            ' One more pump handles a completion posted just as IsBusy turned false.
            Application.DoEvents()
            ' If the completion has still not been seen, the 300 ms sleep gives it a last short
            ' grace period.
            If Not completed.IsSet Then Threading.Thread.Sleep(300)
        End If
        ' This is the last step of StartWord, so for later versions the licence values set here
        ' are the ones the test's first call sees.
        If behindLicence And Val(version) >= 12 Then TestEnvironment.EnterBehindLicence()
    End Sub

    ''' <summary>
    ''' Office finds callbacks by the names in the customUI XML, and this does the same: a public
    ''' instance method, with case ignored. Because args goes in as an array, values the method
    ''' writes to ByRef parameters come back in that array, which the CommandHandler check relies
    ''' on.
    ''' </summary>
    Private Function CallBack(ByVal name As String, ByVal ParamArray args As Object()) As Object
        Dim method As Reflection.MethodInfo = GetType(dorlaRio.Connect).GetMethod(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
        Xunit.Assert.True(method IsNot Nothing, "no callback " & name)
        Return method.Invoke(addIn, args)
    End Function

    ''' <summary>
    ''' Files are sorted by name, so Last() takes the file whose name sorts last.
    ''' </summary>
    Private Function Printed() As String()
        If Not IO.Directory.Exists(printerDir) Then Return New String() {}
        Return IO.Directory.GetFiles(printerDir).OrderBy(Function(f) f).ToArray()
    End Function

    ''' <summary>
    ''' The text of each run of a printed file with the font it prints in: its own, else the
    ''' Normal style's, else the document's default font.
    ''' </summary>
    Private Function PrintedRuns(ByVal file As String) As List(Of KeyValuePair(Of String, String))
        Dim doc As New Xml.XmlDocument
        doc.Load(file)
        Dim ns As New Xml.XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("w", WordNs)
        ' This looks only for w:rFonts under the default paragraph style. The letter as written
        ' names its style font with wx:font, so this stays Nothing unless the printed file has
        ' w:rFonts there.
        Dim styleFont As Xml.XmlElement = CType(doc.SelectSingleNode("//w:style[@w:default='on' and @w:type='paragraph']/w:rPr/w:rFonts", ns), Xml.XmlElement)
        Dim defaultFont As String = CType(doc.SelectSingleNode("//w:defaultFonts", ns), Xml.XmlElement).GetAttribute("ascii", WordNs)
        ' Font fallback order: the run's own w:rFonts, then the Normal style's, then
        ' w:defaultFonts.
        If styleFont IsNot Nothing Then defaultFont = styleFont.GetAttribute("ascii", WordNs)
        Dim runs As New List(Of KeyValuePair(Of String, String))
        ' The // after w:body also reaches runs nested in wx:sect. Runs without w:t are skipped,
        ' so a run with only properties adds no pair.
        For Each run As Xml.XmlNode In doc.SelectNodes("//w:body//w:r[w:t]", ns)
            Dim rFonts As Xml.XmlElement = CType(run.SelectSingleNode("w:rPr/w:rFonts", ns), Xml.XmlElement)
            ' A run's w:t texts are joined. For the unprinted letter this yields ("Dear
            ' customer,", "Arial"), then ("The Normal style prints this line.", "Times New Roman")
            ' from the default fonts.
            runs.Add(New KeyValuePair(Of String, String)(String.Concat(run.SelectNodes("w:t", ns).Cast(Of Xml.XmlNode).Select(Function(t) t.InnerText)),
                                                         If(rFonts IsNot Nothing AndAlso rFonts.HasAttribute("ascii", WordNs), rFonts.GetAttribute("ascii", WordNs), defaultFont)))
        Next
        Return runs
    End Function

    ''' <summary>
    ''' Checks that the converted copy was neither saved over the letter nor left behind as a
    ''' document, a tmp*.xml file or a recent-files entry.
    ''' </summary>
    Private Sub AssertLetterUnchangedAndAlone()
        Xunit.Assert.Equal(1, word.Documents.Count)
        Xunit.Assert.Equal(IO.Path.GetFullPath(letterFile), word.ActiveDocument.FullName)
        ' The file on disk must still name Arial, so eco font names never reached the saved
        ' letter.
        Xunit.Assert.Contains("w:ascii=""Arial""", IO.File.ReadAllText(letterFile))
        Xunit.Assert.Empty(IO.Directory.GetFiles(ixneBex.LibCommon.myUserTempFolder, "tmp*.xml"))
        ' Word's RecentFiles collection is indexed from 1.
        For i As Integer = 1 To word.RecentFiles.Count
            Xunit.Assert.DoesNotMatch("^tmp", word.RecentFiles(i).Name)
        Next
    End Sub

    <Xunit.Fact>
    Public Sub StartUpMakesTheToolbarInWord2003AndTheRibbonLater()
        StartWord("11.0")
        TestEnvironment.AssertSettingsFileInRegistry()
        Dim bar As Microsoft.Office.Core.CommandBar = word.CommandBars("Midanor")
        Xunit.Assert.Equal({"Print", "PrintWithDialog", "Settings"}, Enumerable.Range(1, bar.Controls.Count).Select(Function(i) bar.Controls(i).Tag))
        Xunit.Assert.Equal("Print with the Midanor fonts", bar.Controls(1).TooltipText)
        ' Without a licence the print buttons are off; Settings stays on.
        Xunit.Assert.Equal({False, False, True}, Enumerable.Range(1, bar.Controls.Count).Select(Function(i) bar.Controls(i).Enabled))
        ' The window-activate handler shows the bar again for a document, not for an e-mail.
        Dim mail As Interop.Word.Document = word.Documents.Add()
        ' Setting Kind makes this new document count as an e-mail for the window-activate handler.
        mail.Kind = Interop.Word.WdDocumentKind.wdDocumentEmail
        bar.Visible = False
        mail.Activate()
        Xunit.Assert.False(bar.Visible)
        ' Opening the letter again activates its window, which makes the handler show the bar.
        word.Documents.Open(letterFile)
        Xunit.Assert.True(bar.Visible)
        ' Switched off while Word runs on, the add-in hears no more window activations.
        Xunit.Assert.Empty(TestEnvironment.AnswerDialogs(Sub() addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UserClosed, custom)))
        bar.Visible = False
        Xunit.Assert.Empty(TestEnvironment.AnswerDialogs(Sub() word.Documents.Open(letterFile)))
        Xunit.Assert.False(bar.Visible)

        ' A second start in the same test: PrepareSettings resets everything, and only the 12.0
        ' path is checked from here.
        StartWord("12.0")
        Xunit.Assert.Equal(0, word.CommandBars.Count)
        Xunit.Assert.StartsWith("<?xml", addIn.GetCustomUI("Microsoft.Word.Document"))
        ' Both checks call GetCustomUI, so it must return the same XML each time.
        Xunit.Assert.Contains("2006/01/customui", addIn.GetCustomUI("Microsoft.Word.Document"))
        ' The end of the background start-up work asked the ribbon again.
        Xunit.Assert.True(ribbon.Invalidations > 0)
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Xunit.Fact>
    Public Sub RibbonCallbacksAnswerEveryControl()
        StartWord("14.0")
        Dim customUI As XDocument = XDocument.Parse(addIn.GetCustomUI("Microsoft.Word.Document"))
        Dim answers As New Dictionary(Of String, Object)
        ' Every attribute whose name starts with "get" names a callback. It is called with a
        ' control carrying the element's id, and its answer is stored under a key such as
        ' "Print.getLabel".
        For Each element As XElement In customUI.Descendants().Where(Function(e) e.Attribute("id") IsNot Nothing)
            For Each callbackName As XAttribute In element.Attributes().Where(Function(a) a.Name.LocalName.StartsWith("get"))
                answers(element.Attribute("id").Value & "." & callbackName.Name.LocalName) = CallBack(callbackName.Value, New HostControl(element.Attribute("id").Value))
            Next
        Next
        Xunit.Assert.Equal("Eco print", answers("Print.getLabel"))
        Xunit.Assert.Equal("Print with the Midanor fonts", answers("Print.getScreentip"))
        ' No licence step was taken in this start, so the print control answers disabled and the
        ' MIDANOR group hidden.
        Xunit.Assert.Equal(False, answers("Print.getEnabled"))
        Xunit.Assert.Equal(False, answers("MIDANOR.getVisible"))
        Xunit.Assert.Equal(True, answers("Settings.getVisible"))
        Xunit.Assert.Equal("Print (Ctrl+P)", answers("ecoFilePrint2.getScreentip"))
        Xunit.Assert.Equal("Quick Print", answers("ecoFilePrintQuick2.getLabel"))
        Xunit.Assert.Equal("Send the document directly to the default printer without making changes.", answers("ecoFilePrintQuick2.getSupertip"))
        ' The repurposed commands stay Word's own.
        Dim commandArgs As Object() = {New HostControl("FilePrintQuick"), True}
        CallBack("CommandHandler", commandArgs)
        Xunit.Assert.Equal(False, commandArgs(1))
        ' The eco controls run Word's built-in command: Quick Print prints the letter as it is.
        CallBack("ActionHandler", New HostControl("ecoFilePrintQuick2"))
        ' The printed fonts are the letter's own, Arial and Times New Roman, which shows that no
        ' conversion took place.
        Xunit.Assert.Equal({"Arial", "Times New Roman"}, PrintedRuns(Printed().Single()).Select(Function(r) r.Value))

        ' Callbacks read validApp when they are called, so the same controls now answer enabled
        ' and visible without a new start.
        TestEnvironment.EnterBehindLicence()
        Xunit.Assert.Equal(True, CallBack("getEnabled", New HostControl("PrintWithDialog")))
        Xunit.Assert.Equal(True, CallBack("getGroupVisibility", New HostControl("MIDANOR")))
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Xunit.Fact>
    Public Sub PrintConvertsAHiddenCopyAndPrintsItInEcoFonts()
        StartWord("12.0", behindLicence:=True)
        ' PrintBackground is set beforehand so the check after printing can show that the add-in
        ' put it back.
        word.Options.PrintBackground = True
        CallBack("ActionHandler", New HostControl("Print"))
        Dim runs As List(Of KeyValuePair(Of String, String)) = PrintedRuns(Printed().Single())
        Xunit.Assert.Equal({"Dear customer,", "The Normal style prints this line."}, runs.Select(Function(r) r.Key))
        ' Each font maps to the MidaNorName given in addFont: Arial becomes Midanor Arial and
        ' Times New Roman becomes Midanor Times.
        Xunit.Assert.Equal({"Midanor Arial", "Midanor Times"}, runs.Select(Function(r) r.Value))
        ' The user's letter is the active document again, unchanged, and nothing is left behind.
        AssertLetterUnchangedAndAlone()
        Xunit.Assert.True(word.Options.PrintBackground)
        Xunit.Assert.True(word.ScreenUpdating)
        Xunit.Assert.Equal(Interop.Word.WdEnableCancelKey.wdCancelInterrupt, word.EnableCancelKey)

        ' An edit not saved yet prints, and stays in the letter.
        word.ActiveDocument.Range(15, 49).Font.Name = "Arial"
        CallBack("ActionHandler", New HostControl("Print"))
        ' The second print is the file that sorts last. Both runs in Midanor Arial show that the
        ' print used the open document, not the file on disk.
        Xunit.Assert.Equal({"Midanor Arial", "Midanor Arial"}, PrintedRuns(Printed().Last()).Select(Function(r) r.Value))
        Xunit.Assert.Contains("w:ascii=""Arial""", word.ActiveDocument.Range(15, 49).XML)
        ' A printer that fails: its error is shown, Word's options are put back and no copy stays open.
        Environment.SetEnvironmentVariable("MIDANOR_PRINTER_DIR", letterFile)
        ' Exactly one message box must appear.
        Xunit.Assert.Single(TestEnvironment.AnswerDialogs(Sub() CallBack("ActionHandler", New HostControl("Print"))))
        Xunit.Assert.True(word.Options.PrintBackground)
        ' Even though the letter's path was handed to the printer, the letter on disk still names
        ' Arial.
        AssertLetterUnchangedAndAlone()
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Xunit.Fact>
    Public Sub SelectionPrintPrintsOnlyTheSelectedTextUnlessTheDocumentIsProtected()
        StartWord("12.0", behindLicence:=True)
        ' Positions 5 to 14 cover "customer," because "Dear " takes 5 characters.
        word.Selection.SetRange(5, 14)
        ixneBex.LibCommon.fontSettings.directSelectionPrint = True
        CallBack("ActionHandler", New HostControl("Print"))
        Dim runs As List(Of KeyValuePair(Of String, String)) = PrintedRuns(Printed().Single())
        Xunit.Assert.Equal("customer,", runs.Single().Key)
        ' The selected text carries the direct Arial font, so it prints as Midanor Arial.
        Xunit.Assert.Equal("Midanor Arial", runs.Single().Value)
        AssertLetterUnchangedAndAlone()
        ' Disconnecting before the next StartWord keeps the first add-in from handling the second
        ' Word.
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)

        ' In a protected document the selection is not carried over: everything prints.
        StartWord("12.0", behindLicence:=True, protection:="<w:documentProtection w:edit=""forms"" w:enforcement=""on""/>")
        word.Selection.SetRange(5, 14)
        ixneBex.LibCommon.fontSettings.directSelectionPrint = True
        CallBack("ActionHandler", New HostControl("Print"))
        ' Two runs means the whole letter printed, not just the selection.
        Xunit.Assert.Equal(2, PrintedRuns(Printed().Single()).Count)
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Xunit.Fact>
    Public Sub PrintWithOptionsAsksTheSavingOptionsAndThePrinter()
        StartWord("12.0", behindLicence:=True)
        ixneBex.LibCommon.fontSettings.savingsDialog = True
        Dim shown As New List(Of String)
        ' Each handler records the dialog's Name and closes the dialog with the given result.
        Dim answerWith As Func(Of DialogResult, Action(Of Form)) =
            Function(result) Sub(dialog)
                                 shown.Add(dialog.Name)
                                 dialog.DialogResult = result
                             End Sub
        ' Saving options cancelled: nothing prints.
        TestEnvironment.AnswerDialogs(Sub() CallBack("ActionHandler", New HostControl("PrintWithDialog")), answerWith(DialogResult.Cancel))
        Xunit.Assert.Empty(Printed())
        ' Saving options confirmed, print dialog cancelled: nothing prints.
        word.DialogAnswer = 0
        TestEnvironment.AnswerDialogs(Sub() CallBack("ActionHandler", New HostControl("PrintWithDialog")), answerWith(DialogResult.OK))
        Xunit.Assert.Empty(Printed())
        ' Both confirmed: the converted copy prints.
        word.DialogAnswer = -1
        TestEnvironment.AnswerDialogs(Sub() CallBack("ActionHandler", New HostControl("PrintWithDialog")), answerWith(DialogResult.OK))
        Xunit.Assert.Equal({"Midanor Arial", "Midanor Times"}, PrintedRuns(Printed().Single()).Select(Function(r) r.Value))
        ' One saving-options form per run. Word's print dialog is not a Form, so it is never
        ' recorded.
        Xunit.Assert.Equal({"SaveOptionsSettings", "SaveOptionsSettings", "SaveOptionsSettings"}, shown)
        AssertLetterUnchangedAndAlone()
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Xunit.Fact>
    Public Sub ToolbarClickInAnEmailWindowIsLeftNotProcessed()
        StartWord("11.0", behindLicence:=True)
        ' Controls(1) is the Print button, the first tag in the start-up test's order.
        Dim printButton As Microsoft.Office.Core.CommandBarButton = word.CommandBars("Midanor").Controls(1)
        Xunit.Assert.True(printButton.Enabled)
        ' Word as Outlook 2003's e-mail editor: the mail window is Word's active window.
        Dim mail As Interop.Word.Document = word.Documents.Add()
        mail.Kind = Interop.Word.WdDocumentKind.wdDocumentEmail
        Dim outlookSaw As String = ""
        ' The test's handler is added after the add-in's, so it reads whatever Parameter the
        ' add-in left on the button.
        AddHandler printButton.Click, Sub(ctrl As Microsoft.Office.Core.CommandBarButton, ByRef cancel As Boolean) outlookSaw = ctrl.Parameter
        printButton.Execute()
        Xunit.Assert.Equal("Not processed", outlookSaw)
        Xunit.Assert.Empty(Printed())
        ' In the letter's window the click prints the converted letter.
        mail.Close(False)
        printButton.Execute()
        Xunit.Assert.Equal("Processed", outlookSaw)
        Xunit.Assert.Equal({"Midanor Arial", "Midanor Times"}, PrintedRuns(Printed().Single()).Select(Function(r) r.Value))
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Xunit.Fact>
    Public Sub SettingsRetranslateTheToolbarAndRefreshTheRibbon()
        StartWord("11.0")
        Dim bar As Microsoft.Office.Core.CommandBar = word.CommandBars("Midanor")
        ' The user picks Nederlands and confirms.
        TestEnvironment.AnswerDialogs(Sub() bar.Controls(3).Execute(),
                                      Sub(dialog)
                                          ' Find with True searches nested containers too, so the
                                          ' combo box is found wherever the dialog places it.
                                          Dim language As ComboBox = CType(dialog.Controls.Find("cboLanguage", True).Single(), ComboBox)
                                          language.SelectedItem = language.Items.Cast(Of Object).Single(Function(item) CStr(item) = "Nederlands")
                                          CType(dialog.Controls.Find("OK_Button", True).Single(), Button).PerformClick()
                                      End Sub)
        ' The tooltip must equal the translator's entry for the chosen language, not a fixed
        ' string.
        Xunit.Assert.Equal(ixneBex.LibCommon.guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", "Print_ScreenTip"), bar.Controls(1).TooltipText)
        Xunit.Assert.NotEqual("Print with the Midanor fonts", bar.Controls(1).TooltipText)
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)

        ' The new start resets officeLanguageID to 1033 and rebuilds the translator, so the 12.0
        ' part starts in English.
        StartWord("12.0")
        Dim before As Integer = ribbon.Invalidations
        TestEnvironment.AnswerDialogs(Sub() CallBack("ActionHandler", New HostControl("Settings")),
                                      Sub(dialog) CType(dialog.Controls.Find("OK_Button", True).Single(), Button).PerformClick())
        ' Exactly one ribbon invalidation must follow confirming the settings.
        Xunit.Assert.Equal(before + 1, ribbon.Invalidations)
        Xunit.Assert.Equal("Eco print", CallBack("getLabel", New HostControl("Print")))
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Xunit.Fact>
    Public Sub WithoutALicencePrintPrintsNothing()
        StartWord("12.0")
        ' Even with the font files in place, the licence check decides.
        TestEnvironment.EnterBehindLicence()
        ' The font list set up just before stays in place, so only the licence flag differs.
        ixneBex.LibCommon.validApp = False
        CallBack("ActionHandler", New HostControl("Print"))
        CallBack("ActionHandler", New HostControl("PrintWithDialog"))
        ' Neither action may leave any file in the print folder.
        Xunit.Assert.Empty(Printed())
        AssertLetterUnchangedAndAlone()
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

End Class
