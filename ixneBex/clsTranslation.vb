' Loads user-interface text from XML dictionary files named dict_*.xml in one folder, each read
' through clsIniFile as sections and keys. Construction scans the folder once and caches one
' sorted "Name|Code|ID|file" entry per dictionary that loads. Lookups on any of those fields pick
' a file, and setting dictionaryLanguage loads that file into the shared dictionary object and
' copies its Language section into fields. displayMsg and TranslateFormControls read from that
' loaded dictionary, so the language should be set before they are called.
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms

Public Class clsTranslation
#Region "DLL Imports"

#End Region

#Region " Declarations "
    ''' <summary>
    ''' Joins the four fields of each cached entry, so a language name that contains "|" shifts
    ''' every later field of its entry.
    ''' </summary>
    Private Const VALUE_SEPERATOR As String = "|"
    Private Const SECTION_DOCUMENT_LABELS As String = "DocumentLabels"
    ''' <summary>
    ''' Filled once by the constructors and never refreshed. Entries are sorted case-insensitively,
    ''' with field 1 Name, 2 Code, 3 ID and 4 the file name.
    ''' </summary>
    Private availableDictionaries As Collection
    Private languageName As String
    Private languageCode As String
    Private languageID As String
    ''' <summary>
    ''' Zero means not loaded yet; currentLPcode then reads the value from the dictionary instead.
    ''' </summary>
    Private LPcode As Integer = 0
    ''' <summary>
    ''' File names are appended to this path directly, so it must end with a path separator.
    ''' </summary>
    Private dictPath As String = ""
    ''' <summary>
    ''' Public and shared by every lookup; each successful dictionaryLanguage assignment points it
    ''' at another file.
    ''' </summary>
    Public dictionary As clsIniFile
    Public forcedGuiLanguage As Boolean
#End Region

    ''' <summary>
    ''' Both constructors build the dictionary cache at once, so the folder is read only here.
    ''' </summary>
    Public Sub New()
        ' instantiate the object 
        ' & collect the available dictionaries
        dictPath = LibCommon.myAppPath
        dictionary = New clsIniFile
        GetDictionaries()
    End Sub
    Public Sub New(dictionaryPath As String)
        ' instantiate the object 
        ' & collect the available dictionaries
        dictPath = dictionaryPath
        dictionary = New clsIniFile
        GetDictionaries()
    End Sub
#Region "Properties"
    Public Property dictionaryLanguage As String
        Get
            Return Trim(languageID)
        End Get
        Set(value As String)
            Dim dictName As String
            If dictionary Is Nothing Then dictionary = New clsIniFile
            If value.Length = 0 Then
                dictName = GetLanguage_ItemByItem(2, LibCommon.officeLanguageID, 4)
            Else
                dictName = GetLanguage_ItemByItem(3, value, 4)
            End If
            If dictName.Length = 0 Then dictName = GetLanguage_ItemByItem(2, "1033", 4)
            ' On failure the previous language fields and LPcode are kept, so the getters still
            ' report the last dictionary that loaded.
            If Not dictionary.SetFileName(dictPath & dictName, False) Then
                MessageBox.Show("Dictionary is not available", "Midanor", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            Me.languageID = dictionary.GetKeyValue("Language", "ID")
            Me.languageCode = dictionary.GetKeyValue("Language", "Code")
            Me.languageName = dictionary.GetKeyValue("Language", "Name")
            ' The key text is converted implicitly to Integer.
            Me.LPcode = dictionary.GetKeyValue("Language", "LPcode")
        End Set
    End Property
#End Region
#Region "Language Dictionary"
    ''' <summary>
    ''' Lazy cache; because the constructors call it, later calls return the list that was built
    ''' then.
    ''' </summary>
    Private Function GetDictionaries() As Collection
        If availableDictionaries Is Nothing Then
            GetAllDictionaries()
        End If
        Return availableDictionaries
    End Function

    Private Sub GetAllDictionaries()
        Dim dictFile As String
        Dim dict As clsIniFile
        Dim col As Collection, sortedCol As Collection
        Try
            dict = New clsIniFile
            sortedCol = New Collection
            col = Me.getAllFilesFromDir(dictPath)
            If col IsNot Nothing Then
                For Each dictFile In Me.getAllFilesFromDir(dictPath)
                    ' Repeats the GetFiles pattern, ignoring case.
                    If UCase(Left(dictFile, Len("dict_"))) = UCase("dict_") Then
                        ' One clsIniFile is reused for every file. Files that fail to load are
                        ' skipped without notice.
                        If dict.SetFileName(dictPath & dictFile, False) Then
                            ' Name comes first, so the sort orders dictionaries by language name.
                            sortItemInCol(sortedCol, dict.GetKeyValue("Language", "Name") & VALUE_SEPERATOR & dict.GetKeyValue("Language", "Code") & VALUE_SEPERATOR & dict.GetKeyValue("Language", "ID") & VALUE_SEPERATOR & dictFile)
                        End If
                    End If
                Next
            End If
            availableDictionaries = sortedCol
        Catch
            ' A folder that cannot be read holds no dictionaries.
            availableDictionaries = New Collection
        End Try
        dict = Nothing
        dictFile = Nothing
        col = Nothing
        sortedCol = Nothing
    End Sub

    Private Function getAllFilesFromDir(lookInFolder As String) As Collection
        Dim oFolder As New System.IO.DirectoryInfo(lookInFolder)
        ' Only bare file names are returned. A missing folder throws here, and GetAllDictionaries
        ' catches it.
        Dim oFiles() As System.IO.FileInfo = oFolder.GetFiles("dict_*.xml")
        Dim f As System.IO.FileInfo
        Dim col As New Collection
        For Each f In oFiles
            col.Add(f.Name)
        Next
        Return col
    End Function

    ''' <summary>
    ''' Insertion sort into a 1-based Collection. Example: with "Alpha|…" and "Gamma|…" present,
    ''' "Beta|…" is not below ALPHA but is below GAMMA at i = 2, so it goes before it, giving Alpha,
    ''' Beta, Gamma.
    ''' </summary>
    Private Sub sortItemInCol(colSort As Collection, sNewItem As String, Optional bNoDoubles As Boolean = False)
        Dim sTemp As String
        Dim i As Integer

        'Handle an empty collection
        If colSort.Count = 0 Then
            colSort.Add(sNewItem)
        Else
            i = 1
            For Each sTemp In colSort

                'Prevent items with identical names
                If bNoDoubles Then
                    ' Compares the whole entry, not just the name. The only caller leaves this
                    ' off, so duplicate entries are kept.
                    If sNewItem.Equals(sTemp, StringComparison.CurrentCultureIgnoreCase) Then
                        Exit Sub
                    End If
                End If

                'Step through the sort order, looking for where to
                'insert the new item based on alphabetization.
                'This inserts the item before the first one that's greater.
                'If there are no greater items, it is added at the end.
                If UCase(sNewItem) < UCase(sTemp) Then
                    ' The Before argument puts the item ahead of position i. The sub must then
                    ' leave, because the collection it is enumerating has changed.
                    colSort.Add(sNewItem, , i)
                    Exit Sub
                End If
                i = i + 1
            Next
            colSort.Add(sNewItem)
            sTemp = vbNullString
        End If
    End Sub

    ''' <summary>
    ''' Counts only the files that loaded. Zero makes TranslateFormControls return without doing
    ''' anything.
    ''' </summary>
    Public ReadOnly Property dictionariesCount As Integer
        Get
            Return availableDictionaries.Count
        End Get
    End Property
#Region "Properties"
    Public ReadOnly Property currentLanguageID As String
        Get
            Return Trim(languageID)
        End Get
    End Property
    Public ReadOnly Property currentLanguageCode As String
        Get
            Return Trim(languageCode)
        End Get
    End Property
    Public ReadOnly Property currentLanguageName As String
        Get
            Return Trim(languageName)
        End Get
    End Property
    Public ReadOnly Property currentLPcode As Integer
        Get
            ' While LPcode is zero, the value is read from the dictionary again on each call.
            ' 20000 is returned only when a caller has set the public dictionary field to Nothing.
            If LPcode = 0 Then
                If dictionary IsNot Nothing Then
                    Return dictionary.GetKeyValue("Language", "LPcode")
                Else
                    Return 20000
                End If
            Else
                Return LPcode
            End If
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Finds the first cached entry, in sort order, whose field in_Item equals in_Value ignoring
    ''' case, and returns its field out_Item. Example: with the entry "Alpha|A1|X|dict_a.xml", (3,
    ''' "x", 4) returns "dict_a.xml". An empty in_Value or no match returns "".
    ''' </summary>
    Public Function GetLanguage_ItemByItem(ByRef in_Item As Integer, ByRef in_Value As String, ByRef out_Item As Integer) As String

        If Len(in_Value) > 0 Then

            If in_Item = 3 And Len(in_Value) <= 0 Then
                GetLanguage_ItemByItem = "dict_.xml"
            Else
                For Each langItem As String In GetDictionaries()
                    ' An empty field in the middle of an entry comes back from GetElement as two
                    ' quote characters, so it never equals an empty value.
                    If UCase(GetElement(langItem, in_Item, VALUE_SEPERATOR)) = UCase(in_Value) Then
                        Return GetElement(langItem, out_Item, VALUE_SEPERATOR)
                    End If
                Next langItem
            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Returns one field of every entry in cache order, so calls with different Item values line up
    ''' by index.
    ''' </summary>
    Public Function GetAvailableLanguageItems(ByRef Item As Integer) As Collection

        Dim col As New Collection

        For Each langItem As String In GetDictionaries()
            col.Add(Me.GetElement(langItem, Item, VALUE_SEPERATOR))
        Next langItem

        Return col
    End Function
#End Region

#Region "UI Translation"
    ''' <summary>
    ''' Looks up msgPrompt in the MSG section, fills in the placeholders and shows the text with
    ''' MsgBox.
    ''' </summary>
    Public Function displayMsg(msgPrompt As String, Optional msgButtons As Integer = MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, Optional msgTitle As String = "", Optional varText1 As String = "", Optional varText2 As String = "") As Long
        Dim msg As String = ""
        If Not dictionary Is Nothing Then
            msg = dictionary.GetKeyValue("MSG", msgPrompt)
            ' var1 is replaced first, so any "var2" inside varText1 is then replaced by varText2
            ' as well.
            msg = Replace(msg, "var1", varText1, , , vbTextCompare)
            msg = Replace(msg, "var2", varText2, , , vbTextCompare)
            ' The literal word vbCr in dictionary text stands for a line break.
            If InStr(1, msg, "vbCr", vbTextCompare) > 0 Then
                msg = Replace(msg, "vbCr", vbCr, , , vbTextCompare)
            End If
        End If

        ' Without a dictionary the box shows empty text. The MsgBoxResult is returned widened to
        ' Long.
        Return MsgBox(msg, msgButtons, msgTitle)
    End Function

    ''' <summary>
    ''' Looks up each control by name in the section named after the form. TypeName gives the
    ''' runtime class name, so controls of derived classes match none of the cases and are left
    ''' alone.
    ''' </summary>
    Public Sub TranslateFormControls(ByRef activeForm As Form)
        Dim frmCtl As Control = Nothing
        Dim childCtl As Control = Nothing
        Dim childSubCtl As Control = Nothing
        Dim strOriginal, hotKey As String
        Dim strTranslation As String
        Dim childRecursivesCtl As Control
        Dim childTblCtl As Control
        Dim childTabCtl As Control

        If dictionariesCount = 0 Then Exit Sub

        If activeForm Is Nothing Or dictionary Is Nothing Then Exit Sub ' check if there is a dictionary

        'Form Caption & CustomerName
        strTranslation = dictionary.GetKeyValue(activeForm.Name, "Text")
        ' The settings form caption carries the customer name, with "Midanor" as the stem when the
        ' form has no translated caption.
        If activeForm.Name = "AppSettings" AndAlso Not String.IsNullOrEmpty(LibCommon.fontSettings.customerName) Then
            If Len(strTranslation) > 0 Then
                strTranslation = Trim(strTranslation & " - " & LibCommon.fontSettings.customerName)
            Else
                strTranslation = Trim("Midanor - " & LibCommon.fontSettings.customerName)
            End If
        End If
        If Len(strTranslation) > 0 Then activeForm.Text = strTranslation

        ' Only the listed types are handled at the top level. A GroupBox placed directly on the
        ' form, for example, is neither translated nor searched.
        For Each frmCtl In activeForm.Controls
            strTranslation = ""
            hotKey = ""
            Select Case UCase(TypeName(frmCtl))
                Case "LABEL", "LINKLABEL", "RADIOBUTTON", "CHECKBOX", "BUTTON"
                    ' Only top-level controls fall back, first to the shared "AllForms" section
                    ' and then to their current text. Nested controls below keep their current
                    ' text when the lookup returns nothing, except the value labels of a table
                    ' layout on a tab page, which are cleared until their tab fills them.
                    strTranslation = dictionary.GetKeyValue(activeForm.Name, frmCtl.Name)
                    If Len(strTranslation) = 0 Then
                        strTranslation = dictionary.GetKeyValue("AllForms", frmCtl.Name)
                        If Len(strTranslation) = 0 Then
                            strTranslation = frmCtl.Text
                        End If
                    End If
                    ' "&&" is parked as a null character so that removing single "&" mnemonics
                    ' keeps the literal ampersand. For example, "Save && E&xit" becomes
                    ' "Save <null> E&xit", then hotKey "x", then "Save <null> Exit", then
                    ' "Save & Exit".
                    If InStr(strTranslation, "&&") > 0 Then strTranslation = Replace(strTranslation, "&&", vbNullChar)

                    ' The character after the first remaining single "&" is the mnemonic.
                    If InStr(strTranslation, "&") > 0 Then hotKey = Mid(strTranslation, InStr(strTranslation, "&") + 1, 1)

                    strTranslation = Replace(strTranslation, "&", "")
                    strTranslation = Replace(strTranslation, vbNullChar, "&")
                    ' Only top-level controls lose their "&" markers. Nested controls get the
                    ' dictionary text as it stands.
                    frmCtl.Text = strTranslation

                ' The direct children, such as tab pages, are translated first, and then up to
                ' three more levels below them.
                Case "TABCONTROL", "PANEL"
                    For Each childCtl In frmCtl.Controls
                        strTranslation = dictionary.GetKeyValue(activeForm.Name, childCtl.Name)
                        If Len(strTranslation) > 0 Then childCtl.Text = strTranslation
                        For Each childSubCtl In childCtl.Controls
                            If UCase(TypeName(childSubCtl)) = "LABEL" Or UCase(TypeName(childSubCtl)) = "LINKLABEL" Or UCase(TypeName(childSubCtl)) = "RADIOBUTTON" Or UCase(TypeName(childSubCtl)) = "CHECKBOX" Or UCase(TypeName(childSubCtl)) = "BUTTON" Or UCase(TypeName(childSubCtl)) = "FRAME" Then
                                ' These two labels are skipped so that the values they show are
                                ' not overwritten.
                                If Not (childSubCtl.Name.ToUpper() = "LBLVALIDFROMVALUE") And Not (childSubCtl.Name.ToUpper() = "LBLVALIDTOVALUE") Then
                                    strTranslation = dictionary.GetKeyValue(activeForm.Name, childSubCtl.Name)
                                    If Len(strTranslation) > 0 Then childSubCtl.Text = strTranslation
                                End If
                            ElseIf UCase(TypeName(childSubCtl)) = "GROUPBOX" Then
                                strTranslation = dictionary.GetKeyValue(activeForm.Name, childSubCtl.Name)
                                If Len(strTranslation) > 0 Then childSubCtl.Text = strTranslation
                                ' loop through the groupbox controls
                                For Each childRecursivesCtl In childSubCtl.Controls
                                    If UCase(TypeName(childRecursivesCtl)) = "LABEL" Or UCase(TypeName(childRecursivesCtl)) = "LINKLABEL" Or UCase(TypeName(childRecursivesCtl)) = "RADIOBUTTON" Or UCase(TypeName(childRecursivesCtl)) = "CHECKBOX" Or UCase(TypeName(childRecursivesCtl)) = "BUTTON" Then
                                        strTranslation = dictionary.GetKeyValue(activeForm.Name, childRecursivesCtl.Name)
                                        If Len(strTranslation) > 0 Then childRecursivesCtl.Text = strTranslation
                                    ElseIf UCase(TypeName(childRecursivesCtl)) = "TABLELAYOUTPANEL" Then
                                        For Each childTblCtl In childRecursivesCtl.Controls
                                            If UCase(TypeName(childTblCtl)) = "LABEL" Or UCase(TypeName(childTblCtl)) = "LINKLABEL" Or UCase(TypeName(childTblCtl)) = "RADIOBUTTON" Or UCase(TypeName(childTblCtl)) = "CHECKBOX" Or UCase(TypeName(childTblCtl)) = "BUTTON" Then
                                                strTranslation = dictionary.GetKeyValue(activeForm.Name, childTblCtl.Name)
                                                If Len(strTranslation) > 0 Then childTblCtl.Text = strTranslation
                                            End If
                                        Next
                                    End If
                                Next
                            ElseIf UCase(TypeName(childSubCtl)) = "TABLELAYOUTPANEL" Then
                                ' loop through the table layout controls
                                For Each childTabCtl In childSubCtl.Controls
                                    If UCase(TypeName(childTabCtl)) = "LABEL" Or UCase(TypeName(childTabCtl)) = "LINKLABEL" Or UCase(TypeName(childTabCtl)) = "RADIOBUTTON" Or UCase(TypeName(childTabCtl)) = "CHECKBOX" Or UCase(TypeName(childTabCtl)) = "BUTTON" Then
                                        childTabCtl.Text = dictionary.GetKeyValue(activeForm.Name, childTabCtl.Name)
                                    End If
                                Next
                            End If
                        Next childSubCtl
                    Next childCtl

                Case "TABLELAYOUTPANEL"
                    ' loop through the table layout controls
                    For Each childCtl In frmCtl.Controls
                        If UCase(TypeName(childCtl)) = "LABEL" Or UCase(TypeName(childCtl)) = "LINKLABEL" Or UCase(TypeName(childCtl)) = "RADIOBUTTON" Or UCase(TypeName(childCtl)) = "CHECKBOX" Or UCase(TypeName(childCtl)) = "BUTTON" Then
                            strTranslation = dictionary.GetKeyValue(activeForm.Name, childCtl.Name)
                            If Len(strTranslation) > 0 Then childCtl.Text = strTranslation
                        End If
                    Next
            End Select

        Next frmCtl

        frmCtl = Nothing
        childCtl = Nothing
        childSubCtl = Nothing

    End Sub

#End Region

#Region "Utilities"
    ' get data from dictionary CSV
    Private Function GetElement(ByRef sString As String, ByRef i As Integer, ByRef Separator As String) As String
        ' Returns field i of a delimited string, 1-based and trimmed. Example: "A|B|C" with i = 2
        ' returns "B". A trailing empty field or an index past the end returns "", but an empty
        ' field between separators returns two quote characters.
        Dim j As Integer
        Dim nStartpos As Integer
        Dim nStopPos As Integer
        Dim sElement As String
        nStartpos = 1
        j = 0
        Do While True
            ' A field that opens with a quote ends at the first separator after its closing quote,
            ' so separators inside quotes stay in the field. The quotes themselves are returned
            ' with the field.
            If (Mid(sString, nStartpos, 1) = Chr(34)) Then
                nStopPos = InStr((nStartpos + 1), sString, Chr(34))
                nStopPos = InStr(nStopPos, sString, Separator)
            Else
                nStopPos = InStr(nStartpos, sString, Separator)
            End If
            ' The last field has no separator after it, so it runs to the end of the string.
            If nStopPos = 0 Then
                nStopPos = Len(sString) + 1
            End If
            j = j + 1
            If j = i Then
                sElement = Mid(sString, nStartpos, (nStopPos - nStartpos))
                If sElement = "" Then
                    sElement = Chr(34) & Chr(34)
                End If
                Return Trim(sElement)
            Else
                nStartpos = nStopPos + 1
                ' Running off the end before reaching field i, including for i of zero or below,
                ' gives "".
                If nStartpos > Len(sString) Then
                    Return ""
                End If
            End If
        Loop
        Return ""
    End Function
#End Region

End Class
