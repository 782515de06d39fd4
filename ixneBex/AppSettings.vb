' Settings dialog that loads saved options and per-font settings into its controls, writes them
' back on OK, and shows license details and license actions. initForm must be called before the
' form is shown: it sets up the shared GUI translator, reads the shared settings object, and fills
' the language combo and font list, returning False when the settings cannot be read. Font edits
' live in the controls and are copied into a font object only when the selection moves away from
' it or OK is pressed; lastIndex records which item the controls belong to. License data is read
' lazily when the license or help tab is selected, guarded by bLicLoaded, and every license action
' clears that flag and re-runs the tab handler to refresh.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports LicProtector

Public Class AppSettings

    ''' <summary>
    ''' Index of the font whose values the font controls currently show; -1 until the first
    ''' selection, so that first selection copies nothing back into any font.
    ''' </summary>
    Private lastIndex As Integer = -1
    ''' <summary>
    ''' Starts True, so switching tabs reads no license data until the language combo handler or a
    ''' license action clears it.
    ''' </summary>
    Private bLicLoaded As Boolean = True
    ''' <summary>
    ''' Set True after a successful activation, a transfer or a download, so the caller can tell the
    ''' license changed; nothing here resets it.
    ''' </summary>
    Public bLicChanged As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Returns True only when the settings were read and the controls filled; an exception is shown
    ''' in a message box and the function then falls through to the default False.
    ''' </summary>
    Public Function initForm() As Boolean
        Try
            lblVersion.Text = "v " & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString

            ' The translator has to exist before the settings branch below, which translates
            ' controls and lists languages through it.
            Call LibCommon.iniGuiTranslator()

            ' The settings object is created once and shared through LibCommon, so OK later writes
            ' to the same instance that was read here.
            If LibCommon.fontSettings Is Nothing Then LibCommon.fontSettings = New MidaNorSettings
            ' Everything below, including filling the font list, runs only when the settings are
            ' read successfully.
            If LibCommon.fontSettings.readSettings(Nothing, False) Then

                If Not LibCommon.guiTranslator Is Nothing Then
                    If LibCommon.guiTranslator.dictionariesCount > 0 Then
                        LibCommon.guiTranslator.TranslateFormControls(Me)
                    End If
                End If

                Dim gui_language As String
                ' The combo holds full language names; OK and the combo handler map the selected
                ' name back to a language ID, so both sides must use the full-name form.
                For Each gui_language In LibCommon.guiTranslator.GetAvailableLanguageItems(eGetLanguageProperty.byFullLanguageName)
                    cboLanguage.Items.Add(gui_language)
                Next


                chkConvertColorToBlack.Checked = LibCommon.fontSettings.convertColorToBlack
                chkConvertTables.Checked = LibCommon.fontSettings.convertTables
                chkDirectSelectionPrint.Checked = LibCommon.fontSettings.directSelectionPrint
                chkShowMessages.Checked = LibCommon.fontSettings.showMessages
                chkSavingOptions.Checked = LibCommon.fontSettings.savingsDialog
                ' Each radio is set by comparing the stored option with its own value, so one is
                ' checked when the stored value matches one of the three, and none is checked
                ' otherwise.
                rbWithoutPictures.Checked = LibCommon.fontSettings.printPictures = MidaNorSettings.PictureOption.withoutPictures
                chkSlideText.Checked = LibCommon.fontSettings.slideText
                rbGrayscalePictures.Checked = LibCommon.fontSettings.printPictures = MidaNorSettings.PictureOption.grayscalePicures
                rbPrintPictures.Checked = LibCommon.fontSettings.printPictures = MidaNorSettings.PictureOption.printPictures

                ' The stored frequency is an integer matched against each option's Tag; every Tag
                ' must convert with CInt or this throws, and OK writes the same Tag values back.
                optUpdate_Never.Checked = LibCommon.fontSettings.updateFrequency = CInt(optUpdate_Never.Tag)
                optUpdate_OnceAWeek.Checked = LibCommon.fontSettings.updateFrequency = CInt(optUpdate_OnceAWeek.Tag)
                optUpdate_OnceAMonth.Checked = LibCommon.fontSettings.updateFrequency = CInt(optUpdate_OnceAMonth.Tag)
                optUpdate_OncePerSixMonths.Checked = LibCommon.fontSettings.updateFrequency = CInt(optUpdate_OncePerSixMonths.Tag)

                ' With two or more dictionaries the stored language ID is turned into its full
                ' name and selected; with exactly one, the only entry is selected and the combo is
                ' locked; with none, nothing is selected. A changed selection fires the combo
                ' handler, which retranslates the form and clears bLicLoaded.
                If (LibCommon.guiTranslator.dictionariesCount > 1) Then
                    Dim guiLang As String = LibCommon.guiTranslator.GetLanguage_ItemByItem(eGetLanguageProperty.byLanguageID, LibCommon.fontSettings.guiLanguage, eGetLanguageProperty.byFullLanguageName)
                    LibCommon.SetComboValue(cboLanguage, guiLang, "")
                ElseIf (LibCommon.guiTranslator.dictionariesCount = 1) Then
                    cboLanguage.SelectedIndex = 0
                    cboLanguage.Enabled = False
                End If

                ' The list items are the entries of LibCommon.mFonts, and the handlers below edit
                ' the item objects taken back out of the list.
                For Each myFont As clsFont In LibCommon.mFonts

                    lstFonts.Items.Add(myFont)

                Next

                ' Selecting index 0 fires the selection handler; with lastIndex still -1 it loads
                ' the first font into the controls without saving anything.
                If lstFonts.Items.Count > 0 Then
                    lstFonts.SelectedIndex = 0
                    enabledFontControls(True)
                Else
                    enabledFontControls(False)
                End If

                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try


    End Function
    ''' <summary>
    ''' Toggles the per-font editing controls; they are disabled when the font list is empty so no
    ''' values are edited without a font to hold them.
    ''' </summary>
    Private Sub enabledFontControls(ByVal setEnabled As Boolean)

        chkConvert.Enabled = setEnabled
        lblMin.Enabled = setEnabled
        lblMax.Enabled = setEnabled
        SpinMinSize.Enabled = setEnabled
        SpinMaxSize.Enabled = setEnabled
        chkFontForPlaintextMail.Enabled = setEnabled

    End Sub
    ''' <summary>
    ''' The selection handler only saves a font when the selection moves away from it, so the
    ''' current font's control values are copied here first; then every option is written and saved,
    ''' and setting DialogResult closes the dialog when it is shown modally.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        If Not lstFonts.SelectedItem Is Nothing Then

            Dim myFont As clsFont = lstFonts.SelectedItem

            ' Checking chkConvert sets Disabled to True; the selection handler reads it back the
            ' same way, so the value round-trips.
            myFont.Disabled = chkConvert.Checked
            myFont.MinSize = SpinMinSize.Value
            myFont.MaxSize = SpinMaxSize.Value
            myFont.PlainTextMail = chkFontForPlaintextMail.Checked
        End If


        'write settings
        If Not LibCommon.fontSettings Is Nothing Then
            LibCommon.fontSettings.guiLanguage = LibCommon.guiTranslator.GetLanguage_ItemByItem(eGetLanguageProperty.byFullLanguageName, CStr(cboLanguage.SelectedItem), eGetLanguageProperty.byLanguageID)
            LibCommon.fontSettings.convertColorToBlack = chkConvertColorToBlack.Checked
            LibCommon.fontSettings.convertTables = chkConvertTables.Checked
            LibCommon.fontSettings.directSelectionPrint = chkDirectSelectionPrint.Checked
            LibCommon.fontSettings.slideText = chkSlideText.Checked
            ' If no radio is checked, printPictures keeps its previous value; the update-frequency
            ' chain below behaves the same way.
            If rbWithoutPictures.Checked Then
                LibCommon.fontSettings.printPictures = MidaNorSettings.PictureOption.withoutPictures
            ElseIf rbGrayscalePictures.Checked Then
                LibCommon.fontSettings.printPictures = MidaNorSettings.PictureOption.grayscalePicures
            ElseIf rbPrintPictures.Checked Then
                LibCommon.fontSettings.printPictures = MidaNorSettings.PictureOption.printPictures
            End If

            LibCommon.fontSettings.showMessages = chkShowMessages.Checked
            LibCommon.fontSettings.savingsDialog = chkSavingOptions.Checked

            If optUpdate_Never.Checked Then
                LibCommon.fontSettings.updateFrequency = CInt(optUpdate_Never.Tag)
            ElseIf optUpdate_OnceAWeek.Checked Then
                LibCommon.fontSettings.updateFrequency = CInt(optUpdate_OnceAWeek.Tag)
            ElseIf optUpdate_OnceAMonth.Checked Then
                LibCommon.fontSettings.updateFrequency = CInt(optUpdate_OnceAMonth.Tag)
            ElseIf optUpdate_OncePerSixMonths.Checked Then
                LibCommon.fontSettings.updateFrequency = CInt(optUpdate_OncePerSixMonths.Tag)
            End If

            ' All options assigned above are persisted in one call after every field has been set.
            LibCommon.fontSettings.writeSettings()
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Cancel writes no settings, but values already copied into font objects by the selection
    ''' handler stay in those objects.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Saves the control values into the previously shown font, then loads the newly selected one.
    ''' Example: with lastIndex 0 and the user choosing item 2, the controls are written into item
    ''' 0, item 2's values fill the controls, and lastIndex becomes 2.
    ''' </summary>
    Private Sub lstFonts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFonts.SelectedIndexChanged

        Dim myFont As clsFont = Nothing

        If lastIndex = -1 Then
            lastIndex = lstFonts.SelectedIndex
        Else
            ' Re-selecting the shown item changes nothing, so any unsaved control values are kept.
            If lstFonts.SelectedIndex = lastIndex Then Exit Sub

            If Not lstFonts.SelectedIndex = lastIndex Then
                If Not lstFonts.Items(lastIndex) Is Nothing Then
                    myFont = lstFonts.Items(lastIndex)
                    myFont.Disabled = chkConvert.Checked
                    myFont.MinSize = SpinMinSize.Value
                    myFont.MaxSize = SpinMaxSize.Value
                    myFont.PlainTextMail = chkFontForPlaintextMail.Checked
                End If
            End If
        End If

        myFont = lstFonts.SelectedItem

        chkConvert.Checked = myFont.Disabled
        ' Both spinners keep the NumericUpDown defaults of 0 to 100. SpinMinSize's upper bound
        ' follows SpinMaxSize's value, so the maximum is set first; a stored size outside 0 to
        ' 100 throws on assignment.
        SpinMaxSize.Value = myFont.MaxSize
        SpinMinSize.Value = myFont.MinSize
        chkFontForPlaintextMail.Checked = myFont.PlainTextMail

        ' Recorded last, so the next change knows which item the controls now belong to.
        lastIndex = lstFonts.SelectedIndex

    End Sub
    ''' <summary>
    ''' Retranslates the form into the chosen language and clears bLicLoaded, so license text built
    ''' in the old language, such as the module error suffix and the date culture, is rebuilt when a
    ''' license tab is next selected.
    ''' </summary>
    Private Sub cboLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged

        If cboLanguage.Items.Count > 0 Then
            Try

                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                If Not IsNothing(cboLanguage.SelectedItem) Then
                    LibCommon.guiTranslator.dictionaryLanguage = LibCommon.guiTranslator.GetLanguage_ItemByItem(eGetLanguageProperty.byFullLanguageName, CStr(cboLanguage.SelectedItem), eGetLanguageProperty.byLanguageID)
                    LibCommon.guiTranslator.TranslateFormControls(Me)
                End If
                bLicLoaded = False
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
            Finally
                ' Restored in Finally so the wait cursor is cleared even when translation throws.
                Me.Cursor = System.Windows.Forms.Cursors.Arrow
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Merges by font name compared case-insensitively, so "arial" matches "Arial": an existing
    ''' entry takes the new names and module ID and is selected; otherwise the new item is appended
    ''' and selected. Either selection fires the selection handler, which first saves the previously
    ''' shown font.
    ''' </summary>
    Private Sub addNewListItem(ByVal newItem As clsFont)

        Dim availableFont As clsFont = Nothing

        For Each listFont As clsFont In lstFonts.Items
            If listFont.fontName.ToUpper = newItem.fontName.ToUpper Then
                availableFont = listFont
                Exit For
            End If
        Next

        If Not availableFont Is Nothing Then

            availableFont.MidaNorName = newItem.MidaNorName
            availableFont.MidaNorNames = newItem.MidaNorNames
            availableFont.moduleID = newItem.moduleID

            lstFonts.SelectedItem = availableFont

        Else
            lstFonts.Items.Add(newItem)
            lstFonts.SelectedIndex = lstFonts.Items.Count - 1
        End If
    End Sub
    ''' <summary>
    ''' Opens the license file under the common application path with the translator's current code,
    ''' shows its content, and closes it again.
    ''' </summary>
    Private Sub btnShowLicenseContent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowLicenseContent.Click
        Dim licManager As cLicManager = New cLicManager(LibCommon.myCommonAppPath & "\Midanor.lic", LibCommon.guiTranslator.currentLPcode)
        licManager.showLicFile()
        licManager.closeLicFile()
        licManager = Nothing
    End Sub
    ''' <summary>
    ''' Keeps the minimum no larger than the maximum: if the maximum drops from 20 to 12 while the
    ''' minimum is 14, the minimum becomes 12 and its upper bound becomes 12; the value is lowered
    ''' before the bound.
    ''' </summary>
    Private Sub SpinMaxSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpinMaxSize.ValueChanged
        If SpinMinSize.Value > SpinMaxSize.Value Then
            SpinMinSize.Value = SpinMaxSize.Value
        End If
        SpinMinSize.Maximum = SpinMaxSize.Value
    End Sub
    Private Sub chkFontForPlaintextMail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFontForPlaintextMail.CheckedChanged

    End Sub
    ''' <summary>
    ''' Closes the dialog, then opens the default mail client with a prepared order message that
    ''' carries install code 12 and the Windows domain name.
    ''' </summary>
    Private Sub btnBuy_Click(sender As System.Object, e As System.EventArgs) Handles btnBuy.Click
        Me.Close()

        Dim strCode As String = txtCode12.Text
        ' Percent-encoded CR LF, which the mailto body needs to break lines.
        Dim br As String = "%0D%0A"

        Process.Start("mailto:sales@vendor.example?subject=Request Midanor software" & _
                      "&body=L.S." & br & br & _
                      "I would like to order Midanor Software." & br & _
                      "Company name: " & br & _
                      "No. of workstations: " & br & br & _
                      "Code 12: " & strCode & br & _
                      "Windows domain: " & LibCommon.getDomainName() & br & br & _
                      "Kind Regards," & br)


    End Sub
    Private Sub llFAQ_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llFAQ.LinkClicked
        ' The link label's own text is the target passed to Process.Start, so that text must be
        ' something the shell can open.
        Process.Start(CType(sender, LinkLabel).Text)
    End Sub
    Private Sub llUserManual_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llUserManual.LinkClicked
        Process.Start(CType(sender, LinkLabel).Text)
    End Sub
    Private Sub rbWithoutPictures_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbWithoutPictures.CheckedChanged
        ' The slide text option can only be changed while printing without pictures is chosen.
        chkSlideText.Enabled = rbWithoutPictures.Checked
    End Sub
    ''' <summary>
    ''' Also called directly with Nothing after license actions; it checks SelectedTab, so a refresh
    ''' happens only when the help or license tab is the current one. The help branch does not set
    ''' bLicLoaded, so it re-reads the license on each visit while the flag is False.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If (TabControl1.SelectedTab.Name = "tbHelp") AndAlso Not bLicLoaded Then

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Dim licManager As cLicManager = New cLicManager(LibCommon.myCommonAppPath & "\Midanor.lic", LibCommon.guiTranslator.currentLPcode)

            If licManager.licReadyForUse Then

                ' The update label and link are hidden for one specific module ID and shown for
                ' all others.
                lblUpdates.Visible = (licManager.softwareModuleID <> "EFEN01")
                llUpdates.Visible = (licManager.softwareModuleID <> "EFEN01")

            End If

            licManager.closeLicFile()
            licManager = Nothing

            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        End If

        If (TabControl1.SelectedTab.Name = "tbLicense") AndAlso Not bLicLoaded Then
            Try

                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                txtDomain.Text = LibCommon.getDomainName()
                lblModules.Text = String.Empty

                Dim licManager As cLicManager = New cLicManager(LibCommon.myCommonAppPath & "\Midanor.lic", LibCommon.guiTranslator.currentLPcode)
                ' The license details below are filled only when PrepareAdvanced returns 0.
                If licManager.PrepareAdvanced = 0 Then

                    ' The module string holds ID and display name pairs separated by semicolons;
                    ' stepping by 2 reads the ID at each even index and its name at the next one,
                    ' so "A;Alpha;B;Beta" gives the IDs at 0 and 2.
                    Dim strModuleNames As String = licManager.getModuleNames(True, False)
                    Dim strModuleName() As String = strModuleNames.Split(";"c)

                    Dim ixModule As Integer
                    For ixModule = 0 To strModuleName.Length - 1 Step 2

                        ' Result 0 lists the module either with the translated error suffix, when
                        ' verification is 2, or with an optional expiry date; result 1 lists it
                        ' with its expiry date; any other result leaves the module out.
                        Select Case licManager.validateModule(strModuleName(ixModule), False)

                            Case 0

                                If licManager.getVerification(strModuleName(ixModule)) = 2 Then

                                    ' A newline is added only when the label already has text, so
                                    ' the list never starts with a blank line.
                                    lblModules.Text &= If(lblModules.Text.Length > 0, vbNewLine, String.Empty) & strModuleName(ixModule + 1) & " (" & LibCommon.guiTranslator.dictionary.GetKeyValue("AppSettings", "lblModuleError") & ")"

                                Else
                                    'module OK
                                    lblModules.Text &= If(lblModules.Text.Length > 0, vbNewLine, String.Empty) & strModuleName(ixModule + 1)

                                    'expire date
                                    Dim vExpireDate As Date? = licManager.getModuleExpireDateEx(strModuleName(ixModule))
                                    If vExpireDate.HasValue Then
                                        ' The short date pattern "d" uses a culture built from
                                        ' currentLanguageCode parsed as a numeric culture ID; a
                                        ' non-numeric code throws and ends in the message box
                                        ' below.
                                        lblModules.Text &= " (" & vExpireDate.Value.ToString("d", New CultureInfo(Integer.Parse(LibCommon.guiTranslator.currentLanguageCode))) & ")"
                                    End If

                                End If

                            Case 1

                                lblModules.Text &= If(lblModules.Text.Length > 0, vbNewLine, String.Empty) & strModuleName(ixModule + 1) & " (" & licManager.getModuleExpireDate(strModuleName(ixModule)).ToString("d", New CultureInfo(Integer.Parse(LibCommon.guiTranslator.currentLanguageCode))) & ")"

                            Case Else
                        End Select
                    Next


                    ' Code 12 is also the code that btnBuy puts into the order mail.
                    txtCode1.Text = licManager.getInstallCode(1)
                    txtCode2.Text = licManager.getInstallCode(2)
                    txtCode3.Text = licManager.getInstallCode(3)
                    txtCode4.Text = licManager.getInstallCode(4)
                    txtCode5.Text = licManager.getInstallCode(5)
                    txtCode6.Text = licManager.getInstallCode(6)
                    txtCode7.Text = licManager.getInstallCode(7)
                    txtCode8.Text = licManager.getInstallCode(8)
                    txtCode9.Text = licManager.getInstallCode(9)
                    txtCode10.Text = licManager.getInstallCode(10)
                    txtCode11.Text = licManager.getInstallCode(11)
                    txtCode12.Text = licManager.getInstallCode(12)

                    ' The buy button appears only for one module ID and only when validateModule
                    ' returns more than 0 for it; the activation, transfer and download buttons
                    ' appear for either of two other IDs.
                    btnBuy.Visible = (licManager.softwareModuleID = "EFEN01" AndAlso licManager.validateModule(licManager.softwareModuleID, False) > 0)
                    btnActivationKey.Visible = (licManager.softwareModuleID = "EFHM01") Or (licManager.softwareModuleID = "EFSB01")

                    btnTransferLicense.Visible = (licManager.softwareModuleID = "EFHM01") Or (licManager.softwareModuleID = "EFSB01")
                    btnDownloadLicense.Visible = (licManager.softwareModuleID = "EFHM01") Or (licManager.softwareModuleID = "EFSB01")

                    ' Transfer and download are enabled only when a serial exists and verification
                    ' is not 2.
                    btnTransferLicense.Enabled = Not String.IsNullOrEmpty(licManager.getSerial(licManager.softwareModuleID)) AndAlso Not licManager.getVerification(licManager.softwareModuleID) = 2
                    btnDownloadLicense.Enabled = Not String.IsNullOrEmpty(licManager.getSerial(licManager.softwareModuleID)) AndAlso Not licManager.getVerification(licManager.softwareModuleID) = 2

                    lblUpdates.Visible = (licManager.softwareModuleID <> "EFEN01")
                    llUpdates.Visible = (licManager.softwareModuleID <> "EFEN01")

                End If

                licManager.closeLicFile()
                licManager = Nothing
                ' Set True even when PrepareAdvanced fails, but not when an exception skips this
                ' line, so the next selection of the tab tries again.
                bLicLoaded = True

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = System.Windows.Forms.Cursors.Arrow
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Asks for a key; a blank entry does nothing. A key recognized as a serial is rejected;
    ''' otherwise the activation is applied, the license is uploaded, a registry flag records
    ''' whether the upload returned 0, and the license tabs are refreshed.
    ''' </summary>
    Private Sub btnActivationKey_Click(sender As System.Object, e As System.EventArgs) Handles btnActivationKey.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim iErr As Integer
        Dim licManager As cLicManager = New cLicManager(LibCommon.myCommonAppPath & "\Midanor.lic", LibCommon.guiTranslator.currentLPcode)

        Dim inputBoxValue As String = InputBox(btnActivationKey.Text, Me.Text)

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' InputBox returns an empty string when cancelled, so cancelling follows the same path as
        ' a blank entry.
        If inputBoxValue.Trim.Length > 0 Then

            If licManager.isKeySerial(inputBoxValue.Trim) Then

                LibCommon.guiTranslator.displayMsg("KEY_INVALID", MessageBoxIcon.Error, "Midanor", "", "")
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                licManager.closeLicFile()

            Else

                ' The web pages display is switched on for the activation, off during the upload,
                ' and on again after it.
                licManager.displayWAPages(True)
                iErr = licManager.applyActivation(inputBoxValue.Trim)
                If iErr = 0 Then
                    licManager.displayWAPages(False)

                    If licManager.UploadLicense("Midanor", licManager.softwareModuleID, licManager.getSerial(licManager.softwareModuleID), "default", "YOUR_LICENSE_SERVICE_PASSWORD", True) = 0 Then
                        LibCommon.writeRegistryValue("Midanor", "checkRegistered", "1")
                    Else
                        LibCommon.writeRegistryValue("Midanor", "checkRegistered", "0")
                    End If
                    licManager.displayWAPages(True)
                    licManager.closeLicFile()

                    bLicChanged = True
                    bLicLoaded = False

                    ' Clearing bLicLoaded above makes this call rebuild the license tab, provided
                    ' it is the current tab.
                    TabControl1_SelectedIndexChanged(Nothing, EventArgs.Empty)

                Else
                    MessageBox.Show(licManager.getMessage(iErr), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    licManager.closeLicFile()
                End If
            End If
        End If
        licManager = Nothing
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Accepts a server certificate only when there are no SSL policy errors; because it is
    ''' assigned through ServicePointManager, it applies process-wide to HTTPS requests made after
    ''' that assignment.
    ''' </summary>
    Private Function CertificateValidationCallBack(ByVal sender As Object,
                                                   ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate,
                                                   ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain,
                                                   ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Runs only when TransferLicense returns 0: the serial is posted to the server, the license
    ''' file is closed, the transfer message is shown and the tabs are refreshed. Exceptions from
    ''' the request are caught without any message, so those last steps follow whether or not the
    ''' post succeeded.
    ''' </summary>
    Private Sub btnTransferLicense_Click(sender As System.Object, e As System.EventArgs) Handles btnTransferLicense.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim licManager As cLicManager = New cLicManager(LibCommon.myCommonAppPath & "\Midanor.lic", LibCommon.guiTranslator.currentLPcode)

        If licManager.TransferLicense = 0 Then

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' Dashes are removed from the serial, so "AB-CD-EF" is sent as "sysCode=ABCDEF".
                Dim strRequest As String = "sysCode=" & licManager.getSerial(licManager.softwareModuleID).Replace("-", "")
                Dim byteBuffer As Byte() = System.Text.Encoding.UTF8.GetBytes(strRequest)

                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CertificateValidationCallBack

                Dim request As System.Net.WebRequest = System.Net.WebRequest.Create("https://home.vendor.example")

                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                ' The length is the UTF-8 byte count, which is what the request stream expects,
                ' not the character count.
                request.ContentLength = byteBuffer.Length

                Dim dataStream As Stream = request.GetRequestStream()
                dataStream.Write(byteBuffer, 0, byteBuffer.Length)
                dataStream.Close()

                Dim response As System.Net.WebResponse = request.GetResponse()

                ' The response body is read only when the server answers with status 200 OK.
                If CType(response, Net.HttpWebResponse).StatusCode = Net.HttpStatusCode.OK Then

                    dataStream = response.GetResponseStream()
                    Dim reader As StreamReader = New StreamReader(dataStream)
                    Dim responseFromServer As String = reader.ReadToEnd()

                    reader.Close()
                    dataStream.Close()
                    response.Close()

                End If
            Catch ex As Exception

            End Try
            licManager.closeLicFile()
            LibCommon.guiTranslator.displayMsg("LICENSE_TRANSFERRED", MessageBoxIcon.Information, "Midanor", "", "")

            bLicChanged = True
            bLicLoaded = False

            TabControl1_SelectedIndexChanged(Nothing, EventArgs.Empty)

        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            licManager.closeLicFile()
        End If
        licManager = Nothing
        Me.Cursor = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Downloads the license for the current module and serial; on a return value of 0 the file is
    ''' closed, both flags are updated and the license tabs are refreshed, and otherwise the file is
    ''' only closed.
    ''' </summary>
    Private Sub btnDownloadLicense_Click(sender As System.Object, e As System.EventArgs) Handles btnDownloadLicense.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim licManager As cLicManager = New cLicManager(LibCommon.myCommonAppPath & "\Midanor.lic", LibCommon.guiTranslator.currentLPcode)
        licManager.displayWAPages(True)
        If licManager.DownloadLicense("Midanor", licManager.softwareModuleID, licManager.getSerial(licManager.softwareModuleID), "default", "YOUR_LICENSE_SERVICE_PASSWORD", True) = 0 Then

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            licManager.closeLicFile()

            bLicChanged = True
            bLicLoaded = False

            TabControl1_SelectedIndexChanged(Nothing, EventArgs.Empty)
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            licManager.closeLicFile()
        End If

        licManager = Nothing
        Me.Cursor = Cursors.Hand
    End Sub
    Private Sub llUpdates_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llUpdates.LinkClicked
        ' As with the other links, the label's text is opened directly.
        Process.Start(CType(sender, LinkLabel).Text)
    End Sub
End Class
