<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppSettings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lstFonts = New System.Windows.Forms.ListBox()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.chkConvert = New System.Windows.Forms.CheckBox()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblAvailableFonts = New System.Windows.Forms.Label()
        Me.SpinMinSize = New System.Windows.Forms.NumericUpDown()
        Me.SpinMaxSize = New System.Windows.Forms.NumericUpDown()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbCommon = New System.Windows.Forms.TabPage()
        Me.gbOptions = New System.Windows.Forms.GroupBox()
        Me.chkSavingOptions = New System.Windows.Forms.CheckBox()
        Me.chkShowMessages = New System.Windows.Forms.CheckBox()
        Me.gbUpdateFrequency = New System.Windows.Forms.GroupBox()
        Me.optUpdate_OnceAWeek = New System.Windows.Forms.RadioButton()
        Me.optUpdate_OncePerSixMonths = New System.Windows.Forms.RadioButton()
        Me.optUpdate_Never = New System.Windows.Forms.RadioButton()
        Me.optUpdate_OnceAMonth = New System.Windows.Forms.RadioButton()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.tbFonts = New System.Windows.Forms.TabPage()
        Me.chkFontForPlaintextMail = New System.Windows.Forms.CheckBox()
        Me.btnDownloadFont = New System.Windows.Forms.Button()
        Me.tbOptions = New System.Windows.Forms.TabPage()
        Me.gbPictures = New System.Windows.Forms.GroupBox()
        Me.chkSlideText = New System.Windows.Forms.CheckBox()
        Me.rbPrintPictures = New System.Windows.Forms.RadioButton()
        Me.rbGrayscalePictures = New System.Windows.Forms.RadioButton()
        Me.rbWithoutPictures = New System.Windows.Forms.RadioButton()
        Me.gbText = New System.Windows.Forms.GroupBox()
        Me.chkConvertTables = New System.Windows.Forms.CheckBox()
        Me.chkDirectSelectionPrint = New System.Windows.Forms.CheckBox()
        Me.chkConvertColorToBlack = New System.Windows.Forms.CheckBox()
        Me.tbLicense = New System.Windows.Forms.TabPage()
        Me.btnDownloadLicense = New System.Windows.Forms.Button()
        Me.btnActivationKey = New System.Windows.Forms.Button()
        Me.btnTransferLicense = New System.Windows.Forms.Button()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtCode6 = New System.Windows.Forms.Label()
        Me.txtCode5 = New System.Windows.Forms.Label()
        Me.txtCode4 = New System.Windows.Forms.Label()
        Me.txtCode3 = New System.Windows.Forms.Label()
        Me.txtCode2 = New System.Windows.Forms.Label()
        Me.lblCode6 = New System.Windows.Forms.Label()
        Me.lblCode5 = New System.Windows.Forms.Label()
        Me.lblCode4 = New System.Windows.Forms.Label()
        Me.lblCode3 = New System.Windows.Forms.Label()
        Me.lblCode2 = New System.Windows.Forms.Label()
        Me.lblCode1 = New System.Windows.Forms.Label()
        Me.txtCode1 = New System.Windows.Forms.Label()
        Me.gbCodes = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtCode12 = New System.Windows.Forms.Label()
        Me.txtCode11 = New System.Windows.Forms.Label()
        Me.txtCode10 = New System.Windows.Forms.Label()
        Me.txtCode9 = New System.Windows.Forms.Label()
        Me.txtCode8 = New System.Windows.Forms.Label()
        Me.lblCode12 = New System.Windows.Forms.Label()
        Me.lblCode11 = New System.Windows.Forms.Label()
        Me.lblCode10 = New System.Windows.Forms.Label()
        Me.lblCode9 = New System.Windows.Forms.Label()
        Me.lblCode8 = New System.Windows.Forms.Label()
        Me.lblCode7 = New System.Windows.Forms.Label()
        Me.txtCode7 = New System.Windows.Forms.Label()
        Me.lblModules = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblDomain = New System.Windows.Forms.Label()
        Me.txtDomain = New System.Windows.Forms.Label()
        Me.gbModules = New System.Windows.Forms.Label()
        Me.btnBuy = New System.Windows.Forms.Button()
        Me.tbHelp = New System.Windows.Forms.TabPage()
        Me.llUserManual = New System.Windows.Forms.LinkLabel()
        Me.llFAQ = New System.Windows.Forms.LinkLabel()
        Me.lblUserManual = New System.Windows.Forms.Label()
        Me.lblFAQ = New System.Windows.Forms.Label()
        Me.btnShowLicenseContent = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.llUpdates = New System.Windows.Forms.LinkLabel()
        Me.lblUpdates = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.SpinMinSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinMaxSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tbCommon.SuspendLayout()
        Me.gbOptions.SuspendLayout()
        Me.gbUpdateFrequency.SuspendLayout()
        Me.tbFonts.SuspendLayout()
        Me.tbOptions.SuspendLayout()
        Me.gbPictures.SuspendLayout()
        Me.gbText.SuspendLayout()
        Me.tbLicense.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.tbHelp.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(447, 362)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.MenuText
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.ForeColor = System.Drawing.SystemColors.MenuText
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'lstFonts
        '
        Me.lstFonts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFonts.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lstFonts.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lstFonts.FormattingEnabled = True
        Me.lstFonts.Location = New System.Drawing.Point(6, 26)
        Me.lstFonts.Name = "lstFonts"
        Me.lstFonts.Size = New System.Drawing.Size(329, 212)
        Me.lstFonts.TabIndex = 1
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lblMin.Location = New System.Drawing.Point(351, 59)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(104, 13)
        Me.lblMin.TabIndex = 2
        Me.lblMin.Text = "Minimum size [point]:"
        '
        'chkConvert
        '
        Me.chkConvert.AutoSize = True
        Me.chkConvert.ForeColor = System.Drawing.SystemColors.MenuText
        Me.chkConvert.Location = New System.Drawing.Point(354, 26)
        Me.chkConvert.Name = "chkConvert"
        Me.chkConvert.Size = New System.Drawing.Size(61, 17)
        Me.chkConvert.TabIndex = 3
        Me.chkConvert.Text = "Disable"
        Me.chkConvert.UseVisualStyleBackColor = True
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lblMax.Location = New System.Drawing.Point(351, 92)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(107, 13)
        Me.lblMax.TabIndex = 4
        Me.lblMax.Text = "Maximum size [point]:"
        '
        'lblAvailableFonts
        '
        Me.lblAvailableFonts.AutoSize = True
        Me.lblAvailableFonts.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lblAvailableFonts.Location = New System.Drawing.Point(3, 7)
        Me.lblAvailableFonts.Name = "lblAvailableFonts"
        Me.lblAvailableFonts.Size = New System.Drawing.Size(76, 13)
        Me.lblAvailableFonts.TabIndex = 5
        Me.lblAvailableFonts.Text = "Available fonts"
        '
        'SpinMinSize
        '
        Me.SpinMinSize.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SpinMinSize.ForeColor = System.Drawing.SystemColors.MenuText
        Me.SpinMinSize.Location = New System.Drawing.Point(492, 59)
        Me.SpinMinSize.Name = "SpinMinSize"
        Me.SpinMinSize.Size = New System.Drawing.Size(64, 20)
        Me.SpinMinSize.TabIndex = 8
        Me.SpinMinSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SpinMaxSize
        '
        Me.SpinMaxSize.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SpinMaxSize.ForeColor = System.Drawing.SystemColors.MenuText
        Me.SpinMaxSize.Location = New System.Drawing.Point(492, 90)
        Me.SpinMaxSize.Name = "SpinMaxSize"
        Me.SpinMaxSize.Size = New System.Drawing.Size(64, 20)
        Me.SpinMaxSize.TabIndex = 9
        Me.SpinMaxSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoSize = True
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Panel1.Size = New System.Drawing.Size(596, 81)
        Me.Panel1.TabIndex = 15
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbCommon)
        Me.TabControl1.Controls.Add(Me.tbFonts)
        Me.TabControl1.Controls.Add(Me.tbOptions)
        Me.TabControl1.Controls.Add(Me.tbLicense)
        Me.TabControl1.Controls.Add(Me.tbHelp)
        Me.TabControl1.Location = New System.Drawing.Point(7, 87)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(584, 269)
        Me.TabControl1.TabIndex = 16
        '
        'tbCommon
        '
        Me.tbCommon.Controls.Add(Me.gbOptions)
        Me.tbCommon.Controls.Add(Me.gbUpdateFrequency)
        Me.tbCommon.Controls.Add(Me.lblLanguage)
        Me.tbCommon.Controls.Add(Me.cboLanguage)
        Me.tbCommon.Location = New System.Drawing.Point(4, 22)
        Me.tbCommon.Name = "tbCommon"
        Me.tbCommon.Padding = New System.Windows.Forms.Padding(3)
        Me.tbCommon.Size = New System.Drawing.Size(576, 243)
        Me.tbCommon.TabIndex = 1
        Me.tbCommon.Text = "Common"
        Me.tbCommon.UseVisualStyleBackColor = True
        '
        'gbOptions
        '
        Me.gbOptions.Controls.Add(Me.chkSavingOptions)
        Me.gbOptions.Controls.Add(Me.chkShowMessages)
        Me.gbOptions.Location = New System.Drawing.Point(6, 57)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(338, 76)
        Me.gbOptions.TabIndex = 2
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "Options"
        '
        'chkSavingOptions
        '
        Me.chkSavingOptions.AutoSize = True
        Me.chkSavingOptions.Location = New System.Drawing.Point(15, 47)
        Me.chkSavingOptions.Name = "chkSavingOptions"
        Me.chkSavingOptions.Size = New System.Drawing.Size(264, 17)
        Me.chkSavingOptions.TabIndex = 16
        Me.chkSavingOptions.Text = "Show savings options dialog with advaced printing"
        Me.chkSavingOptions.UseVisualStyleBackColor = True
        '
        'chkShowMessages
        '
        Me.chkShowMessages.AutoSize = True
        Me.chkShowMessages.Location = New System.Drawing.Point(15, 22)
        Me.chkShowMessages.Name = "chkShowMessages"
        Me.chkShowMessages.Size = New System.Drawing.Size(103, 17)
        Me.chkShowMessages.TabIndex = 15
        Me.chkShowMessages.Text = "Show messages"
        Me.chkShowMessages.UseVisualStyleBackColor = True
        '
        'gbUpdateFrequency
        '
        Me.gbUpdateFrequency.Controls.Add(Me.optUpdate_OnceAWeek)
        Me.gbUpdateFrequency.Controls.Add(Me.optUpdate_OncePerSixMonths)
        Me.gbUpdateFrequency.Controls.Add(Me.optUpdate_Never)
        Me.gbUpdateFrequency.Controls.Add(Me.optUpdate_OnceAMonth)
        Me.gbUpdateFrequency.Location = New System.Drawing.Point(360, 7)
        Me.gbUpdateFrequency.Name = "gbUpdateFrequency"
        Me.gbUpdateFrequency.Size = New System.Drawing.Size(198, 195)
        Me.gbUpdateFrequency.TabIndex = 13
        Me.gbUpdateFrequency.TabStop = False
        Me.gbUpdateFrequency.Text = "Update frequency"
        Me.gbUpdateFrequency.Visible = False
        '
        'optUpdate_OnceAWeek
        '
        Me.optUpdate_OnceAWeek.AutoSize = True
        Me.optUpdate_OnceAWeek.Location = New System.Drawing.Point(21, 48)
        Me.optUpdate_OnceAWeek.Name = "optUpdate_OnceAWeek"
        Me.optUpdate_OnceAWeek.Size = New System.Drawing.Size(79, 17)
        Me.optUpdate_OnceAWeek.TabIndex = 10
        Me.optUpdate_OnceAWeek.Tag = "1"
        Me.optUpdate_OnceAWeek.Text = "Each week"
        Me.optUpdate_OnceAWeek.UseVisualStyleBackColor = True
        '
        'optUpdate_OncePerSixMonths
        '
        Me.optUpdate_OncePerSixMonths.AutoSize = True
        Me.optUpdate_OncePerSixMonths.Location = New System.Drawing.Point(21, 96)
        Me.optUpdate_OncePerSixMonths.Name = "optUpdate_OncePerSixMonths"
        Me.optUpdate_OncePerSixMonths.Size = New System.Drawing.Size(102, 17)
        Me.optUpdate_OncePerSixMonths.TabIndex = 12
        Me.optUpdate_OncePerSixMonths.Tag = "3"
        Me.optUpdate_OncePerSixMonths.Text = "Each six months"
        Me.optUpdate_OncePerSixMonths.UseVisualStyleBackColor = True
        '
        'optUpdate_Never
        '
        Me.optUpdate_Never.AutoSize = True
        Me.optUpdate_Never.Location = New System.Drawing.Point(21, 24)
        Me.optUpdate_Never.Name = "optUpdate_Never"
        Me.optUpdate_Never.Size = New System.Drawing.Size(54, 17)
        Me.optUpdate_Never.TabIndex = 9
        Me.optUpdate_Never.Tag = "0"
        Me.optUpdate_Never.Text = "Never"
        Me.optUpdate_Never.UseVisualStyleBackColor = True
        '
        'optUpdate_OnceAMonth
        '
        Me.optUpdate_OnceAMonth.AutoSize = True
        Me.optUpdate_OnceAMonth.Checked = True
        Me.optUpdate_OnceAMonth.Location = New System.Drawing.Point(21, 72)
        Me.optUpdate_OnceAMonth.Name = "optUpdate_OnceAMonth"
        Me.optUpdate_OnceAMonth.Size = New System.Drawing.Size(85, 17)
        Me.optUpdate_OnceAMonth.TabIndex = 11
        Me.optUpdate_OnceAMonth.TabStop = True
        Me.optUpdate_OnceAMonth.Tag = "2"
        Me.optUpdate_OnceAMonth.Text = "Each  month"
        Me.optUpdate_OnceAMonth.UseVisualStyleBackColor = True
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lblLanguage.Location = New System.Drawing.Point(3, 7)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(55, 13)
        Me.lblLanguage.TabIndex = 6
        Me.lblLanguage.Text = "Language"
        '
        'cboLanguage
        '
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(6, 26)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(338, 21)
        Me.cboLanguage.TabIndex = 0
        '
        'tbFonts
        '
        Me.tbFonts.Controls.Add(Me.chkFontForPlaintextMail)
        Me.tbFonts.Controls.Add(Me.btnDownloadFont)
        Me.tbFonts.Controls.Add(Me.lstFonts)
        Me.tbFonts.Controls.Add(Me.lblMin)
        Me.tbFonts.Controls.Add(Me.chkConvert)
        Me.tbFonts.Controls.Add(Me.lblMax)
        Me.tbFonts.Controls.Add(Me.lblAvailableFonts)
        Me.tbFonts.Controls.Add(Me.SpinMinSize)
        Me.tbFonts.Controls.Add(Me.SpinMaxSize)
        Me.tbFonts.Location = New System.Drawing.Point(4, 22)
        Me.tbFonts.Name = "tbFonts"
        Me.tbFonts.Padding = New System.Windows.Forms.Padding(3)
        Me.tbFonts.Size = New System.Drawing.Size(576, 243)
        Me.tbFonts.TabIndex = 0
        Me.tbFonts.Text = "Fonts"
        Me.tbFonts.UseVisualStyleBackColor = True
        '
        'chkFontForPlaintextMail
        '
        Me.chkFontForPlaintextMail.AutoSize = True
        Me.chkFontForPlaintextMail.ForeColor = System.Drawing.SystemColors.MenuText
        Me.chkFontForPlaintextMail.Location = New System.Drawing.Point(354, 130)
        Me.chkFontForPlaintextMail.Name = "chkFontForPlaintextMail"
        Me.chkFontForPlaintextMail.Size = New System.Drawing.Size(128, 17)
        Me.chkFontForPlaintextMail.TabIndex = 11
        Me.chkFontForPlaintextMail.Text = "Font for plain text mail"
        Me.chkFontForPlaintextMail.UseVisualStyleBackColor = True
        '
        'btnDownloadFont
        '
        Me.btnDownloadFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDownloadFont.Location = New System.Drawing.Point(354, 215)
        Me.btnDownloadFont.Name = "btnDownloadFont"
        Me.btnDownloadFont.Size = New System.Drawing.Size(101, 23)
        Me.btnDownloadFont.TabIndex = 10
        Me.btnDownloadFont.Text = "Download font"
        Me.btnDownloadFont.UseVisualStyleBackColor = True
        Me.btnDownloadFont.Visible = False
        '
        'tbOptions
        '
        Me.tbOptions.Controls.Add(Me.gbPictures)
        Me.tbOptions.Controls.Add(Me.gbText)
        Me.tbOptions.Location = New System.Drawing.Point(4, 22)
        Me.tbOptions.Name = "tbOptions"
        Me.tbOptions.Size = New System.Drawing.Size(576, 243)
        Me.tbOptions.TabIndex = 2
        Me.tbOptions.Text = "Options"
        Me.tbOptions.UseVisualStyleBackColor = True
        '
        'gbPictures
        '
        Me.gbPictures.Controls.Add(Me.chkSlideText)
        Me.gbPictures.Controls.Add(Me.rbPrintPictures)
        Me.gbPictures.Controls.Add(Me.rbGrayscalePictures)
        Me.gbPictures.Controls.Add(Me.rbWithoutPictures)
        Me.gbPictures.Location = New System.Drawing.Point(6, 110)
        Me.gbPictures.Name = "gbPictures"
        Me.gbPictures.Size = New System.Drawing.Size(305, 120)
        Me.gbPictures.TabIndex = 9
        Me.gbPictures.TabStop = False
        Me.gbPictures.Text = "Pictures"
        '
        'chkSlideText
        '
        Me.chkSlideText.AutoSize = True
        Me.chkSlideText.Enabled = False
        Me.chkSlideText.Location = New System.Drawing.Point(34, 42)
        Me.chkSlideText.Name = "chkSlideText"
        Me.chkSlideText.Size = New System.Drawing.Size(73, 17)
        Me.chkSlideText.TabIndex = 3
        Me.chkSlideText.Text = "Slide Text"
        Me.chkSlideText.UseVisualStyleBackColor = True
        '
        'rbPrintPictures
        '
        Me.rbPrintPictures.AutoSize = True
        Me.rbPrintPictures.Location = New System.Drawing.Point(15, 88)
        Me.rbPrintPictures.Name = "rbPrintPictures"
        Me.rbPrintPictures.Size = New System.Drawing.Size(86, 17)
        Me.rbPrintPictures.TabIndex = 2
        Me.rbPrintPictures.TabStop = True
        Me.rbPrintPictures.Text = "Print pictures"
        Me.rbPrintPictures.UseVisualStyleBackColor = True
        '
        'rbGrayscalePictures
        '
        Me.rbGrayscalePictures.AutoSize = True
        Me.rbGrayscalePictures.Location = New System.Drawing.Point(15, 65)
        Me.rbGrayscalePictures.Name = "rbGrayscalePictures"
        Me.rbGrayscalePictures.Size = New System.Drawing.Size(174, 17)
        Me.rbGrayscalePictures.TabIndex = 1
        Me.rbGrayscalePictures.TabStop = True
        Me.rbGrayscalePictures.Text = "Print pictures in grayscale mode"
        Me.rbGrayscalePictures.UseVisualStyleBackColor = True
        '
        'rbWithoutPictures
        '
        Me.rbWithoutPictures.AutoSize = True
        Me.rbWithoutPictures.Location = New System.Drawing.Point(15, 20)
        Me.rbWithoutPictures.Name = "rbWithoutPictures"
        Me.rbWithoutPictures.Size = New System.Drawing.Size(123, 17)
        Me.rbWithoutPictures.TabIndex = 0
        Me.rbWithoutPictures.TabStop = True
        Me.rbWithoutPictures.Text = "Print without pictures"
        Me.rbWithoutPictures.UseVisualStyleBackColor = True
        '
        'gbText
        '
        Me.gbText.Controls.Add(Me.chkConvertTables)
        Me.gbText.Controls.Add(Me.chkDirectSelectionPrint)
        Me.gbText.Controls.Add(Me.chkConvertColorToBlack)
        Me.gbText.Location = New System.Drawing.Point(6, 6)
        Me.gbText.Name = "gbText"
        Me.gbText.Size = New System.Drawing.Size(305, 98)
        Me.gbText.TabIndex = 3
        Me.gbText.TabStop = False
        Me.gbText.Text = "Text"
        '
        'chkConvertTables
        '
        Me.chkConvertTables.AutoSize = True
        Me.chkConvertTables.Checked = True
        Me.chkConvertTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvertTables.Location = New System.Drawing.Point(15, 45)
        Me.chkConvertTables.Name = "chkConvertTables"
        Me.chkConvertTables.Size = New System.Drawing.Size(192, 17)
        Me.chkConvertTables.TabIndex = 8
        Me.chkConvertTables.Text = "Convert colored tables to grayscale"
        Me.chkConvertTables.UseVisualStyleBackColor = True
        '
        'chkDirectSelectionPrint
        '
        Me.chkDirectSelectionPrint.AutoSize = True
        Me.chkDirectSelectionPrint.Checked = True
        Me.chkDirectSelectionPrint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDirectSelectionPrint.Location = New System.Drawing.Point(15, 68)
        Me.chkDirectSelectionPrint.Name = "chkDirectSelectionPrint"
        Me.chkDirectSelectionPrint.Size = New System.Drawing.Size(122, 17)
        Me.chkDirectSelectionPrint.TabIndex = 9
        Me.chkDirectSelectionPrint.Text = "Direct selection print"
        Me.chkDirectSelectionPrint.UseVisualStyleBackColor = True
        '
        'chkConvertColorToBlack
        '
        Me.chkConvertColorToBlack.AutoSize = True
        Me.chkConvertColorToBlack.Checked = True
        Me.chkConvertColorToBlack.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvertColorToBlack.Location = New System.Drawing.Point(15, 22)
        Me.chkConvertColorToBlack.Name = "chkConvertColorToBlack"
        Me.chkConvertColorToBlack.Size = New System.Drawing.Size(182, 17)
        Me.chkConvertColorToBlack.TabIndex = 0
        Me.chkConvertColorToBlack.Text = "Convert colored text to black text"
        Me.chkConvertColorToBlack.UseVisualStyleBackColor = True
        '
        'tbLicense
        '
        Me.tbLicense.Controls.Add(Me.btnDownloadLicense)
        Me.tbLicense.Controls.Add(Me.btnActivationKey)
        Me.tbLicense.Controls.Add(Me.btnTransferLicense)
        Me.tbLicense.Controls.Add(Me.TableLayoutPanel5)
        Me.tbLicense.Controls.Add(Me.gbCodes)
        Me.tbLicense.Controls.Add(Me.TableLayoutPanel4)
        Me.tbLicense.Controls.Add(Me.lblModules)
        Me.tbLicense.Controls.Add(Me.TableLayoutPanel3)
        Me.tbLicense.Controls.Add(Me.gbModules)
        Me.tbLicense.Controls.Add(Me.btnBuy)
        Me.tbLicense.Location = New System.Drawing.Point(4, 22)
        Me.tbLicense.Name = "tbLicense"
        Me.tbLicense.Size = New System.Drawing.Size(576, 243)
        Me.tbLicense.TabIndex = 3
        Me.tbLicense.Text = "License"
        Me.tbLicense.UseVisualStyleBackColor = True
        '
        'btnDownloadLicense
        '
        Me.btnDownloadLicense.Enabled = False
        Me.btnDownloadLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDownloadLicense.Location = New System.Drawing.Point(290, 206)
        Me.btnDownloadLicense.Name = "btnDownloadLicense"
        Me.btnDownloadLicense.Size = New System.Drawing.Size(136, 23)
        Me.btnDownloadLicense.TabIndex = 23
        Me.btnDownloadLicense.Text = "Download license"
        Me.btnDownloadLicense.UseVisualStyleBackColor = False
        Me.btnDownloadLicense.Visible = False
        '
        'btnActivationKey
        '
        Me.btnActivationKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActivationKey.Location = New System.Drawing.Point(7, 206)
        Me.btnActivationKey.Name = "btnActivationKey"
        Me.btnActivationKey.Size = New System.Drawing.Size(136, 23)
        Me.btnActivationKey.TabIndex = 21
        Me.btnActivationKey.Text = "Activation Key"
        Me.btnActivationKey.UseVisualStyleBackColor = False
        Me.btnActivationKey.Visible = False
        '
        'btnTransferLicense
        '
        Me.btnTransferLicense.Enabled = False
        Me.btnTransferLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTransferLicense.Location = New System.Drawing.Point(148, 206)
        Me.btnTransferLicense.Name = "btnTransferLicense"
        Me.btnTransferLicense.Size = New System.Drawing.Size(136, 23)
        Me.btnTransferLicense.TabIndex = 22
        Me.btnTransferLicense.Text = "Transfer License"
        Me.btnTransferLicense.UseVisualStyleBackColor = False
        Me.btnTransferLicense.Visible = False
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 86.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.txtCode6, 1, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.txtCode5, 1, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.txtCode4, 1, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.txtCode3, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.txtCode2, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.lblCode6, 0, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.lblCode5, 0, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.lblCode4, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.lblCode3, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.lblCode2, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.lblCode1, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.txtCode1, 1, 0)
        Me.TableLayoutPanel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(289, 25)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 6
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(136, 133)
        Me.TableLayoutPanel5.TabIndex = 20
        '
        'txtCode6
        '
        Me.txtCode6.AutoSize = True
        Me.txtCode6.Location = New System.Drawing.Point(50, 110)
        Me.txtCode6.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode6.Name = "txtCode6"
        Me.txtCode6.Size = New System.Drawing.Size(59, 13)
        Me.txtCode6.TabIndex = 9
        Me.txtCode6.Text = "6C74C7D9"
        '
        'txtCode5
        '
        Me.txtCode5.AutoSize = True
        Me.txtCode5.Location = New System.Drawing.Point(50, 88)
        Me.txtCode5.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode5.Name = "txtCode5"
        Me.txtCode5.Size = New System.Drawing.Size(59, 13)
        Me.txtCode5.TabIndex = 9
        Me.txtCode5.Text = "6C74C7D9"
        '
        'txtCode4
        '
        Me.txtCode4.AutoSize = True
        Me.txtCode4.Location = New System.Drawing.Point(50, 66)
        Me.txtCode4.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode4.Name = "txtCode4"
        Me.txtCode4.Size = New System.Drawing.Size(59, 13)
        Me.txtCode4.TabIndex = 9
        Me.txtCode4.Text = "6C74C7D9"
        '
        'txtCode3
        '
        Me.txtCode3.AutoSize = True
        Me.txtCode3.Location = New System.Drawing.Point(50, 44)
        Me.txtCode3.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode3.Name = "txtCode3"
        Me.txtCode3.Size = New System.Drawing.Size(59, 13)
        Me.txtCode3.TabIndex = 9
        Me.txtCode3.Text = "6C74C7D9"
        '
        'txtCode2
        '
        Me.txtCode2.AutoSize = True
        Me.txtCode2.Location = New System.Drawing.Point(50, 22)
        Me.txtCode2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode2.Name = "txtCode2"
        Me.txtCode2.Size = New System.Drawing.Size(59, 13)
        Me.txtCode2.TabIndex = 9
        Me.txtCode2.Text = "6C74C7D9"
        '
        'lblCode6
        '
        Me.lblCode6.AutoSize = True
        Me.lblCode6.Location = New System.Drawing.Point(0, 110)
        Me.lblCode6.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode6.Name = "lblCode6"
        Me.lblCode6.Size = New System.Drawing.Size(50, 13)
        Me.lblCode6.TabIndex = 9
        Me.lblCode6.Text = "Code 12:"
        '
        'lblCode5
        '
        Me.lblCode5.AutoSize = True
        Me.lblCode5.Location = New System.Drawing.Point(0, 88)
        Me.lblCode5.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode5.Name = "lblCode5"
        Me.lblCode5.Size = New System.Drawing.Size(50, 13)
        Me.lblCode5.TabIndex = 9
        Me.lblCode5.Text = "Code 11:"
        '
        'lblCode4
        '
        Me.lblCode4.AutoSize = True
        Me.lblCode4.Location = New System.Drawing.Point(0, 66)
        Me.lblCode4.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode4.Name = "lblCode4"
        Me.lblCode4.Size = New System.Drawing.Size(50, 13)
        Me.lblCode4.TabIndex = 9
        Me.lblCode4.Text = "Code 10:"
        '
        'lblCode3
        '
        Me.lblCode3.AutoSize = True
        Me.lblCode3.Location = New System.Drawing.Point(0, 44)
        Me.lblCode3.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode3.Name = "lblCode3"
        Me.lblCode3.Size = New System.Drawing.Size(50, 13)
        Me.lblCode3.TabIndex = 9
        Me.lblCode3.Text = "Code 09:"
        '
        'lblCode2
        '
        Me.lblCode2.AutoSize = True
        Me.lblCode2.Location = New System.Drawing.Point(0, 22)
        Me.lblCode2.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode2.Name = "lblCode2"
        Me.lblCode2.Size = New System.Drawing.Size(50, 13)
        Me.lblCode2.TabIndex = 9
        Me.lblCode2.Text = "Code 08:"
        '
        'lblCode1
        '
        Me.lblCode1.AutoSize = True
        Me.lblCode1.Location = New System.Drawing.Point(0, 0)
        Me.lblCode1.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode1.Name = "lblCode1"
        Me.lblCode1.Size = New System.Drawing.Size(50, 13)
        Me.lblCode1.TabIndex = 2
        Me.lblCode1.Text = "Code 07:"
        '
        'txtCode1
        '
        Me.txtCode1.AutoSize = True
        Me.txtCode1.Location = New System.Drawing.Point(50, 0)
        Me.txtCode1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode1.Name = "txtCode1"
        Me.txtCode1.Size = New System.Drawing.Size(59, 13)
        Me.txtCode1.TabIndex = 3
        Me.txtCode1.Text = "6C74C7D9"
        '
        'gbCodes
        '
        Me.gbCodes.AutoSize = True
        Me.gbCodes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbCodes.Location = New System.Drawing.Point(289, 6)
        Me.gbCodes.Name = "gbCodes"
        Me.gbCodes.Size = New System.Drawing.Size(108, 13)
        Me.gbCodes.TabIndex = 19
        Me.gbCodes.Text = "Installation Codes"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 86.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.txtCode12, 1, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.txtCode11, 1, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.txtCode10, 1, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.txtCode9, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.txtCode8, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.lblCode12, 0, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.lblCode11, 0, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.lblCode10, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.lblCode9, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.lblCode8, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.lblCode7, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.txtCode7, 1, 0)
        Me.TableLayoutPanel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(432, 25)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 6
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(136, 133)
        Me.TableLayoutPanel4.TabIndex = 10
        '
        'txtCode12
        '
        Me.txtCode12.AutoSize = True
        Me.txtCode12.Location = New System.Drawing.Point(50, 110)
        Me.txtCode12.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode12.Name = "txtCode12"
        Me.txtCode12.Size = New System.Drawing.Size(59, 13)
        Me.txtCode12.TabIndex = 9
        Me.txtCode12.Text = "6C74C7D9"
        '
        'txtCode11
        '
        Me.txtCode11.AutoSize = True
        Me.txtCode11.Location = New System.Drawing.Point(50, 88)
        Me.txtCode11.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode11.Name = "txtCode11"
        Me.txtCode11.Size = New System.Drawing.Size(59, 13)
        Me.txtCode11.TabIndex = 9
        Me.txtCode11.Text = "6C74C7D9"
        '
        'txtCode10
        '
        Me.txtCode10.AutoSize = True
        Me.txtCode10.Location = New System.Drawing.Point(50, 66)
        Me.txtCode10.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode10.Name = "txtCode10"
        Me.txtCode10.Size = New System.Drawing.Size(59, 13)
        Me.txtCode10.TabIndex = 9
        Me.txtCode10.Text = "6C74C7D9"
        '
        'txtCode9
        '
        Me.txtCode9.AutoSize = True
        Me.txtCode9.Location = New System.Drawing.Point(50, 44)
        Me.txtCode9.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode9.Name = "txtCode9"
        Me.txtCode9.Size = New System.Drawing.Size(59, 13)
        Me.txtCode9.TabIndex = 9
        Me.txtCode9.Text = "6C74C7D9"
        '
        'txtCode8
        '
        Me.txtCode8.AutoSize = True
        Me.txtCode8.Location = New System.Drawing.Point(50, 22)
        Me.txtCode8.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode8.Name = "txtCode8"
        Me.txtCode8.Size = New System.Drawing.Size(59, 13)
        Me.txtCode8.TabIndex = 9
        Me.txtCode8.Text = "6C74C7D9"
        '
        'lblCode12
        '
        Me.lblCode12.AutoSize = True
        Me.lblCode12.Location = New System.Drawing.Point(0, 110)
        Me.lblCode12.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode12.Name = "lblCode12"
        Me.lblCode12.Size = New System.Drawing.Size(50, 13)
        Me.lblCode12.TabIndex = 9
        Me.lblCode12.Text = "Code 12:"
        '
        'lblCode11
        '
        Me.lblCode11.AutoSize = True
        Me.lblCode11.Location = New System.Drawing.Point(0, 88)
        Me.lblCode11.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode11.Name = "lblCode11"
        Me.lblCode11.Size = New System.Drawing.Size(50, 13)
        Me.lblCode11.TabIndex = 9
        Me.lblCode11.Text = "Code 11:"
        '
        'lblCode10
        '
        Me.lblCode10.AutoSize = True
        Me.lblCode10.Location = New System.Drawing.Point(0, 66)
        Me.lblCode10.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode10.Name = "lblCode10"
        Me.lblCode10.Size = New System.Drawing.Size(50, 13)
        Me.lblCode10.TabIndex = 9
        Me.lblCode10.Text = "Code 10:"
        '
        'lblCode9
        '
        Me.lblCode9.AutoSize = True
        Me.lblCode9.Location = New System.Drawing.Point(0, 44)
        Me.lblCode9.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode9.Name = "lblCode9"
        Me.lblCode9.Size = New System.Drawing.Size(50, 13)
        Me.lblCode9.TabIndex = 9
        Me.lblCode9.Text = "Code 09:"
        '
        'lblCode8
        '
        Me.lblCode8.AutoSize = True
        Me.lblCode8.Location = New System.Drawing.Point(0, 22)
        Me.lblCode8.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode8.Name = "lblCode8"
        Me.lblCode8.Size = New System.Drawing.Size(50, 13)
        Me.lblCode8.TabIndex = 9
        Me.lblCode8.Text = "Code 08:"
        '
        'lblCode7
        '
        Me.lblCode7.AutoSize = True
        Me.lblCode7.Location = New System.Drawing.Point(0, 0)
        Me.lblCode7.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode7.Name = "lblCode7"
        Me.lblCode7.Size = New System.Drawing.Size(50, 13)
        Me.lblCode7.TabIndex = 2
        Me.lblCode7.Text = "Code 07:"
        '
        'txtCode7
        '
        Me.txtCode7.AutoSize = True
        Me.txtCode7.Location = New System.Drawing.Point(50, 0)
        Me.txtCode7.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode7.Name = "txtCode7"
        Me.txtCode7.Size = New System.Drawing.Size(59, 13)
        Me.txtCode7.TabIndex = 3
        Me.txtCode7.Text = "6C74C7D9"
        '
        'lblModules
        '
        Me.lblModules.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModules.Location = New System.Drawing.Point(4, 25)
        Me.lblModules.Margin = New System.Windows.Forms.Padding(0)
        Me.lblModules.Name = "lblModules"
        Me.lblModules.Size = New System.Drawing.Size(268, 167)
        Me.lblModules.TabIndex = 0
        Me.lblModules.Text = "[Modules]"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.Controls.Add(Me.lblDomain, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.txtDomain, 1, 0)
        Me.TableLayoutPanel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(289, 172)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(279, 20)
        Me.TableLayoutPanel3.TabIndex = 9
        '
        'lblDomain
        '
        Me.lblDomain.AutoSize = True
        Me.lblDomain.Location = New System.Drawing.Point(0, 0)
        Me.lblDomain.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.Size = New System.Drawing.Size(46, 13)
        Me.lblDomain.TabIndex = 11
        Me.lblDomain.Text = "Domain:"
        '
        'txtDomain
        '
        Me.txtDomain.AutoSize = True
        Me.txtDomain.Location = New System.Drawing.Point(46, 0)
        Me.txtDomain.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(75, 13)
        Me.txtDomain.TabIndex = 12
        Me.txtDomain.Text = "company.local"
        '
        'gbModules
        '
        Me.gbModules.AutoSize = True
        Me.gbModules.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbModules.Location = New System.Drawing.Point(4, 6)
        Me.gbModules.Name = "gbModules"
        Me.gbModules.Size = New System.Drawing.Size(54, 13)
        Me.gbModules.TabIndex = 2
        Me.gbModules.Text = "Modules"
        '
        'btnBuy
        '
        Me.btnBuy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuy.Location = New System.Drawing.Point(432, 206)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(136, 23)
        Me.btnBuy.TabIndex = 24
        Me.btnBuy.Text = "Buy Midanor"
        Me.btnBuy.UseVisualStyleBackColor = False
        Me.btnBuy.Visible = False
        '
        'tbHelp
        '
        Me.tbHelp.Controls.Add(Me.llUpdates)
        Me.tbHelp.Controls.Add(Me.lblUpdates)
        Me.tbHelp.Controls.Add(Me.llUserManual)
        Me.tbHelp.Controls.Add(Me.llFAQ)
        Me.tbHelp.Controls.Add(Me.lblUserManual)
        Me.tbHelp.Controls.Add(Me.lblFAQ)
        Me.tbHelp.Location = New System.Drawing.Point(4, 22)
        Me.tbHelp.Name = "tbHelp"
        Me.tbHelp.Size = New System.Drawing.Size(576, 243)
        Me.tbHelp.TabIndex = 4
        Me.tbHelp.Text = "Help"
        Me.tbHelp.UseVisualStyleBackColor = True
        '
        'llUserManual
        '
        Me.llUserManual.AutoSize = True
        Me.llUserManual.Location = New System.Drawing.Point(6, 65)
        Me.llUserManual.Name = "llUserManual"
        Me.llUserManual.Size = New System.Drawing.Size(251, 13)
        Me.llUserManual.TabIndex = 3
        Me.llUserManual.TabStop = True
        Me.llUserManual.Text = "http://www.vendor.example/en/help/manual/"
        '
        'llFAQ
        '
        Me.llFAQ.AutoSize = True
        Me.llFAQ.Location = New System.Drawing.Point(6, 21)
        Me.llFAQ.Name = "llFAQ"
        Me.llFAQ.Size = New System.Drawing.Size(232, 13)
        Me.llFAQ.TabIndex = 2
        Me.llFAQ.TabStop = True
        Me.llFAQ.Text = "http://www.vendor.example/en/help/faq/"
        '
        'lblUserManual
        '
        Me.lblUserManual.AutoSize = True
        Me.lblUserManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserManual.Location = New System.Drawing.Point(6, 52)
        Me.lblUserManual.Name = "lblUserManual"
        Me.lblUserManual.Size = New System.Drawing.Size(77, 13)
        Me.lblUserManual.TabIndex = 1
        Me.lblUserManual.Text = "User manual"
        '
        'lblFAQ
        '
        Me.lblFAQ.AutoSize = True
        Me.lblFAQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFAQ.Location = New System.Drawing.Point(6, 8)
        Me.lblFAQ.Name = "lblFAQ"
        Me.lblFAQ.Size = New System.Drawing.Size(201, 13)
        Me.lblFAQ.TabIndex = 0
        Me.lblFAQ.Text = "Frequently Asked Questions (FAQ)"
        '
        'btnShowLicenseContent
        '
        Me.btnShowLicenseContent.Location = New System.Drawing.Point(7, 365)
        Me.btnShowLicenseContent.Name = "btnShowLicenseContent"
        Me.btnShowLicenseContent.Size = New System.Drawing.Size(137, 23)
        Me.btnShowLicenseContent.TabIndex = 14
        Me.btnShowLicenseContent.Text = "Show license content"
        Me.btnShowLicenseContent.UseVisualStyleBackColor = True
        Me.btnShowLicenseContent.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lblVersion.Location = New System.Drawing.Point(516, 87)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(75, 13)
        Me.lblVersion.TabIndex = 17
        Me.lblVersion.Text = "v x.x.x.x"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(178, 100)
        Me.Label28.Margin = New System.Windows.Forms.Padding(0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(59, 13)
        Me.Label28.TabIndex = 9
        Me.Label28.Text = "6C74C7D9"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 74.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 1, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 1, 4)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 6
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 100)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "6C74C7D9"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 80)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "6C74C7D9"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(50, 66)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "6C74C7D9"
        '
        'llUpdates
        '
        Me.llUpdates.AutoSize = True
        Me.llUpdates.Location = New System.Drawing.Point(6, 109)
        Me.llUpdates.Name = "llUpdates"
        Me.llUpdates.Size = New System.Drawing.Size(143, 13)
        Me.llUpdates.TabIndex = 5
        Me.llUpdates.TabStop = True
        Me.llUpdates.Text = "http://updates.vendor.example/"
        Me.llUpdates.Visible = False
        '
        'lblUpdates
        '
        Me.lblUpdates.AutoSize = True
        Me.lblUpdates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdates.Location = New System.Drawing.Point(6, 96)
        Me.lblUpdates.Name = "lblUpdates"
        Me.lblUpdates.Size = New System.Drawing.Size(54, 13)
        Me.lblUpdates.TabIndex = 4
        Me.lblUpdates.Text = "Updates"
        Me.lblUpdates.Visible = False
        '
        'AppSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(595, 398)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnShowLicenseContent)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Midanor settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.SpinMinSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinMaxSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tbCommon.ResumeLayout(False)
        Me.tbCommon.PerformLayout()
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        Me.gbUpdateFrequency.ResumeLayout(False)
        Me.gbUpdateFrequency.PerformLayout()
        Me.tbFonts.ResumeLayout(False)
        Me.tbFonts.PerformLayout()
        Me.tbOptions.ResumeLayout(False)
        Me.gbPictures.ResumeLayout(False)
        Me.gbPictures.PerformLayout()
        Me.gbText.ResumeLayout(False)
        Me.gbText.PerformLayout()
        Me.tbLicense.ResumeLayout(False)
        Me.tbLicense.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.tbHelp.ResumeLayout(False)
        Me.tbHelp.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lstFonts As System.Windows.Forms.ListBox
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents chkConvert As System.Windows.Forms.CheckBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblAvailableFonts As System.Windows.Forms.Label
    Friend WithEvents SpinMinSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents SpinMaxSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbFonts As System.Windows.Forms.TabPage
    Friend WithEvents tbCommon As System.Windows.Forms.TabPage
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents optUpdate_Never As System.Windows.Forms.RadioButton
    Friend WithEvents gbUpdateFrequency As System.Windows.Forms.GroupBox
    Friend WithEvents optUpdate_OnceAWeek As System.Windows.Forms.RadioButton
    Friend WithEvents optUpdate_OncePerSixMonths As System.Windows.Forms.RadioButton
    Friend WithEvents optUpdate_OnceAMonth As System.Windows.Forms.RadioButton
    Friend WithEvents btnDownloadFont As System.Windows.Forms.Button
    Friend WithEvents chkFontForPlaintextMail As System.Windows.Forms.CheckBox
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnShowLicenseContent As System.Windows.Forms.Button
    Friend WithEvents chkShowMessages As System.Windows.Forms.CheckBox
    Friend WithEvents tbOptions As System.Windows.Forms.TabPage
    Friend WithEvents gbText As System.Windows.Forms.GroupBox
    Friend WithEvents chkConvertColorToBlack As System.Windows.Forms.CheckBox
    Friend WithEvents gbPictures As System.Windows.Forms.GroupBox
    Friend WithEvents chkDirectSelectionPrint As System.Windows.Forms.CheckBox
    Friend WithEvents tbLicense As System.Windows.Forms.TabPage
    Friend WithEvents tbHelp As System.Windows.Forms.TabPage
    Friend WithEvents llUserManual As System.Windows.Forms.LinkLabel
    Friend WithEvents llFAQ As System.Windows.Forms.LinkLabel
    Friend WithEvents lblUserManual As System.Windows.Forms.Label
    Friend WithEvents lblFAQ As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtCode12 As System.Windows.Forms.Label
    Friend WithEvents txtCode11 As System.Windows.Forms.Label
    Friend WithEvents txtCode10 As System.Windows.Forms.Label
    Friend WithEvents txtCode9 As System.Windows.Forms.Label
    Friend WithEvents txtCode8 As System.Windows.Forms.Label
    Friend WithEvents lblCode12 As System.Windows.Forms.Label
    Friend WithEvents lblCode11 As System.Windows.Forms.Label
    Friend WithEvents lblCode10 As System.Windows.Forms.Label
    Friend WithEvents lblCode9 As System.Windows.Forms.Label
    Friend WithEvents lblCode8 As System.Windows.Forms.Label
    Friend WithEvents lblCode7 As System.Windows.Forms.Label
    Friend WithEvents txtCode7 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblDomain As System.Windows.Forms.Label
    Friend WithEvents txtDomain As System.Windows.Forms.Label
    Friend WithEvents lblModules As System.Windows.Forms.Label
    Friend WithEvents gbCodes As System.Windows.Forms.Label
    Friend WithEvents gbModules As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtCode6 As System.Windows.Forms.Label
    Friend WithEvents txtCode5 As System.Windows.Forms.Label
    Friend WithEvents txtCode4 As System.Windows.Forms.Label
    Friend WithEvents txtCode3 As System.Windows.Forms.Label
    Friend WithEvents txtCode2 As System.Windows.Forms.Label
    Friend WithEvents lblCode6 As System.Windows.Forms.Label
    Friend WithEvents lblCode5 As System.Windows.Forms.Label
    Friend WithEvents lblCode4 As System.Windows.Forms.Label
    Friend WithEvents lblCode3 As System.Windows.Forms.Label
    Friend WithEvents lblCode2 As System.Windows.Forms.Label
    Friend WithEvents lblCode1 As System.Windows.Forms.Label
    Friend WithEvents txtCode1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkSlideText As System.Windows.Forms.CheckBox
    Friend WithEvents rbPrintPictures As System.Windows.Forms.RadioButton
    Friend WithEvents rbGrayscalePictures As System.Windows.Forms.RadioButton
    Friend WithEvents rbWithoutPictures As System.Windows.Forms.RadioButton
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents chkSavingOptions As System.Windows.Forms.CheckBox
    Friend WithEvents chkConvertTables As System.Windows.Forms.CheckBox
    Friend WithEvents btnTransferLicense As System.Windows.Forms.Button
    Friend WithEvents btnBuy As System.Windows.Forms.Button
    Friend WithEvents btnActivationKey As System.Windows.Forms.Button
    Friend WithEvents btnDownloadLicense As System.Windows.Forms.Button
    Friend WithEvents llUpdates As System.Windows.Forms.LinkLabel
    Friend WithEvents lblUpdates As System.Windows.Forms.Label

End Class
