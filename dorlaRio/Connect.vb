' Connects to Word as a COM add-in and replaces or adds print commands. The document is printed
' from a hidden copy after the MidaNor fonts are installed and licensing is checked. OnConnection
' stores the Word application and loads the translator, the settings and the working folders.
' Ribbon callbacks, or the command bar buttons on older versions, route into btnPrint or
' btnPrintWithDialog, then into PrintEco. PrintEco saves and forces Word options, lets mainProcess
' prepare the copy, reselects rStart..rEnd in it, prints through Word's print dialog, and restores
' everything in finalProcessing and its Finally block. When the settings dialog reports a licence
' change, a BackgroundWorker reruns font setup and the licence check, then refreshes button state
' from validApp.
Imports Word = Interop.Word
Imports Extensibility
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.Office.Core
Imports ixneBex
Imports System.Drawing
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath

#Region " Read me for Add-in installation and setup information. "
' When run, the Add-in wizard prepared the registry for the Add-in.
' At a later time, if the Add-in becomes unavailable for reasons such as:
'   1) You moved this project to a computer other than which is was originally created on.
'   2) You chose 'Yes' when presented with a message asking if you wish to remove the Add-in.
'   3) Registry corruption.
' you will need to re-register the Add-in by building the midanor_Word.Setup project,
' right click the project in the Solution Explorer, then choose install.
#End Region

''' <summary>
'''   The object for implementing an Add-in.
''' </summary>
''' <seealso class='IDTExtensibility2' />
<ComVisible(True), GuidAttribute("8155D198-54CB-4DF1-8745-0CDED99CD46D"), ProgIdAttribute("dorlaRio.Connect")> Partial Public Class Connect
    Implements IDTExtensibility2
    Implements IRibbonExtensibility
#Region "public elements"
    ''' <summary>
    ''' Every Word call in this class goes through this reference. WithEvents lets WindowActivate be
    ''' handled, and OnDisconnection clears it.
    ''' </summary>
    Private WithEvents wordApp As Word.Application = Nothing
    ''' <summary>
    ''' The three command bar buttons are set only by Initialize2003Ui. They are WithEvents so their
    ''' Click handlers attach as soon as they are assigned.
    ''' </summary>
    Private WithEvents buttonPrint As CommandBarButton = Nothing
    Private WithEvents buttonWithDialog As CommandBarButton = Nothing
    Private WithEvents buttonSettings As CommandBarButton = Nothing
    Private oTranslater As clsTranslation = Nothing
    ''' <summary>
    ''' Set by the ribbon's load callback and Nothing until then, so every Invalidate call checks it
    ''' first.
    ''' </summary>
    Private oRib As IRibbonUI = Nothing
    Private midanorBar As UI2003.midanorToolBar = Nothing
    ''' <summary>
    ''' When True, GetCustomUI may return the version 14 markup and CommandHandler takes over the
    ''' built-in print commands. It starts False.
    ''' </summary>
    Private bOverwriteDefault As Boolean = False
    ''' <summary>
    ''' A new instance is created for each licence change. Assigning to a WithEvents field attaches
    ''' DoWork and RunWorkerCompleted to that instance.
    ''' </summary>
    Private WithEvents backgroundworker As BackgroundWorker = Nothing
    ''' <summary>
    ''' The hidden copy that PrintEco or printTheXMLdoc opens. finalProcessing closes it if it is
    ''' still open after a failure.
    ''' </summary>
    Private processDoc As Word.Document
    ''' <summary>
    ''' temperarelyFile is a bare file name. It is combined with myUserTempFolder to open, delete
    ''' and unlist the copy.
    ''' </summary>
    Private originalFile, temperarelyFile As String
    ''' <summary>
    ''' Character positions of the range reselected in the copy. rEnd &gt; rStart marks a non-empty
    ''' selection that may be printed on its own.
    ''' </summary>
    Private rEnd, rStart As Integer
    ''' <summary>
    ''' Chooses which end of the reselected range is scrolled into view: the start when True, the
    ''' end when False.
    ''' </summary>
    Private rStartIsActive As Boolean

    ''' <summary>
    '''   Implements the constructor for the Add-in object.
    '''   Place your initialization code within this method.
    ''' </summary>
    Public Sub New()
        ' Fields start as empty strings and zero positions, so a print run has defined values
        ' before anything else assigns them.
        originalFile = ""
        temperarelyFile = ""
        rEnd = 0
        rStart = 0
        rStartIsActive = False
    End Sub

    ''' <summary>
    '''      Implements the OnBeginShutdown method of the IDTExtensibility2 interface.
    '''      Receives notification that the application is being unloaded.
    ''' </summary>
    ''' <param term='custom'>
    '''      Array of parameters that are host application specific.
    ''' </param>
    ''' <remarks></remarks>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnBeginShutdown(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub

    ''' <summary>
    '''      Implements the OnAddInsUpdate method of the IDTExtensibility2 interface.
    '''      Receives notification that the collection of Add-ins has changed.
    ''' </summary>
    ''' <param term='custom'>
    '''      <para>Array of parameters that are host application specific.</para>
    ''' </param>
    ''' <remarks></remarks>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    ''' <summary>
    '''      Implements the OnConnection method of the IDTExtensibility2 interface.
    '''      Receives notification that the Add-in is being loaded.
    ''' </summary>
    ''' <param term='application'>
    '''      Root object of the host application.
    ''' </param>
    ''' <param term='connectMode'>
    '''      Describes how the Add-in is being loaded.
    ''' </param>
    ''' <param term='addInInst'>
    '''      Object representing this Add-in.
    ''' </param>
    ''' <param term='custom'>
    '''      <para>Array of parameters that are host application specific.</para>
    ''' </param>
    ''' <remarks></remarks>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnConnection(ByVal app As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnConnection
        ' wordApp must be set before initMainProcess, which reads wordApp.Language. Visual styles
        ' are enabled before any add-in form is created.
        Try
            wordApp = DirectCast(app, Word.Application)
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            initMainProcess()

            ' Word raises OnStartupComplete only for add-ins loaded during startup. When loaded
            ' later, for example from the add-ins dialog, it is called here so the same setup
            ' still runs.
            If connectMode <> ext_ConnectMode.ext_cm_Startup Then
                Me.OnStartupComplete(custom)
            End If
        Catch ex As Exception
            ' Exceptions are shown rather than rethrown, so a failing setup does not stop Word
            ' from loading.
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    Private Sub wordApp_WindowActivate(ByVal Doc As Word.Document, ByVal Wn As Word.Window) Handles wordApp.WindowActivate
        Try
            ' E-mail windows are skipped, so the Midanor bar is shown only for normal
            ' documents.
            If Doc.Kind <> Word.WdDocumentKind.wdDocumentEmail Then
                ' Returns Nothing when no command bar named Midanor exists, hence the test before
                ' showing it.
                Dim cBar As CommandBar = getCommandBar("Midanor")
                If Not cBar Is Nothing Then cBar.Visible = True
            End If
        Catch x As Exception
            MessageBox.Show(x.Message & Constants.vbNewLine & Constants.vbNewLine & x.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    '''     Implements the OnDisconnection method of the IDTExtensibility2 interface.
    '''     Receives notification that the Add-in is being unloaded.
    ''' </summary>
    ''' <param term='disconnectMode'>
    '''      Describes how the Add-in is being unloaded.
    ''' </param>
    ''' <param term='custom'>
    '''      Array of parameters that are host application specific.
    ''' </param>
    ''' <remarks></remarks>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        ' References to Word and Office objects are dropped first. The two collect-and-wait passes
        ' then finalize their COM wrappers, so Word is not kept alive by this add-in. The second
        ' pass catches objects freed by finalizers that ran in the first.
        Try
            clearVars()
            backgroundworker = Nothing
            nsmgr = Nothing
            oTranslater = Nothing
            midanorBar = Nothing
            buttonPrint = Nothing
            buttonWithDialog = Nothing
            buttonSettings = Nothing
            oRib = Nothing
            wordApp = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' Office asks for the ribbon markup once per ribbon. Example: Version "14.0" with
    ''' bOverwriteDefault False gives WordCustomUI, and only "14." plus True gives WordCustomUI14.
    ''' Returning Nothing before OnConnection has set wordApp means no custom ribbon.
    ''' </summary>
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        If Not wordApp Is Nothing Then
            If wordApp.Version.StartsWith("14.") And bOverwriteDefault Then
                Return My.Resources.WordCustomUI14
            Else
                Return My.Resources.WordCustomUI
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Callback for the ribbon's load event. The IRibbonUI is kept so controls can be refreshed
    ''' later.
    ''' </summary>
    Public Sub ribbonLoaded(ByVal ribbon As IRibbonUI)
        oRib = ribbon
    End Sub

    ''' <summary>
    ''' Invalidate makes Office call every label, visibility and enabled callback again. This is how
    ''' new translations and a changed validApp reach the ribbon.
    ''' </summary>
    Public Sub invalidateRibbon()
        If Not oRib Is Nothing Then
            oRib.Invalidate()
        End If
    End Sub

    Public Function getGroupVisibility(ByVal control As IRibbonControl) As Boolean
        ' The upper-casing makes the id test case-insensitive. The MIDANOR group stays hidden
        ' until validApp is True.
        If control.Id.ToUpper = "MIDANOR" Then

            Return validApp
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The SETTINGS control follows the showSettingsOption setting, and the id test is
    ''' case-insensitive. Every other control using this callback stays visible.
    ''' </summary>
    Public Function getVisibility(ByVal control As IRibbonControl) As Boolean
        If control.Id.ToUpper = "SETTINGS" Then
            Return fontSettings.showSettingsOption
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Image callback. The name gets the "_2007_" prefix; for example "Print" reads resource
    ''' "_2007_Print", which must be an Icon. It is converted to a bitmap and then to IPictureDisp,
    ''' the picture type the ribbon accepts.
    ''' </summary>
    Public Function LoadRibbonImage(ByVal image As String) As stdole.IPictureDisp
        Return PictureConverter.ImageToPictureDisp(CType(My.Resources.ResourceManager.GetObject("_2007_" & image), Icon).ToBitmap)
    End Function

    ''' <summary>
    ''' The eco controls borrow their text from Word's own built-in controls, so labels match Word's
    ''' UI language. Each id ending in 2 shares its source with the plain id, and unknown ids get an
    ''' empty label.
    ''' </summary>
    Public Function getLabel2(ByVal control As IRibbonControl) As String
        Select Case control.Id
            Case "ecoFilePrint", "ecoFilePrint2"
                Return wordApp.CommandBars.GetLabelMso("FilePrint")
            Case "ecoFilePrintQuick", "ecoFilePrintQuick2"
                Return wordApp.CommandBars.GetLabelMso("FilePrintQuick")
            Case "ecoFilePrintPreview"
                Return wordApp.CommandBars.GetLabelMso("FilePrintPreview")
            Case "ecoGroupPrintPreviewPrint"
                Return wordApp.CommandBars.GetLabelMso("GroupPrintPreviewPrint")
            Case "ecoPrintOptionsMenuWord"
                Return wordApp.CommandBars.GetLabelMso("PrintOptionsMenuWord")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Same id-to-built-in mapping as getLabel2, applied to screentips.
    ''' </summary>
    Public Function getScreentip2(ByVal control As IRibbonControl) As String
        Select Case control.Id
            Case "ecoFilePrint", "ecoFilePrint2"
                Return wordApp.CommandBars.GetScreentipMso("FilePrint")
            Case "ecoFilePrintQuick", "ecoFilePrintQuick2"
                Return wordApp.CommandBars.GetScreentipMso("FilePrintQuick")
            Case "ecoFilePrintPreview"
                Return wordApp.CommandBars.GetScreentipMso("FilePrintPreview")
            Case "ecoGroupPrintPreviewPrint"
                Return wordApp.CommandBars.GetScreentipMso("GroupPrintPreviewPrint")
            Case "ecoPrintOptionsMenuWord"
                Return wordApp.CommandBars.GetScreentipMso("PrintOptionsMenuWord")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Same id-to-built-in mapping as getLabel2, applied to supertips.
    ''' </summary>
    Public Function getSupertip2(ByVal control As IRibbonControl) As String
        Select Case control.Id
            Case "ecoFilePrint", "ecoFilePrint2"
                Return wordApp.CommandBars.GetSupertipMso("FilePrint")
            Case "ecoFilePrintQuick", "ecoFilePrintQuick2"
                Return wordApp.CommandBars.GetSupertipMso("FilePrintQuick")
            Case "ecoFilePrintPreview"
                Return wordApp.CommandBars.GetSupertipMso("FilePrintPreview")
            Case "ecoGroupPrintPreviewPrint"
                Return wordApp.CommandBars.GetSupertipMso("GroupPrintPreviewPrint")
            Case "ecoPrintOptionsMenuWord"
                Return wordApp.CommandBars.GetSupertipMso("PrintOptionsMenuWord")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Looks up the control id in the RibbonAndMenu section and keeps only the text before the
    ''' first "|". Example: "Abc|Def" gives InStr 4 and Left(…, 3) = "Abc". A missing or empty value
    ''' falls back to the id. With no dictionary file set, the label is empty.
    ''' </summary>
    Public Function getLabel(ByVal control As IRibbonControl) As String
        Dim newText As String = ""
        If guiTranslator.dictionary.fileSet Then
            newText = guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", control.Id)
            If InStr(newText, "|") > 0 Then
                newText = Left(newText, InStr(newText, "|") - 1)
            End If
            If Len(newText) <= 0 Then
                newText = control.Id
            End If
        End If
        Return newText
    End Function

    ''' <summary>
    ''' Uses the key id &amp; "_ScreenTip", with the same "|" cut as getLabel. An empty result falls
    ''' back to the bare control id, not to a tip text.
    ''' </summary>
    Public Function getScreenTip(ByVal control As IRibbonControl) As String
        Dim newTip As String = ""
        If guiTranslator.dictionary.fileSet Then
            newTip = guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", control.Id & "_ScreenTip")
            If InStr(newTip, "|") > 0 Then
                newTip = Left(newTip, InStr(newTip, "|") - 1)
            End If
            If Len(newTip) <= 0 Then
                newTip = control.Id
            End If
        End If
        Return newTip
    End Function

    ''' <summary>
    ''' Every control wired to this callback is enabled only while validApp is True.
    ''' UpdateButtonState invalidates the ribbon so the value is read again.
    ''' </summary>
    Public Function getEnabled(ByVal control As IRibbonControl) As Boolean
        Return validApp
    End Function

    ''' <summary>
    ''' Handler for repurposed built-in commands. With bOverwriteDefault set, cancelDefault is True
    ''' for any id routed here, so Word's own action never runs, even for ids not listed. Otherwise
    ''' Word runs its built-in command unchanged.
    ''' </summary>
    Public Sub CommandHandler(ByVal control As IRibbonControl, ByRef cancelDefault As Boolean)
        If bOverwriteDefault Then
            Select Case control.Id
                Case "PrintPreviewAndPrint"
                    Me.wordApp.CommandBars.ExecuteMso("FilePrint")
                Case "FilePrintQuick"
                    btnPrint()
                Case "FilePrint"
                    btnPrintWithDialog()
            End Select
            cancelDefault = True
        Else
            cancelDefault = False
        End If
    End Sub

    ''' <summary>
    ''' eco ids forward to the matching built-in command; Print, PrintWithDialog and Settings run
    ''' this add-in's code. Any other id does nothing.
    ''' </summary>
    Public Sub ActionHandler(ByVal control As IRibbonControl)
        Select Case control.Id
            Case "ecoFilePrint", "ecoFilePrint2"
                wordApp.CommandBars.ExecuteMso("FilePrint")
            Case "ecoFilePrintQuick", "ecoFilePrintQuick2"
                wordApp.CommandBars.ExecuteMso("FilePrintQuick")
            Case "ecoFilePrintPreview"
                wordApp.CommandBars.ExecuteMso("FilePrintPreview")
            Case "ecoPrintOptionsMenuWord"
                wordApp.CommandBars.ExecuteMso("PrintOptionsMenuWord")
            Case "Print"
                btnPrint()
            Case "PrintWithDialog"
                btnPrintWithDialog()
            Case "Settings"
                displaySettings()
        End Select
    End Sub

#Region "button click events"
    ''' <summary>
    ''' Parameter becomes "Processed" only when a non-email document was sent to btnPrint. Checking
    ''' Documents.Count first avoids reading ActiveWindow when no document is open.
    ''' </summary>
    Private Sub buttonPrint_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonPrint.Click
        Dim activeDoc As Word.Document
        Try
            Ctrl.Parameter = "Not processed"

            If wordApp.Documents.Count > 0 Then
                activeDoc = wordApp.ActiveWindow.Document
                If activeDoc.Kind <> Word.WdDocumentKind.wdDocumentEmail Then
                    btnPrint()
                    Ctrl.Parameter = "Processed"
                End If
                activeDoc = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as buttonPrint_Click, but prints through the dialog path.
    ''' </summary>
    Private Sub buttonWithDialog_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonWithDialog.Click
        Dim activeDoc As Word.Document
        Try
            Ctrl.Parameter = "Not processed"

            If wordApp.Documents.Count > 0 Then
                activeDoc = wordApp.ActiveWindow.Document
                If activeDoc.Kind <> Word.WdDocumentKind.wdDocumentEmail Then
                    btnPrintWithDialog()
                    Ctrl.Parameter = "Processed"
                End If
                activeDoc = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    Private Sub buttonSettings_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonSettings.Click
        Try
            displaySettings()
        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' MidaNorsPresent(True) must pass before printing. PrintEco(False) then executes Word's print
    ''' dialog without showing it.
    ''' </summary>
    Private Sub btnPrint()
        Try
            If MidaNorsPresent(True) Then
                PrintEco(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' Same gate as btnPrint, but PrintEco(True) shows Word's print dialog and may first show the
    ''' save options dialog.
    ''' </summary>
    Private Sub btnPrintWithDialog()
        Try
            If MidaNorsPresent(True) Then
                PrintEco(True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Shows the settings form only when initForm succeeds, and acts only on OK. It retranslates
    ''' the UI and, when the licence changed, starts background font and licence setup.
    ''' </summary>
    Private Sub displaySettings()
        Try
            Dim dlg As New AppSettings
            If dlg.initForm Then
                If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Do RetranslatePage
                    If Val(wordApp.Version) < 12 Then
                        If Not midanorBar Is Nothing Then
                            If Not buttonPrint Is Nothing Then midanorBar.translateButton(buttonPrint)
                            If Not buttonWithDialog Is Nothing Then midanorBar.translateButton(buttonWithDialog)
                            If Not buttonSettings Is Nothing Then midanorBar.translateButton(buttonSettings)
                        End If
                    Else
                        invalidateRibbon()
                    End If
                    If dlg.bLicChanged Then
                        ' A fresh worker is made each time so its events bind to the new instance.
                        ' The long font and licence work then runs off the UI thread.
                        backgroundworker = New BackgroundWorker()
                        backgroundworker.RunWorkerAsync()
                    End If
                End If
            End If
            dlg = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
        ' These passes sit outside the Try, so COM wrappers made while the dialog was open are
        ' released even after an error.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Cleanup that PrintEco's Finally always runs. It closes the copy, deletes it and the "~$"
    ''' file, removes it from the recent list and drops shared objects. Errors are swallowed so the
    ''' window unlock in Finally still happens.
    ''' </summary>
    Private Sub finalProcessing()
        Try
            ' Ctrl+Break interruption is turned back on only while Word is visible.
            If wordApp.Visible Then wordApp.EnableCancelKey = Word.WdEnableCancelKey.wdCancelInterrupt
            ' A copy still open after a failed print is closed first, so that its file can go.
            If Not processDoc Is Nothing Then processDoc.Close(False)
            If File.Exists(myUserTempFolder & "\" & temperarelyFile) Then
                File.Delete(myUserTempFolder & "\" & temperarelyFile)
            End If
            ' Example: temperarelyFile "abcdef.docx" gives "~$def.docx", which is deleted if it
            ' exists in the temp folder.
            Dim DeleteAFile As String = "~$" & temperarelyFile.Substring(3)
            If File.Exists(myUserTempFolder & "\" & DeleteAFile) Then
                File.Delete(myUserTempFolder & "\" & DeleteAFile)
            End If
            ' The hidden Documents.Open adds the copy to Word's recent files list, so it is taken
            ' out again here.
            removeFromRecentFiles(temperarelyFile, myUserTempFolder)
            processDoc = Nothing
            nsmgr = Nothing
            processStyle = Nothing
            normalStyle = Nothing
        Catch x As Exception
        Finally
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()

            ' Runs from Finally so this step is reached even when a step above threw.
            If wordApp.Visible Then lockUnlockWindow(True)
        End Try
    End Sub

    ''' <summary>
    ''' Exits at once without a valid licence. Word options are captured before anything changes, so
    ''' the Finally block can put them back on every path after that point.
    ''' </summary>
    Private Sub PrintEco(withDialog As Boolean)
        If Not validApp Then
            Exit Sub
        End If
        Dim sucessfull As Boolean = True
        Dim protectiontype As Word.WdProtectionType = Word.WdProtectionType.wdNoProtection
        'installMidaNors
        mFonts.installMidaNors()
        Dim printBackground, confirmConversions, saveNormalPrompt, savePropertiesPrompt, LocalNetworkFile, BackgroundSave, createBackup As Boolean
        ' If reading Options throws, version 14 reports the PROTECTED_VIEW message and other
        ' versions the raw error. Nothing has been changed yet, so leaving here needs no restore.
        Try
            printBackground = wordApp.Options.PrintBackground
            confirmConversions = wordApp.Options.ConfirmConversions
            LocalNetworkFile = wordApp.Options.LocalNetworkFile
            BackgroundSave = wordApp.Options.BackgroundSave
            saveNormalPrompt = wordApp.Options.SaveNormalPrompt
            savePropertiesPrompt = wordApp.Options.SavePropertiesPrompt
            createBackup = wordApp.Options.CreateBackup
        Catch ex As System.Runtime.InteropServices.COMException
            If Val(wordApp.Version) = 14 Then
                guiTranslator.displayMsg("PROTECTED_VIEW", MsgBoxStyle.Critical, "Midanor")
            Else
                MessageBox.Show(ex.Message & Environment.NewLine & Environment.NewLine & ex.StackTrace, "Midanor")
            End If
            Exit Sub
        End Try
        ' With background printing off, Execute finishes before the copy is closed and deleted.
        ' Conversion, save-prompt and backup options are switched off so no extra dialogs or files
        ' appear while the copy is handled.
        Try
            Dim theOptions = wordApp.Options
            theOptions.PrintBackground = False
            theOptions.ConfirmConversions = False
            theOptions.LocalNetworkFile = False
            theOptions.BackgroundSave = True
            theOptions.SaveNormalPrompt = False
            theOptions.SavePropertiesPrompt = False
            theOptions.CreateBackup = False
            theOptions = Nothing

            ' The save options dialog appears only on the dialog path with savingsDialog enabled.
            ' Cancel clears sucessfull, so nothing prints, but the Finally still restores state.
            If withDialog And fontSettings.savingsDialog Then
                fontSettings.readSaveOptionsSettings()
                Dim SaveOptions As New SaveOptionsSettings
                If SaveOptions.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    sucessfull = False
                End If
                wordApp.ScreenRefresh()
                SaveOptions = Nothing
            End If

            ' AndAlso skips mainProcess after a cancel. A True result is taken to mean the copy at
            ' myUserTempFolder\temperarelyFile can be opened next.
            If sucessfull AndAlso mainProcess(True) Then
                ' The original document is kept so it can be reactivated once the copy has been
                ' printed and closed.
                Dim activeDoc As Word.Document = wordApp.ActiveDocument
                processDoc = wordApp.Documents.Open(myUserTempFolder & "\" & temperarelyFile, Visible:=False)

                If Not processDoc Is Nothing Then
                    processDoc.Activate()
                    ' Protection is read on the original document. When it is protected, the
                    ' positions are zeroed, so rEnd > rStart is False and selection printing is
                    ' skipped.
                    If activeDoc.ProtectionType = Word.WdProtectionType.wdNoProtection Then
                        wordApp.Selection.SetRange(rStart, rEnd)
                    Else
                        rEnd = 0
                        rStart = 0
                    End If

                    Dim ranOrgDoc As Word.Range = wordApp.Selection.Range
                    ' Collapsing to one point and scrolling it into view shows the user's own
                    ' position in the copy. For example, a selection made backwards keeps its
                    ' start visible.
                    ranOrgDoc.Collapse(IIf(rStartIsActive, Word.WdCollapseDirection.wdCollapseStart, Word.WdCollapseDirection.wdCollapseEnd))
                    wordApp.ActiveWindow.View.Zoom.PageFit = Word.WdPageFit.wdPageFitBestFit
                    wordApp.ActiveWindow.ScrollIntoView(ranOrgDoc)
                    Dim PrintDialog As Word.Dialog = wordApp.Dialogs(Word.WdWordDialog.wdDialogFilePrint)
                    ' Dialog arguments such as Range are reached only through late binding, hence
                    ' InvokeMember. Example: rStart 10 and rEnd 25 print the selection, while
                    ' rStart = rEnd = 5 leaves the dialog's own range.
                    If fontSettings.directSelectionPrint And rEnd > rStart Then
                        PrintDialog.GetType().InvokeMember("Range", _
                                                            BindingFlags.SetProperty Or BindingFlags.Public Or BindingFlags.Instance, _
                                                            Nothing, _
                                                            PrintDialog, _
                                                            New Object() {CInt(Word.WdPrintOutRange.wdPrintSelection)}, _
                                                            System.Globalization.CultureInfo.InvariantCulture)
                    End If
                    ' Display returns -1 when the user clicks OK, and only then does Execute
                    ' print. Without the dialog, Execute prints at once with the dialog's current
                    ' settings.
                    If withDialog Then
                        If PrintDialog.Display = -1 Then
                            PrintDialog.Execute()
                        End If
                    Else
                        PrintDialog.Execute()
                    End If
                    PrintDialog = Nothing
                    ' Closed without saving, so any changes in the copy are discarded.
                    processDoc.Close(False)
                    processDoc = Nothing
                End If
                activeDoc.Activate()
                activeDoc = Nothing
            End If
        Catch x As Exception
            ' Errors are shown, and the Finally below still runs.
            MessageBox.Show(x.Message & Constants.vbNewLine & Constants.vbNewLine & x.StackTrace, "Midanor")
        Finally
            ' The save options settings are reloaded on every outcome, whether or not the dialog
            ' was shown or printing succeeded.
            fontSettings.readSaveOptionsSettings()
            finalProcessing()
            ' Restores the values captured at the start of this sub, undoing the forced
            ' settings above, also when printing failed.
            Dim theOptions2 = wordApp.Options
            theOptions2.PrintBackground = printBackground
            theOptions2.ConfirmConversions = confirmConversions
            theOptions2.LocalNetworkFile = LocalNetworkFile
            theOptions2.BackgroundSave = BackgroundSave
            theOptions2.SaveNormalPrompt = saveNormalPrompt
            theOptions2.SavePropertiesPrompt = savePropertiesPrompt
            theOptions2.CreateBackup = createBackup
            theOptions2 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens an existing file hidden, prints it and closes it even if PrintOut throws. The file is
    ''' deleted afterwards. A missing file does nothing.
    ''' </summary>
    Private Sub printTheXMLdoc(xmlFileName As String)
        Try
            If File.Exists(xmlFileName) Then
                processDoc = wordApp.Documents.Open(xmlFileName, Visible:=False)
                If Not processDoc Is Nothing Then
                    Try
                        processDoc.PrintOut()
                    Finally
                        processDoc.Close(False)
                    End Try
                    processDoc = Nothing
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
                File.Delete(xmlFileName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Constants.vbNewLine & Constants.vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the active document's WordML to the XML file, leaving the document itself open,
    ''' unsaved edits included. Returns True only when a non-empty file was written, and False
    ''' on any exception.
    ''' </summary>
    Private Function saveAsXML() As Boolean
        Try
            ' WriteAllText creates or overwrites the file at myUserAppPath\temperarelyFile with
            ' the document's WordML text.
            File.WriteAllText(myUserAppPath & "\" & temperarelyFile, wordApp.ActiveDocument.Range.XML)
            If File.Exists(myUserAppPath & "\" & temperarelyFile) Then
                Return My.Computer.FileSystem.GetFileInfo(myUserAppPath & "\" & temperarelyFile).Length > 0
            End If
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' RecentFiles is 1-based and compared on Name only, ignoring case and folder. Only the first
    ''' match is deleted. Leaving the loop after Delete avoids indexing past the shortened list.
    ''' </summary>
    Public Sub removeFromRecentFiles(ByVal mruFileName As String, ByVal pathName As String)
        Try
            Dim iCount As Integer = wordApp.RecentFiles.Count
            For iMRU As Integer = 1 To iCount
                If UCase(wordApp.RecentFiles(iMRU).Name) = UCase(mruFileName) Then
                    wordApp.RecentFiles(iMRU).Delete()
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

#End Region

#Region " Private functions "

    ''' <summary>
    ''' The language id is read before the translator is initialised, and settings are loaded before
    ''' the folder check. Or does not short-circuit, so all four folder checks run and one message
    ''' covers any failure.
    ''' </summary>
    Private Sub initMainProcess()
        officeLanguageID = CStr(wordApp.Language)
        iniGuiTranslator()
        fontSettings = New MidaNorSettings
        fontSettings.readSettings()
        If Not checkDirDataExist(myCommonAppPath) Or Not checkDirDataExist(myUserAppPath) Or Not checkDirDataExist(myUserAppDataPath) Or Not checkDirDataExist(myUserTempFolder) Then
            guiTranslator.displayMsg("NOAPPIOACCES", MsgBoxStyle.Critical, "Midanor")
        End If
    End Sub

    ''' <summary>
    ''' Builds the pre-ribbon toolbar. The print buttons start enabled per validApp. The settings
    ''' button is created only when showSettingsOption is set and is always enabled.
    ''' </summary>
    Private Sub Initialize2003Ui()
        midanorBar = New UI2003.midanorToolBar(wordApp)
        buttonPrint = midanorBar.createButton("Print", _
                                    "Print", _
                                    My.Resources.afdrukken, _
                                    My.Resources.afdrukkenMask, _
                                    validApp)

        buttonWithDialog = midanorBar.createButton("PrintWithDialog", _
                                    "PrintWithDialog", _
                                    My.Resources.geavanceerd, _
                                    My.Resources.geavanceerdMask, _
                                    validApp)
        If fontSettings.showSettingsOption Then
            buttonSettings = midanorBar.createButton("Settings", _
                                    "Settings", _
                                    My.Resources.instellingen, _
                                    My.Resources.instellingenMask, _
                                    True)
        End If
    End Sub

    ' returns the command bar with the specified name
    Private Function getCommandBar(ByVal commandBarName As String) As CommandBar
        ' Linear search by exact, case-sensitive name, returning the first match or Nothing.
        Dim iCommandBar As CommandBar = Nothing
        For Each commandBar As CommandBar In wordApp.CommandBars
            If commandBar.Name = commandBarName Then
                Return commandBar
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs on the worker thread and redoes all fonts. Full settings and fonts are applied only
    ''' when MidanorSettings.xml is newer than the ticks stored in the registry; otherwise
    ''' configUserFonts(…, True) runs. Example: with no stored value, lastConfigDate is DateTime's
    ''' minimum, so the first run always takes the full path.
    ''' </summary>
    Private Sub backgroundworker_DoWork(ByVal sender As Object, _
                                  ByVal e As DoWorkEventArgs) _
                                  Handles backgroundworker.DoWork
        ' Do some time-consuming work on this thread.
        uninstallAllFonts()
        Dim myIniFile As New clsIniFile
        With myIniFile
            If .SetFileName(myCommonAppPath & "\MidanorSettings.xml", False) Then
                ' check the zip fonts if changed or not installed
                checkAndUnzipFontZipFiles()
                Dim lastConfigDate As New DateTime
                Dim regDate As String = readRegistryValue("Midanor", "lastConfigDate")
                If regDate.Length > 0 Then
                    ' The registry holds the file's LastWriteTime as a Ticks string, written
                    ' below, so CLng turns it back into the same DateTime.
                    lastConfigDate = New DateTime(CLng(regDate))
                End If
                Dim settingsFile As New FileInfo(myCommonAppPath & "\MidanorSettings.xml")
                If settingsFile.LastWriteTime > lastConfigDate Then
                    ' Update the user settings
                    configUserSettings(myIniFile)
                    ' Update the list of fonts to install for the user
                    configUserFonts(myIniFile)
                    writeRegistryValue("Midanor", "lastConfigDate", settingsFile.LastWriteTime.Ticks)
                Else
                    configUserFonts(myIniFile, True)
                End If
            End If
        End With
        myIniFile = Nothing
        Dim cLic As cLicManager = Nothing
        Try
            cLic = CheckLicense()
            ' Home-type module ids pass CheckLicenseHome, then CheckLicenseHome2, which can
            ' withdraw validity and uninstall the fonts again. The enterprise id uses
            ' CheckLicenseEnterprise. Any other id leaves validApp as it was.
            If cLic.softwareModuleID = "EFHM01" Or cLic.softwareModuleID = "EFSB01" Then
                validApp = CheckLicenseHome(cLic, "WORD01")
                If validApp Then
                    mFonts.installMidaNors()
                    ' Buttons are refreshed between the two home checks, so they reflect the first
                    ' result before the second check finishes.
                    UpdateButtonState()
                    ' check office if installed
                    validApp = CheckLicenseHome2(cLic)
                    If Not validApp Then
                        mFonts.uninstallMidaNors()
                    End If
                End If
            ElseIf cLic.softwareModuleID = "EFEN01" Then
                validApp = CheckLicenseEnterprise(cLic, "WORD01")
                If validApp Then
                    mFonts.installMidaNors()
                End If
            End If
        Catch x As Exception
            ' Licence errors are shown only when showMessages is on. The detailed message includes
            ' the exception text when there is one.
            If fontSettings.showMessages Then
                If x.Message.Length > 0 Then
                    guiTranslator.displayMsg("INVALID_LIC_FILE2", MsgBoxStyle.Critical, "Midanor", vbNewLine & vbNewLine & x.Message)
                Else
                    guiTranslator.displayMsg("INVALID_LIC_FILE", MsgBoxStyle.Critical, "Midanor")
                End If
            End If
        Finally
            ' The licence file is closed on every outcome, including when CheckLicense itself
            ' threw after returning nothing.
            If Not cLic Is Nothing Then
                cLic.closeLicFile()
            End If
            cLic = Nothing
        End Try
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' Refreshes from validApp again after the licence result is final. RunWorkerCompleted
        ' refreshes once more afterwards.
        UpdateButtonState()
    End Sub

    ''' <summary>
    ''' Same font and settings steps as backgroundworker_DoWork, but validity comes from bValidApp.
    ''' When it is True, the "WORD01" module must be activated, or the exception below reports it
    ''' and validApp stays False.
    ''' </summary>
    Private Sub backgroundworker_DoWorkEx(ByVal bValidApp As Boolean)
        ' Do some time-consuming work on this thread.
        uninstallAllFonts()
        Dim myIniFile As New clsIniFile
        With myIniFile
            If .SetFileName(myCommonAppPath & "\MidanorSettings.xml", False) Then
                ' check the zip fonts if changed or not installed
                checkAndUnzipFontZipFiles()
                Dim lastConfigDate As New DateTime
                Dim regDate As String = readRegistryValue("Midanor", "lastConfigDate")
                If regDate.Length > 0 Then
                    lastConfigDate = New DateTime(CLng(regDate))
                End If
                Dim settingsFile As New FileInfo(myCommonAppPath & "\MidanorSettings.xml")
                If settingsFile.LastWriteTime > lastConfigDate Then
                    ' Update the user settings
                    configUserSettings(myIniFile)
                    ' Update the list of fonts to install for the user
                    configUserFonts(myIniFile)
                    writeRegistryValue("Midanor", "lastConfigDate", settingsFile.LastWriteTime.Ticks)
                Else
                    configUserFonts(myIniFile, True)
                End If
            End If
        End With
        myIniFile = Nothing
        Dim cLic As cLicManager = Nothing
        Try
            cLic = CheckLicense()
            ' With bValidApp False, the licence is only opened and closed, and validApp stays
            ' False.
            validApp = bValidApp
            If validApp Then
                validApp = cLic.isModuleActvated("WORD01")
                If Not validApp Then
                    Throw New Exception("Module: " & cLic.getModuleName("WORD01") & vbNewLine & "Not activated")
                End If
                getProcessValue(cLic)
                mFonts.installMidaNors()
            End If
        Catch x As Exception
            If fontSettings.showMessages Then
                If x.Message.Length > 0 Then
                    guiTranslator.displayMsg("INVALID_LIC_FILE2", MsgBoxStyle.Critical, "Midanor", vbNewLine & vbNewLine & x.Message)
                Else
                    guiTranslator.displayMsg("INVALID_LIC_FILE", MsgBoxStyle.Critical, "Midanor")
                End If
            End If
        Finally
            If Not cLic Is Nothing Then
                cLic.closeLicFile()
            End If
            cLic = Nothing
        End Try
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        UpdateButtonState()
    End Sub

    ''' <summary>
    ''' Example: Version "11.0" gives Val 11, so the toolbar buttons' Enabled is set directly. Newer
    ''' versions invalidate the ribbon so getEnabled and getGroupVisibility read validApp again.
    ''' </summary>
    Private Sub UpdateButtonState()
        If Val(wordApp.Version) <= 11 Then
            buttonPrint.Enabled = validApp
            buttonWithDialog.Enabled = validApp
        Else
            If Not oRib Is Nothing Then oRib.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the thread that started it when a synchronization context
    ''' exists. It refreshes the buttons and brings a visible Word window to the front.
    ''' </summary>
    Private Sub backgroundworker_RunWorkerCompleted( _
        ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) _
        Handles backgroundworker.RunWorkerCompleted
        UpdateButtonState()
        If wordApp.Visible Then wordApp.Activate()
    End Sub

#End Region

End Class
