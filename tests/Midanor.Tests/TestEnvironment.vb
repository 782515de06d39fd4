Imports System.IO
Imports ixneBex

''' <summary>
''' Set-up shared by the tests. PrepareSettings puts the machine in the state of a fresh install
''' (the settings file in the common data folder, no registry values of this program, Office in
''' English). EnterBehindLicence is the test's own step behind the licence check, which never
''' passes here: validApp and the font list are set by the test itself.
''' </summary>
Public Module TestEnvironment

    Private Const TrustProviderKey As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\WinTrust\Trust Providers\Software Publishing"

    Public Sub PrepareSettings()
        LibCommon.checkDirDataExist(LibCommon.myCommonAppPath)
        LibCommon.checkDirDataExist(LibCommon.myUserAppPath)
        LibCommon.checkDirDataExist(LibCommon.myUserAppDataPath)
        LibCommon.checkDirDataExist(LibCommon.myUserTempFolder)
        File.Copy(Path.Combine(LibCommon.myAppPath, "MidanorSettings.xml"), Path.Combine(LibCommon.myCommonAppPath, "MidanorSettings.xml"), True)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Midanor", False)
        Microsoft.Win32.Registry.SetValue(TrustProviderKey, "State", 146432)
        LibCommon.clearVars()
        LibCommon.officeLanguageID = "1033"
        LibCommon.iniGuiTranslator()
        LibCommon.fontSettings = New MidaNorSettings
        LibCommon.mFonts = New clsFonts
    End Sub

    ''' <summary>
    ''' What an add-in's start-up work copies from the installed settings file into the registry:
    ''' each of its userSettings, the fonts of its font modules, and the file's date. Windows' own
    ''' trust-provider state is left as it was.
    ''' </summary>
    Public Sub AssertSettingsFileInRegistry()
        Dim settingsFile As String = Path.Combine(LibCommon.myCommonAppPath, "MidanorSettings.xml")
        Using midanor As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Midanor")
            Dim userSettings As XAttribute() = XDocument.Load(settingsFile).Descendants("userSettings").Attributes().ToArray()
            Xunit.Assert.Equal(9, userSettings.Length)
            For Each setting As XAttribute In userSettings
                Xunit.Assert.Equal(setting.Value, CStr(midanor.OpenSubKey("UserSettings").GetValue(setting.Name.LocalName)))
            Next
            Dim fonts As Microsoft.Win32.RegistryKey = midanor.OpenSubKey("Fonts")
            Xunit.Assert.Equal({"Arial", "Times New Roman"}, fonts.GetSubKeyNames().Select(Function(key) CStr(fonts.OpenSubKey(key).GetValue("fontName"))).OrderBy(Function(name) name))
            Xunit.Assert.Equal(File.GetLastWriteTime(settingsFile).Ticks.ToString(), CStr(midanor.GetValue("lastConfigDate")))
        End Using
        Xunit.Assert.Equal(146432, CInt(Microsoft.Win32.Registry.GetValue(TrustProviderKey, "State", 0)))
    End Sub

    ''' <summary>
    ''' validApp on, and the font list: Arial (the plain-text mail font) and Times New Roman, each
    ''' replaced from 8 to 14 points, with their font files in the font folder.
    ''' </summary>
    Public Sub EnterBehindLicence()
        LibCommon.validApp = True
        LibCommon.mFonts = New clsFonts
        addFont("Arial", "Midanor Arial", "MidanorArial.ttf", "EFAR01", True)
        addFont("Times New Roman", "Midanor Times", "MidanorTimes.ttf", "EFTN01", False)
    End Sub

    ''' <summary>
    ''' Runs action while a timer answers every modal window it opens: a message box is closed
    ''' (its text is returned, in order), any other dialog is handed to answer, which must close it
    ''' (e.g. by setting its DialogResult). The timer's ticks do not nest: answer must not open
    ''' another modal window itself.
    ''' </summary>
    Public Function AnswerDialogs(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim answering As Boolean = False
        Using answerTimer As New Timer
            answerTimer.Interval = 50
            AddHandler answerTimer.Tick,
                Sub()
                    If answering Then Exit Sub
                    answering = True
                    For Each openForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If openForm.Modal Then
                            ' Mono's message box keeps its text in this field.
                            Dim textField As Reflection.FieldInfo = openForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                            If textField IsNot Nothing Then
                                messages.Add(CStr(textField.GetValue(openForm)))
                                openForm.DialogResult = DialogResult.Cancel
                            ElseIf answer IsNot Nothing Then
                                answer(openForm)
                            End If
                        End If
                    Next
                    answering = False
                End Sub
            answerTimer.Start()
            action()
        End Using
        Return messages
    End Function

    Private Sub addFont(ByVal fontName As String, ByVal ecoName As String, ByVal fileName As String, ByVal moduleID As String, ByVal plainText As Boolean)
        Dim newFont As New clsFont
        newFont.Parent = LibCommon.mFonts
        newFont.fontName = fontName
        newFont.MidaNorName = ecoName
        newFont.MidaNorNames = New String() {fileName}
        newFont.moduleID = moduleID
        newFont.MinSize = 8
        newFont.MaxSize = 14
        newFont.PlainTextMail = plainText
        LibCommon.mFonts.Add(newFont)
        LibCommon.checkDirDataExist(LibCommon.myUserAppDataPath)
        If Not File.Exists(Path.Combine(LibCommon.myUserAppDataPath, fileName)) Then
            File.WriteAllText(Path.Combine(LibCommon.myUserAppDataPath, fileName), "font file stand-in for the tests")
        End If
    End Sub

End Module
