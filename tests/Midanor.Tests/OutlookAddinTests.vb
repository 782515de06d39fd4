Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ixneBex
Imports Xunit
Imports Outlook = Interop.Outlook

''' <summary>
''' The Outlook add-in driven through lorviZa.Connect as Outlook drives it, on the stand-ins for
''' Outlook (its store and windows, Word as the e-mail editor), Redemption, MSHTML and the printer.
''' </summary>
Public Class OutlookAddinTests
    Implements IDisposable

    Private Shared ReadOnly w As XNamespace = "http://schemas.microsoft.com/office/word/2003/wordml"

    ' A style sheet (a normal style in range, a rule out of range, a rule of a fractional size),
    ' font elements (in and out of range), inline styles (a listed font, a font with fallbacks, an
    ' unlisted font, a size only, a fractional size).
    Private Const HtmlMail As String =
        "<html><head><style>p.MsoNormal {font-family:""Times New Roman""; font-size:12.0pt} .Big {font-family:Arial; font-size:20pt} .Half {font-family:Arial; font-size:10.5pt}</style></head><body>" &
        "<p class=MsoNormal>Normal text</p><p class=Big>Big text</p><p class=Half>Half rule</p><p style=""font-family:Arial; font-size:10.5pt"">Half inline</p>" &
        "<p><font face=Arial size=2>Small font</font> <font face=Arial size=7>Huge font</font></p>" &
        "<p style=""font-family:'Arial', sans-serif; font-size:10pt"">Inline Arial</p>" &
        "<p style=""font-family:Verdana; font-size:10pt"">Inline Verdana</p>" &
        "<p class=MsoNormal style=""font-size:10pt"">Sized normal</p></body></html>"

    ''' <summary>
    ''' Each test class instance gets its own directory under the temp path, so PrintedJobs counts
    ''' only the jobs of the running test. The directory is deleted again in Dispose.
    ''' </summary>
    Private ReadOnly printerDir As String = Path.Combine(Path.GetTempPath(), "midanor-outlook-tests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Empty array handed as the custom argument to every OnConnection, OnStartupComplete and
    ''' OnDisconnection call.
    ''' </summary>
    Private ReadOnly custom As Array = New Object() {}
    ''' <summary>
    ''' Kept between calls: StartOutlook reuses an Application the test has already created (with a
    ''' language ID, or with Word set as editor) and only creates one when this is Nothing.
    ''' </summary>
    Private outlookApp As Outlook.Application
    ''' <summary>
    ''' The add-in most recently connected by StartOutlook or by a test. Dispose disconnects it.
    ''' </summary>
    Private addIn As lorviZa.Connect
    ''' <summary>
    ''' Given to the add-in through ribbonLoaded; its Invalidations count is how tests see that the
    ''' add-in asked the ribbon to refresh.
    ''' </summary>
    Private ReadOnly ribbon As New HostRibbon

    ''' <summary>
    ''' The printer directory is set in the environment before any add-in is connected, and the
    ''' settings are prepared, so that every test starts from the same state.
    ''' </summary>
    Public Sub New()
        Environment.SetEnvironmentVariable("MIDANOR_PRINTER_DIR", printerDir)
        TestEnvironment.PrepareSettings()
    End Sub

    ''' <summary>
    ''' Disconnects as at host shutdown only when a test connected an add-in, then removes the
    ''' printed jobs. It resets LibCommon.validApp so that the next test starts without a licence,
    ''' which WithoutLicence_NoFontIsListed_PrintIsDisabledAndItsGroupHidden relies on.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If addIn IsNot Nothing Then addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Environment.SetEnvironmentVariable("MIDANOR_PRINTER_DIR", Nothing)
        If Directory.Exists(printerDir) Then Directory.Delete(printerDir, True)
        LibCommon.validApp = False
    End Sub

    ''' <summary>
    ''' Reaches the type lorviZa.Common through the add-in's own assembly. GetField(name) without
    ''' binding flags finds public fields only.
    ''' </summary>
    Private Shared Function CommonField(ByVal name As String) As FieldInfo
        Return GetType(lorviZa.Connect).Assembly.GetType("lorviZa.Common").GetField(name)
    End Function

    ''' <summary>
    ''' Reads a static Collection field (the window wrapper lists). It returns Nothing when the
    ''' field is unset, which is what the shutdown test asserts.
    ''' </summary>
    Private Shared Function Wrappers(ByVal name As String) As Collection
        Return CType(CommonField(name).GetValue(Nothing), Collection)
    End Function

    ''' <summary>
    ''' A mail in the store: HTML, or plain text; sent for a received mail, else one being written.
    ''' </summary>
    Private Function NewMail(ByVal body As String, ByVal isHtml As Boolean, ByVal sent As Boolean) As Outlook.MailItem
        ' Each call adds a new item to the store; Save gives it the EntryID that later
        ' GetItemFromID checks use.
        Dim mail As Outlook.MailItem = CType(outlookApp.CreateItem(Outlook.OlItemType.olMailItem), Outlook.MailItem)
        mail.Subject = "Delivery"
        mail.To = "anne@example.org"
        If isHtml Then mail.HTMLBody = body Else mail.Body = body
        ' Sent = True makes a received mail. False makes a draft, which under Outlook 2003 with
        ' Word as editor opens as a Word window.
        mail.Sent = sent
        mail.Save()
        Return mail
    End Function

    ''' <summary>
    ''' Outlook of this version with the mail open, the add-in connected at start-up, its ribbon
    ''' loaded and its background start-up work (fonts, licence check) finished.
    ''' </summary>
    Private Function StartOutlook(ByVal version As String, ByVal body As String, Optional ByVal isHtml As Boolean = True) As Outlook.MailItem
        If outlookApp Is Nothing Then outlookApp = New Outlook.Application(version)
        Dim mail As Outlook.MailItem = NewMail(body, isHtml, True)
        ' The mail window is open before OnConnection, so the add-in finds one inspector to wrap
        ' at start-up.
        mail.Display()
        addIn = New lorviZa.Connect
        addIn.OnConnection(outlookApp, Extensibility.ext_ConnectMode.ext_cm_Startup, New Microsoft.Office.Core.COMAddIn, custom)
        addIn.ribbonLoaded(ribbon)
        ' Every add-in call that may show a form runs inside TestEnvironment.AnswerDialogs, and
        ' its result is asserted empty.
        Assert.Empty(TestEnvironment.AnswerDialogs(Sub() addIn.OnStartupComplete(custom)))
        ' The private _backgroundworker field is read by reflection. Nothing means no background
        ' work was started, so the wait ends at once.
        Dim worker As BackgroundWorker = CType(GetType(lorviZa.Connect).GetField("_backgroundworker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(addIn), BackgroundWorker)
        ' SpinUntil returns False after 30 seconds, which fails the test instead of letting it
        ' check state before the fonts are loaded.
        Assert.True(Threading.SpinWait.SpinUntil(Function() worker Is Nothing OrElse Not worker.IsBusy, 30000))
        Return mail
    End Function

    ''' <summary>
    ''' What the licence check does when it passes, after the test's own step behind it.
    ''' </summary>
    Private Sub EnterBehindLicence()
        ' UpdateButtonState has to follow, or the print buttons keep the disabled state they took
        ' while the licence was missing.
        TestEnvironment.EnterBehindLicence()
        UpdateButtonState()
    End Sub

    Private Sub UpdateButtonState()
        ' Calls the private instance method by reflection.
        GetType(lorviZa.Connect).GetMethod("UpdateButtonState", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(addIn, Nothing)
    End Sub

    Private Function PrintedJobs() As String()
        ' No directory means nothing was printed yet, so an empty array is returned rather than an
        ' exception.
        If Not Directory.Exists(printerDir) Then Return New String() {}
        ' Oldest job first, with file name breaking ties of equal write time. Index 1 is then the
        ' second print, as the Outlook 2003 test expects.
        Return Directory.GetFiles(printerDir).OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).ThenBy(Function(f) f).ToArray()
    End Function

    ''' <summary>
    ''' The font of each text run of a printed job, by its text.
    ''' </summary>
    Private Shared Function RunFonts(ByVal jobFile As String) As Dictionary(Of String, String)
        ' Keys are the trimmed run text, so a repeated text keeps the font of its last run. Runs
        ' with no text are skipped. First throws if a run with text has no w:rFonts.
        Dim fonts As New Dictionary(Of String, String)
        For Each run As XElement In XDocument.Load(jobFile).Descendants(w + "r")
            Dim text As String = String.Concat(run.Elements(w + "t").Select(Function(t) t.Value)).Trim()
            If text.Length > 0 Then fonts(text) = CStr(run.Descendants(w + "rFonts").First().Attribute(w + "ascii"))
        Next
        Return fonts
    End Function

    Private Sub Click(ByVal controlId As String, Optional ByVal answer As Action(Of Form) = Nothing)
        ' A HostControl carrying the ribbon control's id is what ActionHandler dispatches on. The
        ' answer callback handles any form shown during the click.
        Assert.Empty(TestEnvironment.AnswerDialogs(Sub() addIn.ActionHandler(New HostControl(controlId)), answer))
    End Sub

    <Fact>
    Public Sub StartUp_WrapsEveryMailWindowAndExplorer_AndShutDownReleasesThem()
        ' Created here with language ID 1043; StartOutlook reuses this Application because
        ' outlookApp is no longer Nothing.
        outlookApp = New Outlook.Application("11.0", 1043)
        StartOutlook("11.0", "Hello", False)
        Assert.Equal("1043", LibCommon.officeLanguageID)
        TestEnvironment.AssertSettingsFileInRegistry()
        Assert.Equal(1, Wrappers("colInspectors").Count)
        Assert.Equal(1, Wrappers("colExplorers").Count)

        ' Windows opened later get wrappers too; a closed window drops its own.
        Dim later As Outlook.MailItem = NewMail("<p>Later</p>", True, True)
        later.Display()
        ' Adding an explorer has to produce a second explorer wrapper, just as displaying a second
        ' mail produces a second inspector wrapper.
        outlookApp.Explorers.Add()
        Assert.Equal(2, Wrappers("colInspectors").Count)
        Assert.Equal(2, Wrappers("colExplorers").Count)
        ' Closing with olDiscard drops the inspector count from 2 to 1. The explorer count is not
        ' checked here and stays 2 for the reconnection below.
        later.GetInspector.Close(Outlook.OlInspectorClose.olDiscard)
        Assert.Equal(1, Wrappers("colInspectors").Count)

        ' Each wrapper's Close takes it out of its list, so the disconnection ends.
        Dim shutDown As Task = Task.Run(Sub() addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UserClosed, custom))
        Assert.True(shutDown.Wait(10000))
        ' Null rather than empty: after disconnection the list itself is gone.
        Assert.Null(Wrappers("colInspectors"))

        ' Switched on again in the same Outlook, the add-in wraps the open windows anew.
        addIn = New lorviZa.Connect
        ' The add-in is connected after start-up, so no OnStartupComplete follows and the wrapping
        ' has to happen in OnConnection. That gives one inspector (the later mail was closed) and
        ' two explorers.
        Assert.Empty(TestEnvironment.AnswerDialogs(Sub() addIn.OnConnection(outlookApp, Extensibility.ext_ConnectMode.ext_cm_AfterStartup, New Microsoft.Office.Core.COMAddIn, custom)))
        Assert.Equal(1, Wrappers("colInspectors").Count)
        Assert.Equal(2, Wrappers("colExplorers").Count)
        Assert.True(addIn.getPrintVisibility(New HostControl("Print")))
    End Sub

    <Fact>
    Public Sub Ribbon_PerWindowAndVersion_AndItsCallbacks()
        ' A new Application and a new Connect per version; the COMAddIn argument is Nothing here.
        For Each version As String In {"11.0", "12.0", "14.0", "15.0"}
            outlookApp = New Outlook.Application(version)
            Dim connect As New lorviZa.Connect
            connect.OnConnection(outlookApp, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
            ' Every version gets the compose ribbon. Only 12.0 and 14.0 get a read ribbon, each in
            ' its own customUI schema namespace; 11.0 and 15.0 get Nothing.
            Assert.Contains("TabNewMailMessage", connect.GetCustomUI("Microsoft.Outlook.Mail.Compose"))
            Dim read As String = connect.GetCustomUI("Microsoft.Outlook.Mail.Read")
            Select Case version
                Case "12.0"
                    Assert.Contains("2006/01/customui", read)
                Case "14.0"
                    Assert.Contains("2009/07/customui", read)
                Case Else
                    Assert.Null(read)
            End Select
            Assert.Null(connect.GetCustomUI("Microsoft.Outlook.Appointment"))
        Next

        ' Every callback the read ribbon names is one that Connect answers for its controls.
        outlookApp = Nothing
        StartOutlook("12.0", HtmlMail)
        Assert.True(ribbon.Invalidations > 0)
        Dim customUI As XDocument = XDocument.Parse(addIn.GetCustomUI("Microsoft.Outlook.Mail.Read"))
        Dim answers As New Dictionary(Of String, Object)
        ' For each element with an id, each get* attribute names a method that is invoked with a
        ' HostControl of that id. A missing method makes GetMethod return Nothing and the Invoke
        ' fail. Results are keyed as "id.callback".
        For Each element As XElement In customUI.Descendants().Where(Function(e) e.Attribute("id") IsNot Nothing)
            For Each callback As XAttribute In element.Attributes().Where(Function(a) a.Name.LocalName.StartsWith("get"))
                answers(element.Attribute("id").Value & "." & callback.Name.LocalName) = GetType(lorviZa.Connect).GetMethod(callback.Value).Invoke(addIn, {New HostControl(element.Attribute("id").Value)})
            Next
        Next
        Assert.Equal("Eco print", answers("Print.getLabel"))
        Assert.Equal("Print with the Midanor fonts", answers("Print.getScreentip"))
        Assert.Equal("Settings", answers("Settings.getLabel"))
        ' No licence has been entered in this test, so Print is disabled and the MIDANOR group is
        ' hidden, while Settings stays visible.
        Assert.Equal(False, answers("Print.getEnabled"))
        Assert.Equal(True, answers("Print.getVisible"))
        Assert.Equal(False, answers("MIDANOR.getVisible"))
        Assert.Equal(True, answers("Settings.getVisible"))
        ' These callbacks are not invoked, only checked to exist as public methods of Connect.
        For Each name As String In {"onLoad", "loadImage", "onAction"}
            For Each callback As XAttribute In customUI.Descendants().Attributes(name)
                Assert.NotNull(GetType(lorviZa.Connect).GetMethod(callback.Value))
            Next
        Next
    End Sub

    <Fact>
    Public Sub Print_HtmlMail_PrintsACopyInTheEcoFonts_AndLeavesTheMailAsItWas()
        Dim mail As Outlook.MailItem = StartOutlook("12.0", HtmlMail)
        EnterBehindLicence()
        Click("Print")

        Dim jobs As String() = PrintedJobs()
        Assert.Single(jobs)
        Dim fonts As Dictionary(Of String, String) = RunFonts(jobs(0))
        ' MsoNormal gives Times New Roman at 12pt from the style sheet, which maps to the eco
        ' font.
        Assert.Equal("Midanor Times", fonts("Normal text"))
        ' The Big rule (Arial, 20pt) is expected to stay Arial, as is the font of size 7. The font
        ' of size 2 is expected to map.
        Assert.Equal("Arial", fonts("Big text"))
        Assert.Equal("Midanor Arial", fonts("Small font"))
        Assert.Equal("Arial", fonts("Huge font"))
        Assert.Equal("Midanor Arial", fonts("Inline Arial"))
        ' Verdana has no eco font, so it stays as it is.
        Assert.Equal("Verdana", fonts("Inline Verdana"))
        ' Font from the MsoNormal class, size from the inline style (10pt): both sources are
        ' combined.
        Assert.Equal("Midanor Times", fonts("Sized normal"))
        ' Both the style rule and the inline style at the fractional size 10.5pt are expected to
        ' map.
        Assert.Equal("Midanor Arial", fonts("Half rule"))
        Assert.Equal("Midanor Arial", fonts("Half inline"))
        ' Printing leaves the mail's own HTML untouched; the front window holds a different item,
        ' the copy that was printed.
        Assert.Equal(HtmlMail, mail.HTMLBody)
        Assert.NotSame(mail, outlookApp.ActiveInspector.CurrentItem)
    End Sub

    <Fact>
    Public Sub Print_PlainTextMail_PrintsItAsHtmlInThePlainTextMailsEcoFont()
        Dim mail As Outlook.MailItem = StartOutlook("14.0", "Dear Anne," & vbCrLf & "See you at ten.", False)
        EnterBehindLicence()
        Click("Print")

        Dim fonts As Dictionary(Of String, String) = RunFonts(PrintedJobs().Single())
        ' Each line of the plain text becomes its own run, in order, and every run gets the Arial
        ' eco font.
        Assert.Equal({"Dear Anne,", "See you at ten."}, fonts.Keys.ToArray())
        Assert.All(fonts.Values, Sub(font) Assert.Equal("Midanor Arial", font))
        ' The mail itself stays plain text with its body unchanged.
        Assert.Equal(Outlook.OlBodyFormat.olFormatPlain, mail.BodyFormat)
        Assert.Equal("Dear Anne," & vbCrLf & "See you at ten.", mail.Body)
    End Sub

    <Fact>
    Public Sub PrintWithOptions_AsksTheSavingOptionsThenWordsPrintDialog_ACancelInEitherPrintsNothing()
        StartOutlook("12.0", HtmlMail)
        EnterBehindLicence()
        ' Turns on the savings dialog, so PrintWithDialog shows SaveOptionsSettings before Word's
        ' print dialog.
        LibCommon.fontSettings.savingsDialog = True
        Dim asked As New List(Of String)

        Click("PrintWithDialog", Sub(form)
                                     asked.Add(form.GetType().Name)
                                     form.DialogResult = DialogResult.Cancel
                                 End Sub)
        ' Cancelling the first dialog stops everything: no second form is shown, nothing is
        ' printed, and only the mail's window is open.
        Assert.Equal({"SaveOptionsSettings"}, asked)
        Assert.Empty(PrintedJobs())
        Assert.Equal(1, outlookApp.Inspectors.Count)

        ' Word's Dialog.Show returns 0 for Cancel and -1 for OK. Here the savings dialog is
        ' accepted, but Word's print dialog is cancelled.
        outlookApp.WordApplication.DialogAnswer = 0
        Click("PrintWithDialog", Sub(form) CType(form.AcceptButton, Button).PerformClick())
        Assert.Empty(PrintedJobs())

        outlookApp.WordApplication.DialogAnswer = -1
        Click("PrintWithDialog", Sub(form) CType(form.AcceptButton, Button).PerformClick())
        Assert.Equal("Midanor Arial", RunFonts(PrintedJobs().Single())("Small font"))
    End Sub

    <Fact>
    Public Sub PrintedCopies_GoAtTheNextWindowActivation_OrWhenTheExplorerCloses()
        Dim mail As Outlook.MailItem = StartOutlook("12.0", HtmlMail)
        EnterBehindLicence()
        Click("Print")

        ' The copy's window is in front, without print buttons; a bar update there closes it.
        Dim copyWindow As Outlook.Inspector = outlookApp.ActiveInspector
        ' The copy's EntryID is kept, to check later whether the copy is still in the store.
        Dim copyID As String = CType(copyWindow.CurrentItem, Outlook.MailItem).EntryID
        Assert.False(addIn.getPrintVisibility(New HostControl("Print")))
        ' A command bar update in the copy's window closes it, and the mail's window comes back to
        ' the front with print visible again.
        copyWindow.CommandBars.RaiseOnUpdate()
        Assert.Same(mail.GetInspector, outlookApp.ActiveInspector)
        Assert.True(addIn.getPrintVisibility(New HostControl("Print")))
        ' Closing the window does not delete the copy from the store.
        Assert.Same(copyWindow.CurrentItem, outlookApp.Session.GetItemFromID(copyID))

        ' Activating another window deletes the copy, so looking it up by EntryID throws
        ' COMException while the original mail is still found.
        mail.GetInspector.Activate()
        Assert.Throws(Of COMException)(Function() outlookApp.Session.GetItemFromID(copyID))
        Assert.Same(mail, outlookApp.Session.GetItemFromID(mail.EntryID))

        ' A second Outlook window closing deletes the copies too; later activations find none left.
        Dim secondExplorer As Outlook.Explorer = outlookApp.Explorers.Add()
        Click("Print")
        copyID = CType(outlookApp.ActiveInspector.CurrentItem, Outlook.MailItem).EntryID
        ' Closing the extra explorer deletes the new copy without any window activation.
        secondExplorer.Close()
        Assert.Throws(Of COMException)(Function() outlookApp.Session.GetItemFromID(copyID))
        ' The activation that follows finds no copy left and shows no dialog.
        Assert.Empty(TestEnvironment.AnswerDialogs(Sub() mail.GetInspector.Activate()))
        Assert.Same(mail, outlookApp.Session.GetItemFromID(mail.EntryID))
    End Sub

    <Fact>
    Public Sub Settings_OpensTheSettingsDialog_AndItsOkRetranslatesTheRibbon()
        StartOutlook("12.0", HtmlMail)
        ' Taken after start-up, because loading the ribbon already invalidates it.
        Dim before As Integer = ribbon.Invalidations
        Dim asked As New List(Of String)
        Click("Settings", Sub(form)
                              asked.Add(form.GetType().Name)
                              form.DialogResult = DialogResult.OK
                          End Sub)
        Assert.Equal({"AppSettings"}, asked)
        Assert.True(ribbon.Invalidations > before)
    End Sub

    <Fact>
    Public Sub Outlook2003_Toolbar_PrintsFromOutlooksMailWindow_AndFromWordsThroughTheWordAddIn()
        ' Word 2003 runs the Word add-in and edits Outlook's unsent mail.
        Dim word As New Interop.Word.Application("11.0")
        ' The Word add-in runs in Word 11.0, which becomes Outlook's editor before StartOutlook.
        ' StartOutlook reuses this outlookApp.
        Dim wordAddIn As New dorlaRio.Connect
        wordAddIn.OnConnection(word, Extensibility.ext_ConnectMode.ext_cm_Startup, New Microsoft.Office.Core.COMAddIn, custom)
        wordAddIn.OnStartupComplete(custom)
        outlookApp = New Outlook.Application("11.0")
        outlookApp.WordApplication = word
        Dim received As Outlook.MailItem = StartOutlook("11.0", HtmlMail)

        ' A received mail's window (Outlook's editor) carries the add-in's own bar.
        Dim bar As Microsoft.Office.Core.CommandBar = received.GetInspector.CommandBars("Midanor")
        ' Command bar controls are 1-based; the bar holds the three buttons in this order.
        Assert.Equal({"Eco print", "Eco print with options", "Settings"}, Enumerable.Range(1, 3).Select(Function(i) bar.Controls(i).Caption).ToArray())
        ' Disabled until the licence is entered.
        Assert.False(bar.Controls(1).Enabled)
        EnterBehindLicence()
        Assert.Empty(TestEnvironment.AnswerDialogs(Sub() bar.Controls(1).Execute()))
        Assert.Equal("Midanor Times", RunFonts(PrintedJobs().Single())("Normal text"))

        ' A mail being written is a Word window: the Word add-in's button hands it over.
        Dim draft As Outlook.MailItem = NewMail(HtmlMail, True, False)
        draft.Display()
        ' Called by hand after the draft's Word window opens, so the buttons reflect the new
        ' window.
        UpdateButtonState()
        Dim wordButton As Microsoft.Office.Core.CommandBarButton = word.CommandBars("Midanor").Controls(1)
        Assert.Empty(TestEnvironment.AnswerDialogs(Sub() wordButton.Execute()))
        ' After the hand-over, the Word button's Parameter is expected to read "Not processed".
        Assert.Equal("Not processed", wordButton.Parameter)
        ' The draft's job is the second one. It uses the eco fonts, while the draft's own HTML
        ' never gains them.
        Assert.Equal(2, PrintedJobs().Length)
        Assert.Equal("Midanor Arial", RunFonts(PrintedJobs()(1))("Small font"))
        Assert.DoesNotContain("Midanor", draft.HTMLBody)
        ' Disconnected here because Dispose only disconnects addIn, not the Word add-in.
        wordAddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    <Fact>
    Public Sub WithoutLicence_NoFontIsListed_PrintIsDisabledAndItsGroupHidden()
        StartOutlook("12.0", HtmlMail)
        ' Without EnterBehindLicence the licence stays invalid, and no font is loaded for mapping.
        Assert.False(LibCommon.validApp)
        Assert.Equal(0, LibCommon.mFonts.Count)
        Assert.False(addIn.getEnabled(New HostControl("PrintWithDialog")))
        Assert.False(addIn.getGroupVisibility(New HostControl("MIDANOR")))
        Assert.True(addIn.getVisibility(New HostControl("Settings")))
    End Sub

End Class
