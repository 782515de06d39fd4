Imports System.IO.Compression
Imports System.Xml
Imports Microsoft.Win32

''' <summary>
''' State and helpers shared by the library and both add-ins: the settings, the translator, the
''' font list, the licence result (validApp), the data folders, the registry values under
''' HKEY_CURRENT_USER\Software, the settings file's encrypted values, the font packages and the
''' licence checks. The WordML conversion (processXML) is in LibCommon.processXML.vb.
''' </summary>
Partial Public Module LibCommon

    Private Const USER_SETTINGS_KEY As String = "Midanor\UserSettings"
    Private Const FONTS_KEY As String = "Midanor\Fonts"
    Private Const CRYPT_KEY As String = "YOUR_ENCRYPTION_KEY"

    Private Const FR_NOT_ENUM As Int32 = &H20
    Private ReadOnly HWND_BROADCAST As New IntPtr(&HFFFF)
    Private Const WM_FONTCHANGE As Int32 = &H1D
    Private Declare Function RemoveFontResourceEx Lib "gdi32" Alias "RemoveFontResourceExA" (ByVal lpcstr As String, ByVal dword As Int32, ByVal dv As IntPtr) As Int32
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    Public fontSettings As MidaNorSettings
    Public guiTranslator As clsTranslation
    Public mFonts As clsFonts
    Public oFont As clsFont
    ''' <summary>Set only by the licence checks (CheckLicenseHome/Home2/Enterprise).</summary>
    Public validApp As Boolean = False
    ''' <summary>The Office UI language as a decimal LCID, e.g. "1033".</summary>
    Public officeLanguageID As String = ""
    Public startTime As DateTime

    ''' <summary>The folder of this library, where the dictionaries ship; ends with a separator.</summary>
    Public myAppPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & IO.Path.DirectorySeparatorChar
    ''' <summary>MidanorSettings.xml, Midanor.lic and the font packages (zip).</summary>
    Public myCommonAppPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Midanor")
    Public myUserAppPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Midanor")
    ''' <summary>The font files.</summary>
    Public myUserAppDataPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Midanor")
    Public myUserTempFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "Midanor")

#Region "Translator, folders, shared state"

    ''' <summary>Creates the translator once, with the chosen language or else Office's.</summary>
    Public Sub iniGuiTranslator()
        If guiTranslator Is Nothing Then
            guiTranslator = New clsTranslation(myAppPath)
            guiTranslator.dictionaryLanguage = readRegistryValue(USER_SETTINGS_KEY, "guiLanguage")
        End If
    End Sub

    ''' <summary>True when the folder exists or could be created.</summary>
    Public Function checkDirDataExist(ByVal folder As String) As Boolean
        Try
            If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Sub clearVars()
        fontSettings = Nothing
        guiTranslator = Nothing
        mFonts = Nothing
        oFont = Nothing
        validApp = False
    End Sub

    Public Function getDomainName() As String
        Return Environment.UserDomainName
    End Function

    ''' <summary>Selects the item equal to value (ignoring case), else defaultValue's.</summary>
    Public Sub SetComboValue(ByVal combo As ComboBox, ByVal value As String, Optional ByVal defaultValue As String = "")
        For Each findValue As String In New String() {value, defaultValue}
            For i As Integer = 0 To combo.Items.Count - 1
                If Len(findValue) > 0 AndAlso String.Equals(CStr(combo.Items(i)), findValue, StringComparison.CurrentCultureIgnoreCase) Then
                    combo.SelectedIndex = i
                    Exit Sub
                End If
            Next
        Next
    End Sub

#End Region

#Region "Registry"

    Public Function readRegistryValue(ByVal regKey As String, ByVal valueName As String) As String
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & regKey)
            If key Is Nothing Then Return ""
            Dim value As Object = key.GetValue(valueName)
            If value Is Nothing Then Return ""
            Return CStr(value)
        End Using
    End Function

    Public Sub writeRegistryValue(ByVal regKey As String, ByVal valueName As String, ByVal value As String)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\" & regKey)
            key.SetValue(valueName, value, RegistryValueKind.String)
        End Using
    End Sub

    ''' <summary>The names of the key's subkeys, or Nothing when the key is missing.</summary>
    Public Function getRegistrySubKey(ByVal regKey As String) As String()
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & regKey)
            If key Is Nothing Then Return Nothing
            Return key.GetSubKeyNames()
        End Using
    End Function

#End Region

#Region "Encryption"

    ' TripleDES over the MD5 hash of the key; the text is kept as Base64.
    Private Function getCryptoProvider(ByVal key As String) As Security.Cryptography.TripleDESCryptoServiceProvider
        Dim provider As New Security.Cryptography.TripleDESCryptoServiceProvider
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            provider.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        End Using
        provider.Mode = Security.Cryptography.CipherMode.ECB
        Return provider
    End Function

    Public Function enCryptString(ByVal plainText As String, ByVal key As String) As String
        Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(plainText)
        Using provider As Security.Cryptography.TripleDESCryptoServiceProvider = getCryptoProvider(key)
            Return Convert.ToBase64String(provider.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    ''' <summary>The text enCryptString encrypted with the same key; "" for text that is empty or
    ''' not encrypted with this key.</summary>
    Public Function deCryptString(ByVal cipherText As String, ByVal key As String) As String
        If Len(cipherText) = 0 Then Return ""
        Try
            Dim data As Byte() = Convert.FromBase64String(cipherText)
            Using provider As Security.Cryptography.TripleDESCryptoServiceProvider = getCryptoProvider(key)
                Return System.Text.Encoding.UTF8.GetString(provider.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
            End Using
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "Settings file to registry"

    ''' <summary>Copies the userSettings of MidanorSettings.xml to Midanor\UserSettings, where
    ''' MidaNorSettings.readSettings reads them.</summary>
    Public Sub configUserSettings(ByVal iniFile As clsIniFile)
        Dim settingsNode As XmlNode = iniFile.GetNodeByXpath("//userSettings")
        If settingsNode Is Nothing Then Exit Sub
        For Each setting As XmlAttribute In settingsNode.Attributes
            writeRegistryValue(USER_SETTINGS_KEY, setting.Name, setting.Value)
        Next
    End Sub

    ''' <summary>
    ''' Copies the fonts of the settings file's font modules to Midanor\Fonts, where
    ''' clsFont.readRegistryProperties reads them. The user's own choices for a font stay; with
    ''' onlyNewFonts (the file is unchanged since the last run) only fonts not stored yet are
    ''' written.
    ''' </summary>
    Public Sub configUserFonts(ByVal iniFile As clsIniFile, Optional ByVal onlyNewFonts As Boolean = False)
        Dim newFont As clsFont
        For Each moduleNode As XmlNode In iniFile.GetNodesByXpath("//ROOT/FontModules/Module")
            For Each fontNode As XmlNode In moduleNode.SelectNodes("Font")
                newFont = New clsFont
                newFont.fontName = iniFile.getAttributeValue("Name", fontNode) & ""
                newFont.MidaNorName = iniFile.getAttributeValue("MidaNorName", fontNode) & ""
                newFont.MidaNorNames = Split(iniFile.getAttributeValue("Files", fontNode) & "", ";")
                newFont.moduleID = iniFile.getAttributeValue("ID", moduleNode) & ""
                newFont.collectionID = iniFile.getAttributeValue("Collection", moduleNode) & ""
                newFont.MinSize = Val(iniFile.getAttributeValue("MinSize", fontNode))
                newFont.MaxSize = Val(iniFile.getAttributeValue("MaxSize", fontNode))
                newFont.Disabled = iniFile.getAttributeValue("Disabled", fontNode) = "1"
                newFont.PlainTextMail = iniFile.getAttributeValue("PlainTextMail", fontNode) = "1"
                newFont.writeRegistryProperties(True, onlyNewFonts)
            Next
        Next
    End Sub

#End Region

#Region "Font packages and font files"

    ''' <summary>
    ''' Unpacks the font packages (*.zip in myCommonAppPath) into the font folder where a file is
    ''' missing or differs from the one in the package. Returns the names of the packages that
    ''' brought files, separated by ";".
    ''' </summary>
    Public Function checkAndUnzipFontZipFiles() As String
        Dim updated As New List(Of String)
        If Not IO.Directory.Exists(myCommonAppPath) Or Not checkDirDataExist(myUserAppDataPath) Then Return ""
        For Each packageFile As String In IO.Directory.GetFiles(myCommonAppPath, "*.zip")
            Try
                Dim unpacked As Boolean = False
                Using package As ZipArchive = ZipFile.OpenRead(packageFile)
                    For Each entry As ZipArchiveEntry In package.Entries
                        If entry.Name.Length = 0 Then Continue For
                        Dim target As String = IO.Path.Combine(myUserAppDataPath, entry.Name)
                        If Not IO.File.Exists(target) OrElse New IO.FileInfo(target).Length <> entry.Length OrElse IO.File.GetLastWriteTime(target) <> entry.LastWriteTime.DateTime Then
                            entry.ExtractToFile(target, True)
                            unpacked = True
                        End If
                    Next
                End Using
                If unpacked Then updated.Add(IO.Path.GetFileNameWithoutExtension(packageFile))
            Catch
                ' A damaged package, or a file in use, is left for the next run.
            End Try
        Next
        Return String.Join(";", updated)
    End Function

    ''' <summary>
    ''' Brings the font packages up to date: with remote, each font module's package is first
    ''' downloaded (FontIO) into myCommonAppPath. Returns the updated packages as
    ''' checkAndUnzipFontZipFiles does ("" for none), or "ERROR".
    ''' </summary>
    Public Function processFontUpdate(ByVal remote As Boolean) As String
        Dim configXml As New clsIniFile
        Try
            If Not configXml.SetFileName(IO.Path.Combine(myCommonAppPath, "MidanorSettings.xml"), False) Then Return "ERROR"
            If remote Then
                Dim address As String = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Address"), CRYPT_KEY)
                For Each moduleNode As XmlNode In configXml.GetNodesByXpath("//ROOT/FontModules/Module")
                    If address.StartsWith("ftp", StringComparison.OrdinalIgnoreCase) Then
                        getFtpFontPackage(configXml.getAttributeValue("ID", moduleNode), myCommonAppPath)
                    Else
                        getHttpFontPackage(configXml.getAttributeValue("ID", moduleNode), myCommonAppPath)
                    End If
                Next
            End If
            Return checkAndUnzipFontZipFiles()
        Catch
            Return "ERROR"
        End Try
    End Function

    ''' <summary>
    ''' True when the font list holds a font whose files are all in the font folder; otherwise the
    ''' dictionary's NO_MIDANORS message is shown when showMsg is set.
    ''' </summary>
    Public Function MidaNorsPresent(ByVal showMsg As Boolean) As Boolean
        If Not mFonts Is Nothing Then
            For Each curFont As clsFont In mFonts
                If curFont.MidaNorNames.Length > 0 AndAlso curFont.MidaNorNames.All(Function(fName) IO.File.Exists(IO.Path.Combine(myUserAppDataPath, fName))) Then
                    Return True
                End If
            Next
        End If
        If showMsg Then guiTranslator.displayMsg("NO_MIDANORS", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Midanor")
        Return False
    End Function

    ''' <summary>
    ''' Removes every font file of the font folder that clsFonts.installMidaNors added (as often as
    ''' it was added) and tells the windows that the fonts changed.
    ''' </summary>
    Public Sub uninstallAllFonts()
        Dim removed As Boolean = False
        If Not IO.Directory.Exists(myUserAppDataPath) Then Exit Sub
        For Each fontFile As String In IO.Directory.GetFiles(myUserAppDataPath)
            ' Named as installMidaNors names it.
            Do While RemoveFontResourceEx(myUserAppDataPath & "\" & IO.Path.GetFileName(fontFile), FR_NOT_ENUM, IntPtr.Zero) <> 0
                removed = True
            Loop
        Next
        If removed Then SendMessage(HWND_BROADCAST, WM_FONTCHANGE, IntPtr.Zero, IntPtr.Zero)
    End Sub

    ''' <summary>
    ''' Sets how many fonts of the list clsFonts.installMidaNors installs: those whose module (or
    ''' collection) the licence allows.
    ''' </summary>
    Public Sub whichFonts()
        Dim lic As New cLicManager(myCommonAppPath & "\Midanor.lic", guiTranslator.currentLPcode)
        Dim allowed As Integer = 0
        For Each curFont As clsFont In mFonts
            If lic.validateModule(If(curFont.collectionID.Length > 0 AndAlso lic.getModuleName(curFont.collectionID).Length > 0, curFont.collectionID, curFont.moduleID), False) >= 0 Then
                allowed += 1
            End If
        Next
        mFonts.maxFonts = allowed
        lic.closeLicFile()
    End Sub

#End Region

#Region "Licence"

    ''' <summary>
    ''' Opens Midanor.lic. A licence file that cannot be used throws, with the licence library's
    ''' message; the add-ins show it as INVALID_LIC_FILE2.
    ''' </summary>
    Public Function CheckLicense() As cLicManager
        Dim lic As New cLicManager(myCommonAppPath & "\Midanor.lic", guiTranslator.currentLPcode)
        Dim errorCode As Integer = lic.PrepareAdvanced
        If errorCode <> 0 Then
            Dim msg As String = lic.getMessage(errorCode)
            lic.closeLicFile()
            Throw New Exception(msg)
        End If
        Return lic
    End Function

    ''' <summary>Home and small-business licences: the add-in's module is activated (and not
    ''' refused by the vendor's verification) or still in its trial days.</summary>
    Public Function CheckLicenseHome(ByVal lic As cLicManager, ByVal moduleID As String) As Boolean
        Select Case lic.validateModule(moduleID, False)
            Case 0
                Return lic.getVerification(moduleID) <> 2
            Case 1
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Second check of home and small-business licences: the licence must be registered with the
    ''' vendor. AppSettings records the upload after an activation as checkRegistered; a licence
    ''' not registered yet is uploaded here.
    ''' </summary>
    Public Function CheckLicenseHome2(ByVal lic As cLicManager) As Boolean
        If readRegistryValue("Midanor", "checkRegistered") <> "1" Then
            If lic.UploadLicense("Midanor", lic.softwareModuleID, lic.getSerial(lic.softwareModuleID), "default", "YOUR_LICENSE_SERVICE_PASSWORD", False) <> 0 Then
                Return False
            End If
            writeRegistryValue("Midanor", "checkRegistered", "1")
        End If
        Return lic.getVerification(lic.softwareModuleID) <> 2
    End Function

    ''' <summary>Enterprise licences: the module is valid and the licence is for this Windows
    ''' domain.</summary>
    Public Function CheckLicenseEnterprise(ByVal lic As cLicManager, ByVal moduleID As String) As Boolean
        Return CheckLicenseHome(lic, moduleID) AndAlso String.Equals(lic.licensedDomain, getDomainName(), StringComparison.OrdinalIgnoreCase)
    End Function

#End Region

End Module
