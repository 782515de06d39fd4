Option Strict On
Option Explicit On

Imports System.Net
Imports System.Xml

Public Class clsUpdateManager
  Private configFile As String = myCommonAppPath & "\" & "MidanorSettings.xml"
    Private configXml As New clsIniFile
    Private lastUpdateDate As DateTime
    Private updateFrequency As Integer = 0
    ''' <summary>
    ''' Binds the settings XML before reading, so readProperties and writeProperties work on the
    ''' same file; readProperties binds it again and only reads the XML when that call succeeds.
    ''' </summary>
    Public Sub New()
        configXml.SetFileName(configFile, False)
        readProperties()
    End Sub

    ''' <summary>
    ''' The frequency comes from the registry and the last-update date from the encrypted LUD
    ''' attribute of the solution node. Both values have fallbacks, so the object never starts
    ''' without a frequency and a date.
    ''' </summary>
    Private Sub readProperties()
        Dim aux As String = ""
        aux = readRegistryValue("Midanor\UserSettings", "updateFrequency")
        ' An empty registry value becomes 2, which updateRequired treats as monthly. Non-numeric
        ' text makes CType throw here, and nothing in this method catches it.
        If aux.Length = 0 Then aux = "2"
        updateFrequency = CType(aux, Integer)

        If (configXml.SetFileName(configFile, False)) Then
            Dim mainNode As XmlNode = configXml.GetNodeByXpath("//ROOT/Settings/solution")
            If (mainNode IsNot Nothing) Then
                ' LUD holds an encrypted dd-MM-yyyy string, the same format that writeProperties
                ' produces.
                aux = deCryptString(configXml.getAttributeValue("LUD", mainNode), "YOUR_ENCRYPTION_KEY")
                ' An attribute that fails to decrypt or parse is replaced by 31-12-1899. That date
                ' is far enough back that every frequency in updateRequired reports an update as
                ' due.
                If Not DateTime.TryParseExact(aux, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, lastUpdateDate) Then aux = "31-12-1899"
                lastUpdateDate = DateTime.ParseExact(aux, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture)
            End If
        End If
        ' If the node was read, aux already holds a valid date and is parsed again unchanged. If
        ' the file or node was missing, aux still holds the frequency text, such as "2", which
        ' fails the dd-MM-yyyy parse, so the date falls back to 31-12-1899.
        If Not DateTime.TryParseExact(aux, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, lastUpdateDate) Then aux = "31-12-1899"
        lastUpdateDate = DateTime.ParseExact(aux, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture)

    End Sub

    ''' <summary>
    ''' Runs processFontUpdate with False, the non-remote mode used by this method. It does not
    ''' consult updateRequired or the network first.
    ''' </summary>
    Public Function getFileSystemUpdates() As Boolean
        Dim retVal = False
        Dim updates As String = processFontUpdate(False)
        ' The date is stamped only for a non-empty result other than "ERROR", compared without
        ' regard to case. An empty result leaves the stored date unchanged and returns False.
        If ((updates.Length > 0) And (Not updates.ToUpper = "ERROR")) Then
            writeProperties()

            retVal = updates.Length > 0
        End If
        Return retVal
    End Function


    ''' <summary>
    ''' Three gates run in order: the schedule, then a live web check, then processFontUpdate in
    ''' remote mode. Failing either of the first two returns False without touching the stored date.
    ''' </summary>
    Public Function getRemoteUpdates() As Boolean
        Dim retVal = False
        If (updateRequired()) Then
            If (IsConnectionAvailable()) Then
                Dim updates As String = processFontUpdate(True)
                ' An empty result still counts as a successful check. The date is stamped, so the
                ' next attempt waits a full period, but the method returns False because nothing
                ' was updated.
                If Not (updates.ToUpper = "ERROR") Then
                    writeProperties()

                    retVal = updates.Length > 0
                End If
            End If
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Frequency 0, and any value other than 1 to 3, never requires an update.
    ''' </summary>
    Public Function updateRequired() As Boolean
        Dim retVal = False
        Select Case updateFrequency
            Case 1 'Weekly
                retVal = DateDiff(DateInterval.Day, lastUpdateDate, Now) >= 7
            Case 2 'Monthly
                ' DateDiff by month counts calendar-month boundaries, not elapsed days. With a
                ' last update of 31-01 and today 01-02, the difference is 1, so an update is due
                ' one day later.
                retVal = DateDiff(DateInterval.Month, lastUpdateDate, Now) >= 1
            Case 3 'Every six months
                retVal = DateDiff(DateInterval.Month, lastUpdateDate, Now) >= 6
        End Select
        Return retVal
    End Function
    ''' <summary>
    ''' Stamps today's date, encrypted, into the LUD attribute and saves the file. It returns False
    ''' when the file or the solution node is unavailable. In that case nothing is persisted, and
    ''' updateRequired keeps seeing the old date on the next run.
    ''' </summary>
    Private Function writeProperties() As Boolean

        If (configXml.SetFileName(configFile, False)) Then
            Dim mainNode As XmlNode = configXml.GetNodeByXpath("//ROOT/Settings/solution")
            If (mainNode IsNot Nothing) Then
                ' Format with "dd-MM-yyyy" gives exactly the pattern that readProperties parses
                ' with TryParseExact.
                Dim strTemp = Format(Now, "dd-MM-yyyy")
                strTemp = enCryptString(strTemp, "YOUR_ENCRYPTION_KEY")
                configXml.setAttributeValue("LUD", strTemp, mainNode)
                configXml.saveXML("")
                mainNode = Nothing
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Treats any successful response from a well-known public site as proof of internet access.
    ''' DNS, timeout and HTTP error statuses all raise exceptions, and every exception maps to
    ''' False.
    ''' </summary>
    Public Function IsConnectionAvailable() As Boolean

        ' Initialize the URL.
        Dim objUrl As New Uri("http://www.microsoft.com/")

        ' Initialize the WebRequest.
        Dim objWebReq As WebRequest = Nothing

        ' Initialize the WebResponse.
        Dim objResp As WebResponse = Nothing

        objWebReq = WebRequest.Create(objUrl)

        Try
            ' Send the Webrequest to remote server.
            objResp = objWebReq.GetResponse()
            ' The response is closed at once, because only the fact that it arrived matters.
            objResp.Close()
            objWebReq = Nothing
            Return True
        Catch
            If objResp IsNot Nothing Then objResp.Close()
            objWebReq = Nothing
            Return False
        End Try

    End Function


End Class
''' <summary>
''' Holds user preferences in public fields. Most are persisted as registry strings of "0"/"1" or
''' numbers, while showSettingsOption comes from the XML file. Font availability also depends on
''' license checks.
''' </summary>
Public Class MidaNorSettings
    Private configXml As New clsIniFile
    Private configFile As String = myCommonAppPath & "\" & "MidanorSettings.xml"

    Public guiLanguage As String = ""

    Public convertColorToBlack As Boolean = False
    Public convertTables As Boolean = False
    Public directSelectionPrint As Boolean = False
    ''' <summary>
    ''' Used as a plain integer. The registry fallback for this setting in both read methods is "3".
    ''' </summary>
    Public printPictures As Int32 = PictureOption.printPictures
    Public slideText As Boolean = False
    Public showSettingsOption As Boolean = False
    Public showMessages As Boolean = False
    Public savingsDialog As Boolean = False
    ''' <summary>
    ''' Same code scheme as clsUpdateManager.updateRequired: 1 is weekly, 2 is monthly, 3 is every
    ''' six months.
    ''' </summary>
    Public updateFrequency As Int32 = 2
    Public customerName As String = ""



    ''' <summary>
    ''' Reads the language first and can stop there when readOnlyLanguage is True. Otherwise it
    ''' reloads the other options and rebuilds the global mFonts collection from registry subkeys.
    ''' Any exception, such as a non-numeric registry value, returns False and leaves the later
    ''' fields at their earlier values.
    ''' </summary>
    Public Function readSettings(Optional ByVal useLic As cLicManager = Nothing, Optional ByVal readOnlyLanguage As Boolean = False) As Boolean

        Dim tempValue As String = ""
        Dim tempFont As clsFont = Nothing
        Dim lic As cLicManager = Nothing

        ' mFonts is shared global state. It is created on first use so that the clear and add
        ' calls below always have a collection.
        If (mFonts Is Nothing) Then mFonts = New clsFonts
        Try

            ' When the XML file cannot be bound, nothing is read and the fonts are not cleared,
            ' but the method still returns True.
            If configXml.SetFileName(configFile, False) Then
                guiLanguage = readRegistryValue("Midanor\UserSettings", "guiLanguage")
                If guiLanguage.Length = 0 Then
                    ' Only runs when no language is stored. getTheUiLanguage also writes its match
                    ' to the registry, so later calls skip this lookup.
                    getTheUiLanguage()
                End If

                guiTranslator.dictionaryLanguage = guiLanguage
                guiTranslator.forcedGuiLanguage = False
                If readOnlyLanguage Then
                    ' Returning here, before clearCollection, keeps the loaded fonts intact when
                    ' only the language needs refreshing.
                    Return True
                End If
                mFonts.clearCollection()
                Dim mainNode As XmlNode = configXml.GetNodeByXpath("//userSettings")
                If (mainNode IsNot Nothing) Then
                    ' The attribute is expected to be numeric text. "1" gives True and "0" gives
                    ' False, while text that is missing or not numeric makes CInt throw, ending in
                    ' the outer Catch.
                    showSettingsOption = CBool(CInt(configXml.getAttributeValue("showSettingsOption", mainNode)))
                End If
                ' Each registry option follows the same pattern: empty becomes "0", and
                ' CBool(CInt(...)) turns any non-zero number into True.
                tempValue = readRegistryValue("Midanor\UserSettings", "convertColorToBlack")
                If tempValue.Length = 0 Then tempValue = "0"
                convertColorToBlack = CBool(CInt(tempValue))
                tempValue = readRegistryValue("Midanor\UserSettings", "convertTables")
                If tempValue.Length = 0 Then tempValue = "0"
                convertTables = CBool(CInt(tempValue))
                tempValue = readRegistryValue("Midanor\UserSettings", "showMessages")
                If tempValue.Length = 0 Then tempValue = "0"
                showMessages = CBool(CInt(tempValue))
                tempValue = readRegistryValue("Midanor\UserSettings", "savingsDialog")
                If tempValue.Length = 0 Then tempValue = "0"
                savingsDialog = CBool(CInt(tempValue))
                tempValue = readRegistryValue("Midanor\UserSettings", "directSelectionPrint")
                If tempValue.Length = 0 Then tempValue = "0"
                directSelectionPrint = CBool(CInt(tempValue))
                tempValue = readRegistryValue("Midanor\UserSettings", "printPictures")
                If tempValue.Length = 0 Then tempValue = "3"
                printPictures = CInt(tempValue)
                tempValue = readRegistryValue("Midanor\UserSettings", "slideText")
                If tempValue.Length = 0 Then tempValue = "0"
                slideText = CBool(CInt(tempValue))
                tempValue = readRegistryValue("Midanor\UserSettings", "updateFrequency")
                If tempValue.Length = 0 Then tempValue = "2"
                updateFrequency = CInt(tempValue)
                Dim registeredFonts As String() = getRegistrySubKey("Midanor\Fonts")
                If Not registeredFonts Is Nothing Then
                    ' Reuses the caller's license manager when one is given. Otherwise it opens
                    ' the license file in the common application path.
                    If useLic IsNot Nothing Then
                        lic = useLic
                    Else
                        lic = New cLicManager(myCommonAppPath & "\" & "Midanor.lic", guiTranslator.currentLPcode)

                    End If

                    ' Each registry subkey name is one stored font. The font reads its own
                    ' properties from that subkey and keeps mFonts as its parent.
                    For i As Int32 = 0 To registeredFonts.Length - 1
                        tempFont = New clsFont
                        tempFont.Parent = mFonts
                        tempFont.readRegistryProperties("Midanor\Fonts\" & CStr(registeredFonts.GetValue(i)))
                        ' Fonts in a collection are licensed by their collectionID, but only when
                        ' the license knows a module name for that ID. Otherwise the font's own
                        ' moduleID decides. A font is kept if its trial days are positive or its
                        ' module is activated.
                        If Not String.IsNullOrEmpty(tempFont.collectionID) AndAlso Not String.IsNullOrEmpty(lic.getModuleName(tempFont.collectionID)) Then
                            If (lic.getModuleRemainingDays(tempFont.collectionID) > 0 Or lic.isModuleActvated(tempFont.collectionID)) Then
                                mFonts.Add(tempFont)
                            End If
                        Else
                            If (lic.getModuleRemainingDays(tempFont.moduleID) > 0 Or lic.isModuleActvated(tempFont.moduleID)) Then
                                mFonts.Add(tempFont)
                            End If
                        End If
                    Next
                    lic = Nothing
                End If


                mFonts.forcePlainTextValue()
            End If
            tempFont = Nothing
            GC.Collect()
            ' The second collect-and-finalize pass reclaims objects whose finalizers ran during
            ' the first pass.
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Return True

        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rereads only the options shown for saving and printing. It never opens the XML file or
    ''' touches mFonts, so fonts and language stay as they were.
    ''' </summary>
    Public Function readSaveOptionsSettings() As Boolean

        Dim tempValue As String = ""
        Try


            tempValue = readRegistryValue("Midanor\UserSettings", "convertColorToBlack")
            If tempValue.Length = 0 Then tempValue = "0"
            convertColorToBlack = CBool(CInt(tempValue))
            tempValue = readRegistryValue("Midanor\UserSettings", "convertTables")
            If tempValue.Length = 0 Then tempValue = "0"
            convertTables = CBool(CInt(tempValue))
            tempValue = readRegistryValue("Midanor\UserSettings", "directSelectionPrint")
            If tempValue.Length = 0 Then tempValue = "0"
            directSelectionPrint = CBool(CInt(tempValue))
            tempValue = readRegistryValue("Midanor\UserSettings", "printPictures")
            If tempValue.Length = 0 Then tempValue = "3"
            printPictures = CInt(tempValue)
            tempValue = readRegistryValue("Midanor\UserSettings", "slideText")
            If tempValue.Length = 0 Then tempValue = "0"
            slideText = CBool(CInt(tempValue))
            Return True
        Catch
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Finds the first Language node whose decimal LCID equals the Office language ID, then maps
    ''' its LCID to the translator's full language name. With no match, guiLanguage stays empty.
    ''' </summary>
    Private Sub getTheUiLanguage()

        For Each currentNode As XmlNode In configXml.GetNodesByXpath("//ROOT/Languages/Language")
            If (configXml.getAttributeValue("LCID_Dec", currentNode) = officeLanguageID) Then
                guiLanguage = guiTranslator.GetLanguage_ItemByItem(eGetLanguageProperty.byFullLanguageName, configXml.getAttributeValue("LCID", currentNode), eGetLanguageProperty.byLanguageID)
                writeRegistryValue("Midanor\UserSettings", "guiLanguage", guiLanguage)
                Exit For
            End If
        Next


    End Sub
    ''' <summary>
    ''' Writes booleans as "1"/"0" via Convert.ToInt16, which is the form the read methods parse
    ''' with CBool(CInt(...)). showSettingsOption and customerName are not written here.
    ''' </summary>
    Public Function writeSettings() As Boolean

        Try
            writeRegistryValue("Midanor\UserSettings", "guiLanguage", guiLanguage)
            writeRegistryValue("Midanor\UserSettings", "convertColorToBlack", Convert.ToString(Convert.ToInt16(convertColorToBlack)))
            writeRegistryValue("Midanor\UserSettings", "convertTables", Convert.ToString(Convert.ToInt16(convertTables)))
            writeRegistryValue("Midanor\UserSettings", "directSelectionPrint", Convert.ToString(Convert.ToInt16(directSelectionPrint)))
            ' printPictures and updateFrequency are narrowed to Int16. A value above 32767 raises
            ' OverflowException, which ends in Catch, and the settings after it are not written.
            writeRegistryValue("Midanor\UserSettings", "printPictures", Convert.ToString(Convert.ToInt16(printPictures)))
            writeRegistryValue("Midanor\UserSettings", "slideText", Convert.ToString(Convert.ToInt16(slideText)))
            writeRegistryValue("Midanor\UserSettings", "updateFrequency", Convert.ToString(Convert.ToInt16(updateFrequency)))
            writeRegistryValue("Midanor\UserSettings", "showMessages", Convert.ToString(Convert.ToInt16(showMessages)))
            writeRegistryValue("Midanor\UserSettings", "savingsDialog", Convert.ToString(Convert.ToInt16(savingsDialog)))
            mFonts.writeToRegistry()
            Return True
        Catch
            Return False
        End Try

    End Function

End Class

''' <summary>
''' Downloads a module's zip archive to a local folder. Server address and credentials come from
''' encrypted attributes in the settings XML found next to the executing assembly. Both methods
''' report success only by whether the archive file exists afterward.
''' </summary>
Public Module FontIO
    
    Public Function getHttpFontPackage(ByVal moduleName As String, ByVal targetPath As String) As String
        Dim configXml As New clsIniFile
        ' GetDirectoryName on the CodeBase file URI leaves a scheme prefix. Substring(6) drops it
        ' to get a plain folder path.
        Dim configFile As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).Substring(6) & "\" & "MidanorSettings.xml"
        ' If the file cannot be bound or targetPath is empty, targetPath is never extended to a
        ' .zip name. The final File.Exists then tests the bare folder or empty string, which
        ' returns False, so the result is "".
        If (configXml.SetFileName(configFile, False) And targetPath.Length > 0) Then
            If Not Right(targetPath, 1) = "\" Then targetPath &= "\"
            targetPath &= moduleName & ".zip"
            Try
                Dim ftpAddress As String
                Dim ftpUser As String
                Dim ftpPassword As String
                Dim parsedName As String = moduleName
                ftpAddress = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Address"), "YOUR_ENCRYPTION_KEY")
                ftpUser = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Owner"), "YOUR_ENCRYPTION_KEY")
                ftpPassword = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "PoBox"), "YOUR_ENCRYPTION_KEY")
                ' The text before the first underscore names the server subfolder. For moduleName
                ' "abc_2" the URL ends "/abc/abc_2.zip". An underscore at index 0 is ignored and
                ' the full name is used.
                If moduleName.IndexOf("_") > 0 Then parsedName = moduleName.Substring(0, moduleName.IndexOf("_"))

                If Right(ftpAddress, 1) = "/" Then
                    ftpAddress = ftpAddress & parsedName & "/" & moduleName & ".zip"
                Else
                    ftpAddress = ftpAddress & "/" & parsedName & "/" & moduleName & ".zip"
                End If
                Dim myWebClient As New System.Net.WebClient()
                ' Credentials are attached only when both decrypted values are non-empty.
                ' Otherwise the request goes out anonymously.
                If (ftpUser IsNot Nothing AndAlso ftpPassword IsNot Nothing) Then
                    If ftpUser.Length > 0 And ftpPassword.Length > 0 Then
                        myWebClient.Credentials = New NetworkCredential(ftpUser, ftpPassword)
                    End If
                End If

                ' Any download failure is swallowed by the empty Catch. The caller learns the
                ' outcome only from the existence check below, so a zip already at that path is
                ' also returned.
                myWebClient.DownloadFile(ftpAddress, targetPath)
                myWebClient = Nothing
            Catch
            End Try

        End If
        configXml = Nothing

        If (IO.File.Exists(targetPath)) Then
            Return targetPath
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Unlike the HTTP variant, this one requests the archive directly under the address, with no
    ''' module subfolder. It also passes a domain with the credentials and copies the response
    ''' stream itself.
    ''' </summary>
    Public Function getFtpFontPackage(ByVal moduleName As String, ByVal targetPath As String) As String
        Dim configXml As New clsIniFile
        Dim configFile As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).Substring(6) & "\" & "MidanorSettings.xml"
        Dim Stream As System.IO.Stream = Nothing
        Dim FileStream As System.IO.FileStream = Nothing
        Dim Response As Net.FtpWebResponse = Nothing

        If (configXml.SetFileName(configFile, False) And targetPath.Length > 0) Then
            ' Here targetPath stays a folder, and the archive name is appended wherever the file
            ' is created, deleted or checked.
            If Not Right(targetPath, 1) = "\" Then targetPath &= "\"
            Try
                Dim ftpAddress As String
                Dim ftpDomain As String
                Dim ftpUser As String
                Dim ftpPassword As String


                ftpAddress = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Address"), "YOUR_ENCRYPTION_KEY")
                ftpDomain = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Domain"), "YOUR_ENCRYPTION_KEY")
                ftpUser = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "Owner"), "YOUR_ENCRYPTION_KEY")
                ftpPassword = deCryptString(configXml.GetNodeAttributeValueByXpath("//ROOT/Settings/downloadAddress", "PoBox"), "YOUR_ENCRYPTION_KEY")

                ' Trailing slashes are stripped because the value is used as a credential domain,
                ' not as a path.
                While Right(ftpDomain, 1) = "/"
                    ftpDomain = Left(ftpDomain, ftpDomain.Length - 1)
                End While


                ' Creating the file before the request means a failed transfer leaves a file
                ' behind, so the Catch must remove it.
                FileStream = New System.IO.FileStream(targetPath & moduleName & ".zip", IO.FileMode.Create)
                Dim reqFTP As Net.FtpWebRequest
                reqFTP = CType(Net.FtpWebRequest.Create(ftpAddress & "/" & moduleName & ".zip"), Net.FtpWebRequest)
                reqFTP.Credentials = New Net.NetworkCredential(ftpUser, ftpPassword, ftpDomain)
                reqFTP.Method = Net.WebRequestMethods.Ftp.DownloadFile
                reqFTP.UseBinary = True
                Response = CType(reqFTP.GetResponse(), Net.FtpWebResponse)
                Stream = Response.GetResponseStream()
                ' VB array bounds are inclusive, so Buffer(2047) holds 2048 bytes.
                Dim iBlockSize As Integer = 2047
                Dim iByteSize As Integer = 0
                Dim Buffer(iBlockSize) As [Byte]
                Do
                    ' Read returns 0 only at the end of the stream. That last 0-byte write is
                    ' harmless and ends the loop.
                    iByteSize = Stream.Read(Buffer, 0, Buffer.Length)
                    FileStream.Write(Buffer, 0, iByteSize)
                Loop While Not iByteSize = 0
                Stream.Flush()
                FileStream.Flush()

            Catch
                ' A transfer that fails leaves no partial archive behind.
                If FileStream IsNot Nothing Then
                    ' The file must be closed before File.Delete, or the delete fails because the
                    ' file is still open.
                    FileStream.Dispose()
                    IO.File.Delete(targetPath & moduleName & ".zip")
                End If
            Finally
                If Stream IsNot Nothing Then Stream.Dispose()
                ' FileStream may already be disposed by the Catch. A second Dispose call does
                ' nothing.
                If FileStream IsNot Nothing Then FileStream.Dispose()
                If Response IsNot Nothing Then Response.Close()
            End Try

        End If
        configXml = Nothing

        ' The returned path is the created archive, or "" when the download never produced a file
        ' or the partial one was deleted.
        If (IO.File.Exists(targetPath & moduleName & ".zip")) Then
            Return targetPath & moduleName & ".zip"
        Else
            Return ""
        End If


    End Function

End Module
