Partial Public Class Connect

    ''' <summary>
    ''' Word 2003 and earlier get the Midanor toolbar. The settings and licence work runs on this
    ''' thread for Word 2003 (version 11), as in the Outlook add-in, and on a BackgroundWorker for
    ''' later versions.
    ''' </summary>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        Try
            If wordApp IsNot Nothing Then
                ixneBex.LibCommon.startTime = DateTime.Now
                If Val(wordApp.Version) < 12 Then
                    Initialize2003Ui()
                End If
                If Val(wordApp.Version) = 11 Then
                    backgroundworker_DoWork(Nothing, Nothing)
                    backgroundworker_RunWorkerCompleted(Nothing, Nothing)
                Else
                    ' Assigning the WithEvents field wires up DoWork and RunWorkerCompleted.
                    backgroundworker = New System.ComponentModel.BackgroundWorker
                    backgroundworker.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' Records the selection of the active document (when keepSelection is set), writes the
    ''' document as Word XML in myUserAppPath through saveAsXML and converts that into
    ''' temperarelyFile in myUserTempFolder, where PrintEco opens it. The window stays locked
    ''' until finalProcessing unlocks it.
    ''' </summary>
    Private Function mainProcess(ByVal keepSelection As Boolean) As Boolean
        Try
            If wordApp.Visible Then
                wordApp.EnableCancelKey = Interop.Word.WdEnableCancelKey.wdCancelDisabled
                lockUnlockWindow(False)
            End If
            originalFile = wordApp.ActiveDocument.FullName
            rStart = 0
            rEnd = 0
            If keepSelection Then
                rStart = wordApp.Selection.Start
                rEnd = wordApp.Selection.End
                rStartIsActive = wordApp.Selection.StartIsActive
            End If
            temperarelyFile = "tmp" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".xml"
            If saveAsXML() Then
                Dim savedFile As String = ixneBex.LibCommon.myUserAppPath & "\" & temperarelyFile
                Dim xmlContent As String = IO.File.ReadAllText(savedFile)
                IO.File.Delete(savedFile)
                removeFromRecentFiles(temperarelyFile, ixneBex.LibCommon.myUserAppPath)
                ixneBex.LibCommon.processXML(xmlContent, ixneBex.LibCommon.myUserTempFolder & "\" & temperarelyFile)
                Return IO.File.Exists(ixneBex.LibCommon.myUserTempFolder & "\" & temperarelyFile)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' False stops Word from redrawing while the document is saved, closed and reopened; True
    ''' lets it redraw again.
    ''' </summary>
    Private Sub lockUnlockWindow(ByVal unlock As Boolean)
        wordApp.ScreenUpdating = unlock
        If unlock Then wordApp.ScreenRefresh()
    End Sub

    ''' <summary>
    ''' The customer the licence is for (the domain it is bound to), which the settings dialog
    ''' shows in its title.
    ''' </summary>
    Private Function getProcessValue(ByVal cLic As ixneBex.cLicManager) As String
        ixneBex.LibCommon.fontSettings.customerName = cLic.licensedDomain
        Return ixneBex.LibCommon.fontSettings.customerName
    End Function

End Class
