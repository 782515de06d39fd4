''' <summary>
''' Keeps an ordered, typed list of clsFont objects on top of CollectionBase and manages settings
''' that span the whole list. PlainTextMail works as a single selection: checkPlainTextValues clears
''' it on the other fonts when one font is set, forcePlainTextValue falls back to the first font
''' when none is set, and getPlainTextMailFont returns the flagged font. installMidaNors loads font
''' files from the user application data folder for at most maxFonts entries, walking the list in
''' order.
''' </summary>
Public Class clsFonts
    Inherits CollectionBase

    Private Const FR_PRIVATE As Int32 = &H10
    Private Const FR_NOT_ENUM As Int32 = &H20

    Private Const HWND_BROADCAST As Long = &HFFFF&
    Private Const WM_FONTCHANGE As Long = &H1D
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Long, ByVal wMsg As Long, ByVal wParam As Long, ByVal lParam As Long) As Long
    Private Declare Function AddFontResourceEx Lib "gdi32" Alias "AddFontResourceExA" (ByVal lpcstr As String, ByVal dword As UInt32, ByVal dv As System.IntPtr) As Int32

    Private Declare Function RemoveFontResourceEx Lib "gdi32" Alias "RemoveFontResourceExA" (ByVal lpcstr As String, ByVal dword As Long, _
                                                   ByVal dv As Long) As Long

    ''' <summary>
    ''' The new collection holds the same clsFont references, because ArrayList.Clone copies only
    ''' the list, so a change to a font object shows in both collections.
    ''' </summary>
    Public Function clone() As clsFonts
        Dim retVal As New clsFonts()
        retVal.InnerList.AddRange(Me.InnerList.Clone)
        Return retVal
    End Function

    Public Sub Add(ByVal aFont As clsFont)

        List.Add(aFont)

    End Sub

    ''' <summary>
    ''' An index outside 0 to Count - 1 is ignored silently instead of raising an error.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)

        If index <= Count - 1 And index >= 0 Then
            List.RemoveAt(index)
        End If

    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As clsFont
        Get
            Return CType(List.Item(index), clsFont)
        End Get
    End Property

    Public Sub clearCollection()
        List.Clear()
    End Sub

    ''' <summary>
    ''' Stops at the first font whose write throws and returns False; fonts earlier in the list have
    ''' already been written by then.
    ''' </summary>
    Public Function writeToRegistry() As Boolean
        Try
            For Each curFont As clsFont In Me
                curFont.writeRegistryProperties(False, False)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only acts when changedFont has PlainTextMail set: each other font, for which Equals returns
    ''' False, is cleared, so at most that one stays flagged.
    ''' </summary>
    Public Sub checkPlainTextValues(ByVal changedFont As clsFont)
        For Each curFont As clsFont In Me
            If Not curFont.Equals(changedFont) Then
                If changedFont.PlainTextMail Then
                    curFont.PlainTextMail = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' If no font is flagged and the list is not empty, the first font gets the flag, so
    ''' getPlainTextMailFont then finds one.
    ''' </summary>
    Public Sub forcePlainTextValue()
        Dim foundOne As Boolean = False
        For Each curFont As clsFont In Me
            If Not foundOne And curFont.PlainTextMail Then
                foundOne = True
                Exit For
            End If
        Next
        If Not foundOne And Me.Count > 0 Then
            Me.Item(0).PlainTextMail = True
        End If
    End Sub

    Public Function getPlainTextMailFont() As clsFont
        For Each curFont As clsFont In Me
            If curFont.PlainTextMail Then
                Return curFont
            End If
        Next
        Return Nothing
    End Function

    Private fontsInstalled As Boolean = False
    ''' <summary>
    ''' Upper limit on how many list entries installMidaNors processes; at its default of 0, none
    ''' are.
    ''' </summary>
    Public maxFonts As Integer

    Public Function installMidaNors() As Boolean

        Dim curCounter As Integer = 0
        Call LibCommon.whichFonts()
        Dim tStdFont As stdole.StdFont
        Try

            For Each curFont As clsFont In Me

                curCounter = curCounter + 1
                ' Entries past maxFonts are still counted but skipped; with maxFonts = 2 and three
                ' fonts, only the first two are examined.
                If curCounter <= Me.maxFonts Then

                    'Midanor selbst installieren
                    tStdFont = New stdole.StdFont
                    ' The name is read back after assignment; a read-back name that differs from
                    ' MidaNorName, ignoring case, is treated as the font not being available, and
                    ' its files are then loaded.
                    tStdFont.Name = curFont.MidaNorName
                    If Not tStdFont.Name.Equals(curFont.MidaNorName, StringComparison.CurrentCultureIgnoreCase) Then
                        For Each fName As String In curFont.MidaNorNames
                            If IO.File.Exists(LibCommon.myUserAppDataPath & "\" & fName) Then
                                ' Only files that exist are added; the result of AddFontResourceEx
                                ' is not checked, so a file that fails to load does not change the
                                ' return value.
                                AddFontResourceEx(LibCommon.myUserAppDataPath & "\" & fName, FR_NOT_ENUM, System.IntPtr.Zero)
                            End If
                        Next
                    End If
                End If
            Next
            fontsInstalled = True
            Return True
        Catch ex As Exception
            Return False
        Finally
            tStdFont = Nothing
        End Try

    End Function

    Public Function uninstallMidaNors() As Boolean

        LibCommon.uninstallAllFonts()
        Return True
    End Function

    Public Function getFontObject(ByVal moduleID As String) As clsFont
        Dim CurFont As clsFont = Nothing
        For Each tmpFont As clsFont In Me
            ' Comparison uses ToUpper, so "abc" finds moduleID "ABC"; the first match wins, and
            ' Nothing is returned when there is none.
            If tmpFont.moduleID.ToUpper = moduleID.ToUpper Then
                CurFont = tmpFont
                Exit For
            End If
        Next
        Return CurFont
    End Function

End Class
