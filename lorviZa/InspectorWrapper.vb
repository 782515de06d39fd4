' Wraps one Outlook inspector window and takes an ID from a shared counter. When Outlook's major
' version is below 12, it adds a "Midanor" command bar with print, print-with-dialog and, if
' allowed, settings buttons. A click hands the inspector to the Connect parent, which processes
' and prints through the Outlook path or, with Word as the editor, the Word path. On activation
' the bar is shown again, the ribbon is invalidated and printed mail items are removed. Close, or
' the inspector's own Close event, takes the wrapper out of its collection.
Imports Outlook = Interop.Outlook
Imports Office = Microsoft.Office.Core
Imports Word = Interop.Word
Imports System.Windows.Forms
Imports ixneBex.LibCommon

Public Class InspectorWrapper
    Private Inspector_ID As Integer
    Private lorviZaBar As OutlookUI2003.lorviZaBar
    Protected Friend WithEvents myInspector As Outlook.Inspector
    ''' <summary>
    ''' Set only when Word is the editor; the click handlers use it to tell whether the active Word
    ''' document belongs to this inspector.
    ''' </summary>
    Private oWordDoc As Word.Document = Nothing

    Protected Friend WithEvents olButtonPrint As Office.CommandBarButton
    Protected Friend WithEvents olButtonWithDialog As Office.CommandBarButton
    Protected Friend WithEvents olButtonSettings As Office.CommandBarButton

    Private myParent As Connect
    Public Sub New(ByRef oInspector As Outlook.Inspector, ByRef my_Parent As Connect)
        inspectorIDCounter += 1
        Inspector_ID = inspectorIDCounter
        myParent = my_Parent
        myInspector = oInspector
        ' Val reads the leading number of the version string, so only major versions below 12 get
        ' the bar; otherwise the button fields stay Nothing.
        If Val(myInspector.Application.Version) < 12 Then
            InitializeOutlook2003Ui()
        End If

    End Sub

    Friend Sub Close()
        Finalize()
    End Sub

    ''' <summary>
    ''' Close calls it: the wrapper leaves its list and its window, and the collector need not
    ''' run it again.
    ''' </summary>
    Protected Overrides Sub Finalize()
        RemoveInspectorFromCollection(Me)
        myInspector = Nothing
        GC.SuppressFinalize(Me)
    End Sub

    Public ReadOnly Property inspectorID() As Integer
        Get
            Return Inspector_ID
        End Get
    End Property


    Private Sub myInspector_Activate() Handles myInspector.Activate
        Try
            ' Only windows that got a bar touch command bars; a bar found on Word's side is made
            ' visible through the bar object.
            If Not lorviZaBar Is Nothing Then
                If lorviZaBar.isWordBar = True Then
                    lorviZaBar.setBarVisible()
                End If
                ' The "Midanor" bar is shown again for every window that has a bar.
                myInspector.CommandBars("Midanor").Visible = True
            End If
            ' The empty Catch ignores failures here, so activation raises nothing into Outlook.
            myParent.invalidateRibbon()
            myParent.RemovePrintedMailItems()
        Catch
        End Try

    End Sub

    Private Sub myInspector_Close() Handles myInspector.Close
        If Not myInspector Is Nothing Then
            Finalize()
        End If
    End Sub

    Private Sub InitializeOutlook2003Ui()
        lorviZaBar = New OutlookUI2003.lorviZaBar(myInspector)
        ' With Word as the editor the buttons already sit on the found bar, so they are looked up
        ' by the tags "Print" and "PrintWithDialog" instead of being made.
        If myInspector.EditorType = Outlook.OlEditorType.olEditorWord Then
            olButtonPrint = lorviZaBar.getButton("Print")
            olButtonWithDialog = lorviZaBar.getButton("PrintWithDialog")
            oWordDoc = myInspector.WordEditor
        Else
            ' New buttons get tags unique to the inspector: ID 3 gives "olPrint_3" and
            ' "olPrintWithDialog_3". The print buttons take their enabled state from validApp.
            olButtonPrint = lorviZaBar.createButton("Print", "olPrint_" & Inspector_ID.ToString, My.Resources.afdrukken, My.Resources.afdrukkenMask, validApp)
            olButtonWithDialog = lorviZaBar.createButton("PrintWithDialog", "olPrintWithDialog_" & Inspector_ID.ToString, My.Resources.geavanceerd, My.Resources.geavanceerdMask, validApp)
            ' With this option off, olButtonSettings stays Nothing, which translateButtons checks.
            If fontSettings.showSettingsOption = True Then
                olButtonSettings = lorviZaBar.createButton("Settings", "olSettings" & inspectorID.ToString, My.Resources.instellingen, My.Resources.instellingenMask, True)
            End If
        End If
    End Sub

    Private Sub olButtonPrint_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles olButtonPrint.Click
        Dim oWordApp As Word.Application = Nothing
        Try
            ' Buttons made by createButton leave Parameter empty and take the Outlook path. A
            ' found Word button prints only while its Parameter is "Not processed".
            If String.IsNullOrEmpty(Ctrl.Parameter) Then
                If MidaNorsPresent(True) Then
                    myParent.ProcessAndPrintOutlook2003(False, myInspector)
                End If
            Else
                If Ctrl.Parameter = "Not processed" Then
                    oWordApp = Ctrl.Application
                    ' The same Word button is held by every Word-edited inspector's wrapper. Only
                    ' the wrapper whose mail item is the same object as the active Word document's
                    ' goes on.
                    If oWordDoc.MailEnvelope.Item Is oWordApp.ActiveDocument.MailEnvelope.Item Then
                        If MidaNorsPresent(True) Then
                            myParent.ProcessAndPrintWord2003(False, myInspector)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any error is shown to the user with its stack trace under the title "Midanor"
            ' instead of passing into Outlook.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        Finally
            oWordApp = Nothing
            ' The Word application reference is dropped first so the two collection passes can
            ' release it.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors olButtonPrint_Click but passes True as the first argument to the parent's print
    ''' methods.
    ''' </summary>
    Private Sub olButtonWithDialog_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles olButtonWithDialog.Click
        Dim oWordApp As Word.Application = Nothing
        Try
            If String.IsNullOrEmpty(Ctrl.Parameter) Then
                If MidaNorsPresent(True) Then
                    myParent.ProcessAndPrintOutlook2003(True, myInspector)
                End If
            Else
                If Ctrl.Parameter = "Not processed" Then
                    oWordApp = Ctrl.Application
                    If oWordDoc.MailEnvelope.Item Is oWordApp.ActiveDocument.MailEnvelope.Item Then
                        If MidaNorsPresent(True) Then
                            myParent.ProcessAndPrintWord2003(True, myInspector)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        Finally
            oWordApp = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
        End Try
    End Sub

    Private Sub olButtonSettings_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles olButtonSettings.Click
        myParent.displaySettings()
    End Sub

    ''' <summary>
    ''' Captions come from the "RibbonAndMenu" section of the translator dictionary. This expects
    ''' both print buttons to have been found or made by InitializeOutlook2003Ui.
    ''' </summary>
    Protected Friend Sub translateButtons()
        olButtonPrint.Caption = guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", "Print")
        olButtonWithDialog.Caption = guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", "PrintWithDialog")
        If Not olButtonSettings Is Nothing Then
            olButtonSettings.Caption = guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", "Settings")
        End If
    End Sub

End Class
