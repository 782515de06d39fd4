' Dialog for print-conversion options kept in the external fontSettings object. The constructor
' translates the controls, loads the stored options and mirrors them onto check boxes and radio
' buttons. The OK handler writes the controls back into the same object, while Cancel leaves it
' unchanged.
Imports System.Windows.Forms
Public Class SaveOptionsSettings
    ''' <summary>
    ''' If no picture radio button is checked, printPictures keeps its previous value; when
    ''' fontSettings is Nothing nothing is copied, yet the dialog still returns OK.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not fontSettings Is Nothing Then
            fontSettings.convertColorToBlack = chkConvertColorToBlack.Checked
            fontSettings.convertTables = chkConvertTables.Checked
            fontSettings.directSelectionPrint = chkDirectSelectionPrint.Checked
            fontSettings.slideText = chkSlideText.Checked
            If rbWithoutPictures.Checked Then
                fontSettings.printPictures = MidaNorSettings.PictureOption.withoutPictures
            ElseIf rbGrayscalePictures.Checked Then
                fontSettings.printPictures = MidaNorSettings.PictureOption.grayscalePicures
            ElseIf rbPrintPictures.Checked Then
                fontSettings.printPictures = MidaNorSettings.PictureOption.printPictures
            End If
        End If
        ' Setting DialogResult closes a dialog shown with ShowDialog and hands OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Public Sub New()
        ' De aanroep van Me.InitializeComponent is vereist voor Windows Form Designer-ondersteuning
        InitializeComponent()

        Try

            Call iniGuiTranslator()
            If Not guiTranslator Is Nothing Then
                If guiTranslator.dictionariesCount > 0 Then
                    guiTranslator.TranslateFormControls(Me)
                End If
            End If
            ' Created on demand so the load below and the OK handler have an object to work with.
            If fontSettings Is Nothing Then
                fontSettings = New MidaNorSettings
            End If
            ' When this returns False, the controls keep their designer defaults.
            If fontSettings.readSaveOptionsSettings() Then
                chkConvertColorToBlack.Checked = fontSettings.convertColorToBlack
                chkConvertTables.Checked = fontSettings.convertTables
                chkDirectSelectionPrint.Checked = fontSettings.directSelectionPrint
                ' A change to this radio button's state raises CheckedChanged, which updates
                ' chkSlideText.Enabled.
                rbWithoutPictures.Checked = (fontSettings.printPictures = MidaNorSettings.PictureOption.withoutPictures)
                chkSlideText.Checked = fontSettings.slideText
                rbGrayscalePictures.Checked = (fontSettings.printPictures = MidaNorSettings.PictureOption.grayscalePicures)
                rbPrintPictures.Checked = (fontSettings.printPictures = MidaNorSettings.PictureOption.printPictures)
            End If
        Catch ex As Exception
            ' A failure in translation or loading is shown with its stack trace, and the form
            ' still opens.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    Private Sub rbWithoutPictures_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbWithoutPictures.CheckedChanged
        chkSlideText.Enabled = rbWithoutPictures.Checked
    End Sub
End Class
