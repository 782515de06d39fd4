Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports ixneBex
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' The library (ixneBex): its two dialogs, the translator, the XML files, the settings in the
''' registry, the font list, the font updates and the licence, each from a fresh install.
''' </summary>
Public Class LibraryTests

    Private ReadOnly settingsFile As String
    Private ReadOnly licenceFile As String

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from the settings that
    ''' PrepareSettings lays down. The paths are built afterwards because they rest on
    ''' LibCommon.myCommonAppPath.
    ''' </summary>
    Public Sub New()
        TestEnvironment.PrepareSettings()
        settingsFile = Path.Combine(LibCommon.myCommonAppPath, "MidanorSettings.xml")
        licenceFile = Path.Combine(LibCommon.myCommonAppPath, "Midanor.lic")
    End Sub

    ''' <summary>
    ''' Searches the form and all its nested controls, then takes the first match. A missing name
    ''' throws an index error and a wrong type throws a cast error, so either one fails the test at
    ''' the lookup.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Loads the settings file again on every call, so a read sees what is on disk now. The
    ''' assertion stops the test at once if the file cannot be loaded.
    ''' </summary>
    Private Shared Function Settings() As clsIniFile
        Dim iniFile As New clsIniFile
        Assert.True(iniFile.SetFileName(Path.Combine(LibCommon.myCommonAppPath, "MidanorSettings.xml"), False))
        Return iniFile
    End Function

    ''' <summary>Writes the last update date (LUD) of the settings file, encrypted as the file keeps it.</summary>
    Private Sub SetLastUpdate(ByVal lastUpdate As Date)
        ' The date is written as two-digit day, two-digit month and four-digit year joined by
        ' dashes, then encrypted into the LUD attribute of the solution node. saveXML("") writes
        ' back into the file that was loaded.
        Dim iniFile As clsIniFile = Settings()
        iniFile.setAttributeValueByXpath("LUD", LibCommon.enCryptString(Format(lastUpdate, "dd-MM-yyyy"), "YOUR_ENCRYPTION_KEY"), "//ROOT/Settings/solution")
        iniFile.saveXML("")
    End Sub

    <Fact>
    Public Sub AppSettings_ShowsTheDictionary_SwitchesLanguage_AndOkWritesTheSettings()
        Dim dialog As New AppSettings
        ' initForm must succeed before the captions are read. With no stored choice the dialog
        ' opens in English.
        Assert.True(dialog.initForm())
        Assert.Equal("Midanor settings", dialog.Text)
        Assert.Equal("English", CStr(Find(Of ComboBox)(dialog, "cboLanguage").SelectedItem))
        Assert.Equal("Common", Find(Of Control)(dialog, "tbCommon").Text)
        Assert.NotNull(Find(Of Panel)(dialog, "Panel1").BackgroundImage)
        ' Nothing is licensed, so the font list is empty and cannot be edited.
        Assert.Equal(0, Find(Of ListBox)(dialog, "lstFonts").Items.Count)
        ' The checkbox is tied to the empty font list, so it stays disabled.
        Assert.False(Find(Of CheckBox)(dialog, "chkConvert").Enabled)

        ' Setting SelectedItem fires the combo's change handling, so the captions are translated
        ' again without the dialog being shown.
        Find(Of ComboBox)(dialog, "cboLanguage").SelectedItem = "Nederlands"
        Assert.Equal("Midanor-instellingen", dialog.Text)
        Assert.Equal("Algemeen", Find(Of Control)(dialog, "tbCommon").Text)
        Assert.Equal("Annuleren", Find(Of Button)(dialog, "Cancel_Button").Text)
        Assert.Equal("http://www.vendor.example/nl/help/faq/", Find(Of LinkLabel)(dialog, "llFAQ").Text)

        ' These choices are made before ShowDialog and must survive into the OK that writes them.
        Find(Of RadioButton)(dialog, "rbWithoutPictures").Checked = True
        Find(Of CheckBox)(dialog, "chkSlideText").Checked = True
        Find(Of RadioButton)(dialog, "optUpdate_OnceAWeek").Checked = True
        ' Shown: the licence tab gives the domain and no module, since the licence refuses them all.
        Dim result As DialogResult
        Dim domainShown As String = Nothing, modulesShown As String = Nothing
        ' The handler acts on the form while ShowDialog is still running. The labels are read
        ' before the OK click closes the form, and that click is what makes ShowDialog return OK.
        TestEnvironment.AnswerDialogs(Sub() result = dialog.ShowDialog(),
                                      Sub(f)
                                          Find(Of TabControl)(f, "TabControl1").SelectedTab = Find(Of TabPage)(f, "tbLicense")
                                          domainShown = Find(Of Label)(f, "txtDomain").Text
                                          modulesShown = Find(Of Label)(f, "lblModules").Text
                                          Find(Of Button)(f, "OK_Button").PerformClick()
                                      End Sub)
        Assert.Equal(LibCommon.getDomainName(), domainShown)
        Assert.Equal("", modulesShown)
        Assert.Equal(DialogResult.OK, result)
        ' OK stored the language in the registry as its ID, NL, and not as the name shown in the
        ' combo.
        Assert.Equal("NL", LibCommon.readRegistryValue("Midanor\UserSettings", "guiLanguage"))

        ' A second dialog reads back only what the first one stored, so each assertion below shows
        ' one setting that OK wrote.
        Dim reopened As New AppSettings
        Assert.True(reopened.initForm())
        Assert.Equal("Midanor-instellingen", reopened.Text)
        Assert.Equal("Nederlands", CStr(Find(Of ComboBox)(reopened, "cboLanguage").SelectedItem))
        Assert.True(Find(Of RadioButton)(reopened, "rbWithoutPictures").Checked)
        Assert.True(Find(Of CheckBox)(reopened, "chkSlideText").Checked)
        Assert.True(Find(Of RadioButton)(reopened, "optUpdate_OnceAWeek").Checked)

        ' Behind the licence check: each font shows its own sizes, also a minimum above the last maximum.
        TestEnvironment.EnterBehindLicence()
        ' Font 1 gets 16 to 20. Selecting index 0 first loads font 0's sizes into the spinners;
        ' selecting index 1 must then show 16 and 20 unchanged, not clamped by limits left over
        ' from font 0.
        LibCommon.mFonts(1).MinSize = 16
        LibCommon.mFonts(1).MaxSize = 20
        Dim lstFonts As ListBox = Find(Of ListBox)(reopened, "lstFonts")
        lstFonts.Items.AddRange({LibCommon.mFonts(0), LibCommon.mFonts(1)})
        lstFonts.SelectedIndex = 0
        lstFonts.SelectedIndex = 1
        ' NumericUpDown.Value is a Decimal, hence the D suffix.
        Assert.Equal(16D, Find(Of NumericUpDown)(reopened, "SpinMinSize").Value)
        Assert.Equal(20D, Find(Of NumericUpDown)(reopened, "SpinMaxSize").Value)
    End Sub

    <Fact>
    Public Sub SaveOptionsSettings_OkKeepsTheChoicesForThePrint_CancelKeepsTheStoredOnes()
        Dim result As DialogResult
        Dim dialog As New SaveOptionsSettings
        Assert.Equal("Saving options", dialog.Text)
        ' A fresh dialog starts with pictures printed.
        Assert.True(Find(Of RadioButton)(dialog, "rbPrintPictures").Checked)
        TestEnvironment.AnswerDialogs(Sub() result = dialog.ShowDialog(),
                                      Sub(f)
                                          Find(Of RadioButton)(f, "rbGrayscalePictures").Checked = True
                                          Find(Of CheckBox)(f, "chkConvertTables").Checked = True
                                          Find(Of Button)(f, "OK_Button").PerformClick()
                                      End Sub)
        Assert.Equal(DialogResult.OK, result)
        ' printPictures is held as an Integer, so the enum value is converted before it is
        ' compared.
        Assert.Equal(CInt(MidaNorSettings.PictureOption.grayscalePicures), LibCommon.fontSettings.printPictures)
        Assert.True(LibCommon.fontSettings.convertTables)

        ' A new dialog closed with Cancel leaves the stored values in fontSettings: pictures
        ' printed and no table conversion. The choices from the first OK therefore lasted only
        ' until this reload.
        TestEnvironment.AnswerDialogs(Sub() result = New SaveOptionsSettings().ShowDialog(),
                                      Sub(f)
                                          Find(Of RadioButton)(f, "rbWithoutPictures").Checked = True
                                          Find(Of Button)(f, "Cancel_Button").PerformClick()
                                      End Sub)
        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal(CInt(MidaNorSettings.PictureOption.printPictures), LibCommon.fontSettings.printPictures)
        Assert.False(LibCommon.fontSettings.convertTables)
    End Sub

    <Fact>
    Public Sub Translator_TakesTheChosenLanguage_ElseOfficesThroughTheSettingsFile_ElseEnglish()
        ' Office language, stored choice, dictionary loaded, choice stored afterwards.
        Dim cases As String()() = {
            New String() {"2067", "", "NL", "NL"},
            New String() {"1031", "", "EN", ""},
            New String() {"1033", "NL", "NL", "NL"}}
        ' Each case holds the Office language ID, the choice stored in the registry, the
        ' dictionary expected to load and the choice expected in the registry afterwards. 2067,
        ' which the Languages table maps to Nederlands, loads NL and stores it. 1031 falls back to
        ' EN and stores nothing. A stored NL wins over 1033.
        For Each testCase As String() In cases
            ' The settings are reset for each case, so one case's registry write cannot leak into
            ' the next.
            TestEnvironment.PrepareSettings()
            LibCommon.officeLanguageID = testCase(0)
            LibCommon.writeRegistryValue("Midanor\UserSettings", "guiLanguage", testCase(1))
            ' This read is what chooses the translator's language in each case.
            Assert.True(LibCommon.fontSettings.readSettings(Nothing, True))
            Assert.Equal(testCase(2), LibCommon.guiTranslator.currentLanguageID)
            Assert.Equal(testCase(3), LibCommon.readRegistryValue("Midanor\UserSettings", "guiLanguage"))
        Next
        ' Counted after the loop: the shipped folder holds two dictionaries, and the last one
        ' loaded, from the third case, is the Dutch one.
        Assert.Equal(2, LibCommon.guiTranslator.dictionariesCount)
        Assert.Equal("Nederlands", LibCommon.guiTranslator.dictionary.GetKeyValue("Language", "Name"))

        ' A dictionary folder that is not there holds no language.
        Dim noDictionaries As New clsTranslation(Path.Combine(Path.GetTempPath(), "midanor-no-dict-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar)
        ' A folder that does not exist gives zero dictionaries, and the lookup returns an empty
        ' string rather than throwing.
        Assert.Equal(0, noDictionaries.dictionariesCount)
        Assert.Equal("", noDictionaries.GetLanguage_ItemByItem(2, "1033", 4))
    End Sub

    <Fact>
    Public Sub Translator_Messages_SubstituteVar1ThenVar2_AndLineBreaks()
        ' A fresh folder named with a GUID, so no earlier dictionary can be found in it.
        Dim dictFolder As String = Path.Combine(Path.GetTempPath(), "midanor-dict-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dictFolder)
        ' The minimal dictionary has a Language section, whose ID key is what dictionaryLanguage
        ' matches, and an MSG section whose TWO text holds VAR1, var2 and the vbCr marker.
        File.WriteAllText(Path.Combine(dictFolder, "dict_xx.xml"),
            "<configuration><Section name=""Language""><Key name=""Name"" value=""Test"" /><Key name=""Code"" value=""1033"" />" &
            "<Key name=""ID"" value=""XX"" /><Key name=""LPcode"" value=""20000"" /></Section>" &
            "<Section name=""MSG""><Key name=""TWO"" value=""First VAR1, then var2.vbCrEnd"" /></Section></configuration>")
        Try
            Dim translator As New clsTranslation(dictFolder & Path.DirectorySeparatorChar)
            translator.dictionaryLanguage = "XX"
            Dim shown As List(Of String) = TestEnvironment.AnswerDialogs(
                Sub()
                    ' The first call turns VAR1 into a and var2 into b.
                    translator.displayMsg("TWO", MsgBoxStyle.OkOnly, "Midanor", "a", "b")
                    ' The key is written in lower case and still finds TWO. Here var1 is the text
                    ' "var2". After the first substitution the message reads "First var2, then
                    ' var2.", and the second substitution turns both into b, which proves the
                    ' order: var1 first, then var2.
                    translator.displayMsg("two", MsgBoxStyle.OkOnly, "Midanor", "var2", "b")
                End Sub)
            ' shown holds the text of each message box, in order. The vbCr marker has become a
            ' carriage return before "End".
            Assert.Equal({"First a, then b." & vbCr & "End", "First b, then b." & vbCr & "End"}, shown.ToArray())

            ' The shipped dictionaries: the licence message takes the error text as var1.
            shown = TestEnvironment.AnswerDialogs(Sub() LibCommon.guiTranslator.displayMsg("INVALID_LIC_FILE2", MsgBoxStyle.Critical, "Midanor", vbNewLine & "Expired"))
            ' The shipped English dictionary places var1 directly after its sentence, so the line
            ' break passed in comes through as given.
            Assert.Equal("The Midanor licence is not valid." & vbNewLine & "Expired", shown.Single())
        Finally
            ' Runs even when an assertion fails, so the temporary folder never outlives the test.
            Directory.Delete(dictFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub IniFile_SettingsFileAndDictionary_RoundTrip()
        Dim copyFile As String = Path.Combine(LibCommon.myUserTempFolder, "settings-copy.xml")
        Dim iniFile As clsIniFile = Settings()
        Assert.Equal("Nederlands", iniFile.GetNodeAttributeValueByXpath("//ROOT/Languages/Language[@LCID_Dec='2067']", "LCID"))
        ' The change exists only in memory until the save. Saving to copyFile leaves the original
        ' file at "1", which the last read below shows.
        Assert.True(iniFile.setAttributeValueByXpath("showSettingsOption", "0", "//userSettings"))
        Assert.True(iniFile.saveXML(copyFile))
        ' A file that is not there leaves the loaded document as it was.
        Assert.False(iniFile.SetFileName(Path.Combine(LibCommon.myUserTempFolder, "missing.xml"), False))
        ' The failed load keeps both the old file name and the changed in-memory document.
        Assert.Equal(Path.Combine(LibCommon.myCommonAppPath, "MidanorSettings.xml"), iniFile.fileName)
        Assert.Equal("0", iniFile.GetNodeAttributeValueByXpath("//userSettings", "showSettingsOption"))

        Dim reread As New clsIniFile
        Assert.True(reread.SetFileName(copyFile, False))
        Assert.Equal("0", reread.GetNodeAttributeValueByXpath("//userSettings", "showSettingsOption"))
        Assert.Equal("1", Settings().GetNodeAttributeValueByXpath("//userSettings", "showSettingsOption"))

        ' A dictionary: Section/Key lookups ignore case; a new key is saved back into the loaded file.
        Dim dictCopy As String = Path.Combine(LibCommon.myUserTempFolder, "dict-copy.xml")
        ' Works on a copy, so the new key never lands in the shipped dictionary.
        File.Copy(Path.Combine(LibCommon.myAppPath, "dict_en.xml"), dictCopy, True)
        Dim dict As New clsIniFile
        Assert.True(dict.SetFileName(dictCopy, False))
        Assert.Equal("1033", dict.GetKeyValue("language", "CODE"))
        Assert.True(dict.SetKeyValue("Test", "Added", "yes"))
        Assert.True(dict.saveXML(""))
        Dim dictReread As New clsIniFile
        Assert.True(dictReread.SetFileName(dictCopy, False))
        ' The key was added as Test/Added and is read back as TEST/added, so case is ignored after
        ' the reload too.
        Assert.Equal("yes", dictReread.GetKeyValue("TEST", "added"))
        File.Delete(copyFile)
        File.Delete(dictCopy)

        ' A new file is made where none is, and said to be made.
        Dim newFile As String = Path.Combine(LibCommon.myUserTempFolder, "new-" & Guid.NewGuid().ToString("N") & ".xml")
        Assert.True(New clsIniFile().CreateNewIniFile(newFile))
        Assert.True(File.Exists(newFile))
        File.Delete(newFile)
    End Sub

    <Fact>
    Public Sub Settings_FromTheSettingsFile_WrittenAndReadBackThroughTheRegistry()
        ' The settings file's user settings go into the registry first, so that readSettings has
        ' stored values to read.
        LibCommon.configUserSettings(Settings())
        Dim stored As New MidaNorSettings
        Assert.True(stored.readSettings(Nothing, False))
        Assert.True(stored.showSettingsOption)
        Assert.True(stored.convertColorToBlack)
        Assert.True(stored.savingsDialog)
        Assert.False(stored.directSelectionPrint)
        Assert.Equal(CInt(MidaNorSettings.PictureOption.printPictures), stored.printPictures)
        Assert.Equal(2, stored.updateFrequency)

        stored.convertColorToBlack = False
        stored.directSelectionPrint = True
        stored.printPictures = MidaNorSettings.PictureOption.grayscalePicures
        stored.updateFrequency = 3
        stored.guiLanguage = "NL"
        ' writeSettings must succeed before a new instance reads the values back.
        Assert.True(stored.writeSettings())

        Dim reread As New MidaNorSettings
        Assert.True(reread.readSettings(Nothing, False))
        Assert.False(reread.convertColorToBlack)
        Assert.True(reread.directSelectionPrint)
        Assert.Equal(CInt(MidaNorSettings.PictureOption.grayscalePicures), reread.printPictures)
        Assert.Equal(3, reread.updateFrequency)
        Assert.Equal("NL", reread.guiLanguage)
        ' Reading a stored language of NL also switches the shared translator.
        Assert.Equal("NL", LibCommon.guiTranslator.currentLanguageID)
    End Sub

    <Fact>
    Public Sub FontList_FromTheSettingsFile_KeepsTheUsersChoices_AndOnePlainTextFont()
        ' The settings file's font list is copied into the registry. Arial is then read from its
        ' own key under Midanor\Fonts.
        LibCommon.configUserFonts(Settings())
        Dim arial As New clsFont
        arial.readRegistryProperties("Midanor\Fonts\Arial")
        Assert.Equal("Midanor Arial", arial.MidaNorName)
        Assert.Equal({"MidanorArial.ttf"}, arial.MidaNorNames)
        Assert.Equal("EFAR01", arial.moduleID)
        Assert.Equal(8, arial.MinSize)
        Assert.True(arial.PlainTextMail)

        ' The user's size stays when the settings file is applied again, changed or not.
        arial.MinSize = 10
        ' The user's MinSize of 10 is written first. Applying the file again, both with False and
        ' with True, must leave it in place.
        arial.writeRegistryProperties(False, False)
        LibCommon.configUserFonts(Settings(), False)
        LibCommon.configUserFonts(Settings(), True)
        arial.readRegistryProperties("Midanor\Fonts\Arial")
        Assert.Equal(10, arial.MinSize)
        ' Applying the list three times still leaves two font keys, so nothing is duplicated.
        Assert.Equal(2, LibCommon.getRegistrySubKey("Midanor\Fonts").Length)

        ' One plain-text mail font at most; with none, the first font becomes it.
        TestEnvironment.EnterBehindLicence()
        ' Marking Times clears Arial's flag, so only one font carries it at a time.
        Dim times As clsFont = LibCommon.mFonts(1)
        times.PlainTextMail = True
        Assert.False(LibCommon.mFonts(0).PlainTextMail)
        Assert.Same(times, LibCommon.mFonts.getPlainTextMailFont())
        times.PlainTextMail = False
        Assert.Null(LibCommon.mFonts.getPlainTextMailFont())
        ' With no font marked, forcePlainTextValue marks the first font in the list.
        LibCommon.mFonts.forcePlainTextValue()
        Assert.Same(LibCommon.mFonts(0), LibCommon.mFonts.getPlainTextMailFont())

        ' Present only while a font's files are in the font folder.
        Assert.True(LibCommon.MidaNorsPresent(False))
        ' Deletes the first file of each font from the font folder. After that, the check finds no
        ' font present, and with True it also shows a message.
        For Each curFont As clsFont In LibCommon.mFonts
            File.Delete(Path.Combine(LibCommon.myUserAppDataPath, curFont.MidaNorNames(0)))
        Next
        Assert.False(LibCommon.MidaNorsPresent(False))
        Dim shown As List(Of String) = TestEnvironment.AnswerDialogs(Sub() LibCommon.MidaNorsPresent(True))
        Assert.StartsWith("No Midanor font is installed.", shown.Single())
        TestEnvironment.EnterBehindLicence()
    End Sub

    <Fact>
    Public Sub UninstallAllFonts_RemovesTheFontFilesAsOftenAsTheyWereAdded()
        TestEnvironment.EnterBehindLicence()
        ' Added as clsFonts.installMidaNors adds them, through its own declaration.
        Dim addFont As Reflection.MethodInfo = GetType(clsFonts).GetMethod("AddFontResourceEx", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim removeFont As Reflection.MethodInfo = GetType(clsFonts).GetMethod("RemoveFontResourceEx", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim fontFile As String = LibCommon.myUserAppDataPath & "\" & "MidanorArial.ttf"
        ' Each successful add returns 1. The same file is added twice here.
        Assert.Equal(1, addFont.Invoke(Nothing, New Object() {fontFile, CUInt(&H20), IntPtr.Zero}))
        Assert.Equal(1, addFont.Invoke(Nothing, New Object() {fontFile, CUInt(&H20), IntPtr.Zero}))
        LibCommon.uninstallAllFonts()
        ' Another removal returns 0 only if uninstallAllFonts removed both additions. The
        ' arguments are Long because that is the type this declaration takes, and reflection would
        ' reject other types.
        Assert.Equal(0L, removeFont.Invoke(Nothing, New Object() {fontFile, &H20L, 0L}))
    End Sub

    <Fact>
    Public Sub UpdateManager_FollowsTheUpdateFrequency_AndUnpacksNewFontPackages()
        ' Each case holds the stored frequency, the last update date and whether an update is due.
        ' Frequency 1 is due after 8 days but not on the same day. Frequency 3 is due after 7
        ' months but not after 2. Frequency 0 is never due, even after five years.
        Dim cases As Object()() = {
            New Object() {"1", Today.AddDays(-8), True},
            New Object() {"1", Today, False},
            New Object() {"3", Today.AddMonths(-7), True},
            New Object() {"3", Today.AddMonths(-2), False},
            New Object() {"0", Today.AddYears(-5), False}}
        For Each testCase As Object() In cases
            ' updateRequired reads both values: the frequency from the registry and the date from
            ' the settings file.
            LibCommon.writeRegistryValue("Midanor\UserSettings", "updateFrequency", CStr(testCase(0)))
            SetLastUpdate(CDate(testCase(1)))
            Assert.Equal(CBool(testCase(2)), New clsUpdateManager().updateRequired())
        Next

        ' A font package in the common folder is unpacked once into the font folder, and the last
        ' update date becomes today.
        SetLastUpdate(Today.AddYears(-1))
        ' The package is named after module EFAR01, the module that Arial's entry in the font list
        ' carries.
        Dim package As String = Path.Combine(LibCommon.myCommonAppPath, "EFAR01.zip")
        Dim fontFile As String = Path.Combine(LibCommon.myUserAppDataPath, "MidanorArial.ttf")
        ' The font file is deleted first, so reading it afterwards proves the unpack happened.
        File.Delete(fontFile)
        Using zip As ZipArchive = ZipFile.Open(package, ZipArchiveMode.Create)
            Using writer As New StreamWriter(zip.CreateEntry("MidanorArial.ttf").Open())
                writer.Write("eco font")
            End Using
        End Using
        Try
            Dim manager As New clsUpdateManager
            ' The first call finds the package, unpacks it and sets LUD to today. The second call
            ' returns False, so the same package is not applied twice.
            Assert.True(manager.getFileSystemUpdates())
            Assert.Equal("eco font", File.ReadAllText(fontFile))
            Assert.Equal(Format(Today, "dd-MM-yyyy"), LibCommon.deCryptString(Settings().GetNodeAttributeValueByXpath("//ROOT/Settings/solution", "LUD"), "YOUR_ENCRYPTION_KEY"))
            Assert.False(manager.getFileSystemUpdates())
        Finally
            File.Delete(package)
        End Try
    End Sub

    <Fact>
    Public Sub Encryption_TheSettingsFilesValuesReadBack_OnlyWithTheirKey()
        ' Address decrypts to a URL only with its own key; with any other key the result is an
        ' empty string. Owner decrypts to an empty string even with the right key.
        Dim address As String = Settings().GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Address")
        Assert.StartsWith("http://", LibCommon.deCryptString(address, "YOUR_ENCRYPTION_KEY"))
        Assert.Equal("", LibCommon.deCryptString(address, "another key"))
        Assert.Equal("", LibCommon.deCryptString(Settings().GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Owner"), "YOUR_ENCRYPTION_KEY"))
        Assert.Equal("01-01-2026", LibCommon.deCryptString(Settings().GetNodeAttributeValueByXpath("//ROOT/Settings/solution", "LUD"), "YOUR_ENCRYPTION_KEY"))
    End Sub

    <Fact>
    Public Sub Licence_RefusesEveryModule_SoNoFontIsListedOrInstalled()
        LibCommon.configUserFonts(Settings())
        ' Without a licence file the check throws the licence library's message.
        Dim missing As Exception = Assert.ThrowsAny(Of Exception)(Function() LibCommon.CheckLicense())
        Assert.Contains("Midanor.lic", missing.Message)

        ' The licence names this machine's domain and two modules, yet the checks below refuse
        ' every one of them.
        File.WriteAllText(licenceFile, "<License Software=""EFEN01"" Domain=""" & LibCommon.getDomainName() & """>" &
                          "<Module ID=""OUTL01"" Name=""Midanor for Outlook"" /><Module ID=""EFAR01"" Name=""Midanor Arial"" /></License>")
        Try
            ' readSettings still succeeds, but with every module refused it keeps no font.
            Assert.True(LibCommon.fontSettings.readSettings(Nothing, False))
            Assert.Equal(0, LibCommon.mFonts.Count)

            Dim lic As cLicManager = LibCommon.CheckLicense()
            Assert.Equal("EFEN01", lic.softwareModuleID)
            ' All three checks refuse, and a refusal leaves checkRegistered empty in the registry.
            Assert.False(LibCommon.CheckLicenseEnterprise(lic, "OUTL01"))
            Assert.False(LibCommon.CheckLicenseHome(lic, "OUTL01"))
            Assert.False(LibCommon.CheckLicenseHome2(lic))
            Assert.Equal("", LibCommon.readRegistryValue("Midanor", "checkRegistered"))
            ' A refused key returns a non-zero code, and getMessage turns that code into text.
            Dim refused As Integer = lic.applyActivation("ABCD-1234")
            Assert.NotEqual(0, refused)
            Assert.Equal("The activation key was rejected.", lic.getMessage(refused))
            ' The licence file is closed here so the Finally block can delete it.
            lic.closeLicFile()

            ' Even with a font list set behind the check, the licence grants no font to install.
            TestEnvironment.EnterBehindLicence()
            ' With maxFonts raised behind the check, installMidaNors still succeeds but sets
            ' maxFonts back to 0, because the licence grants no font.
            LibCommon.mFonts.maxFonts = 2
            Assert.True(LibCommon.mFonts.installMidaNors())
            Assert.Equal(0, LibCommon.mFonts.maxFonts)
        Finally
            File.Delete(licenceFile)
        End Try
    End Sub

End Class
