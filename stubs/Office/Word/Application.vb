' Stand-in for Microsoft.Office.Interop.Word.Application: a Word without a screen whose documents
' are WordML (Word 2003 XML) files and whose printer writes files (PrinterStandIn.Printer).
' Only the members the add-ins call, plus what a host sets up (version, language, the answer
' its user gives in the print dialog).
Imports System.Runtime.InteropServices

Namespace Interop.Word

    Partial Public Class Application
        Private ReadOnly appVersion As String
        Private ReadOnly appDocuments As Documents
        Private ReadOnly appOptions As New Options
        Private ReadOnly appDialogs As Dialogs
        Private ReadOnly appRecentFiles As New RecentFiles
        Private ReadOnly appCommandBars As Microsoft.Office.Core.CommandBars
        Private activeDoc As Document

        Public Event WindowActivate(ByVal Doc As Document, ByVal Wn As Window)

        ''' <summary>
        ''' version is Word's version string, e.g. "11.0" for Word 2003, "12.0" for 2007, "14.0" for 2010.
        ''' </summary>
        Public Sub New(ByVal version As String, Optional ByVal languageId As Integer = 1033)
            appVersion = version
            Language = languageId
            appDocuments = New Documents(Me)
            appDialogs = New Dialogs(Me)
            appCommandBars = New Microsoft.Office.Core.CommandBars(Me, AddressOf ExecuteBuiltIn)
        End Sub

        Public ReadOnly Property Version As String
            Get
                Return appVersion
            End Get
        End Property

        Public Property Language As Integer
        Public Property Visible As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property EnableCancelKey As WdEnableCancelKey = WdEnableCancelKey.wdCancelInterrupt

        ''' <summary>
        ''' What the user answers in a dialog shown by Display: -1 is OK, 0 is Cancel.
        ''' </summary>
        Public Property DialogAnswer As Integer = -1

        Public ReadOnly Property Documents As Documents
            Get
                Return appDocuments
            End Get
        End Property

        Public ReadOnly Property Options As Options
            Get
                Return appOptions
            End Get
        End Property

        Public ReadOnly Property Dialogs As Dialogs
            Get
                Return appDialogs
            End Get
        End Property

        Public ReadOnly Property RecentFiles As RecentFiles
            Get
                Return appRecentFiles
            End Get
        End Property

        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
            Get
                Return appCommandBars
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As Document
            Get
                If activeDoc Is Nothing Then Throw New COMException("This command is not available because no document is open.")
                Return activeDoc
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ActiveDocument.DocWindow
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveWindow.Selection
            End Get
        End Property

        ''' <summary>
        ''' Brings Word to the front: its active window is activated again.
        ''' </summary>
        Public Sub Activate()
            If activeDoc IsNot Nothing Then RaiseEvent WindowActivate(activeDoc, activeDoc.DocWindow)
        End Sub

        ''' <summary>
        ''' Nothing is drawn by this stand-in, so there is nothing to repaint.
        ''' </summary>
        Public Sub ScreenRefresh()
        End Sub

        Friend Sub SetActive(ByVal doc As Document)
            activeDoc = doc
            RaiseEvent WindowActivate(doc, doc.DocWindow)
        End Sub

        ''' <summary>
        ''' After a document closes, the last opened visible document becomes the active one.
        ''' </summary>
        Friend Sub Closed(ByVal doc As Document)
            If activeDoc Is doc Then
                activeDoc = Nothing
                Dim nextDoc As Document = appDocuments.LastVisible()
                If nextDoc IsNot Nothing Then SetActive(nextDoc)
            End If
        End Sub

        ' Word's own commands behind CommandBars.ExecuteMso.
        Private Sub ExecuteBuiltIn(ByVal idMso As String)
            Select Case idMso
                Case "FilePrint", "PrintOptionsMenuWord"
                    Dim printDialog As Dialog = appDialogs(WdWordDialog.wdDialogFilePrint)
                    If printDialog.Display() = -1 Then printDialog.Execute()
                Case "FilePrintQuick"
                    ActiveDocument.PrintOut()
            End Select
        End Sub
    End Class

    Partial Public Class Options
        Public Property PrintBackground As Boolean = True
        Public Property ConfirmConversions As Boolean = False
        Public Property LocalNetworkFile As Boolean = False
        Public Property BackgroundSave As Boolean = True
        Public Property SaveNormalPrompt As Boolean = False
        Public Property SavePropertiesPrompt As Boolean = False
        Public Property CreateBackup As Boolean = False
    End Class

    Partial Public Class Dialogs
        Private ReadOnly app As Application

        Friend Sub New(ByVal application As Application)
            app = application
        End Sub

        ''' <summary>
        ''' A fresh dialog each time, as Word resets a built-in dialog's arguments.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As WdWordDialog) As Dialog
            Get
                Return New Dialog(app)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Word's print dialog. Range is one of its dialog arguments, which Word gives only late bound.
    ''' </summary>
    Partial Public Class Dialog
        Private ReadOnly app As Application

        Friend Sub New(ByVal application As Application)
            app = application
        End Sub

        Public Property Range As Integer = WdPrintOutRange.wdPrintAllDocument

        ''' <summary>
        ''' Shows the dialog without carrying it out and returns the user's answer.
        ''' </summary>
        Public Function Display() As Integer
            Return app.DialogAnswer
        End Function

        ''' <summary>
        ''' Prints the active document, or only its selection when Range is wdPrintSelection.
        ''' </summary>
        Public Sub Execute()
            Dim doc As Document = app.ActiveDocument
            If Range = WdPrintOutRange.wdPrintSelection Then
                doc.PrintPart(app.Selection.Start, app.Selection.End)
            Else
                doc.PrintOut()
            End If
        End Sub
    End Class

    Partial Public Class RecentFiles
        Private ReadOnly files As New List(Of RecentFile)

        Public ReadOnly Property Count As Integer
            Get
                Return files.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As RecentFile
            Get
                Return files(Index - 1)
            End Get
        End Property

        ''' <summary>
        ''' A file opened or saved goes to the top of the list, once.
        ''' </summary>
        Friend Sub Remember(ByVal fullName As String)
            files.RemoveAll(Function(f) String.Equals(f.FullName, fullName, StringComparison.OrdinalIgnoreCase))
            files.Insert(0, New RecentFile(Me, fullName))
        End Sub

        Friend Sub Remove(ByVal file As RecentFile)
            files.Remove(file)
        End Sub
    End Class

    Partial Public Class RecentFile
        Private ReadOnly owner As RecentFiles
        Friend ReadOnly FullName As String

        Friend Sub New(ByVal list As RecentFiles, ByVal fileName As String)
            owner = list
            FullName = fileName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Document.FileNameOf(FullName)
            End Get
        End Property

        Public Sub Delete()
            owner.Remove(Me)
        End Sub
    End Class

    Partial Public Class Window
        Private ReadOnly doc As Document
        Private ReadOnly windowSelection As Selection
        Private ReadOnly windowView As New View

        Friend Sub New(ByVal document As Document)
            doc = document
            windowSelection = New Selection(document)
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return doc
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return windowSelection
            End Get
        End Property

        Public ReadOnly Property View As View
            Get
                Return windowView
            End Get
        End Property

        ''' <summary>
        ''' Nothing is drawn by this stand-in, so there is no view to scroll.
        ''' </summary>
        Public Sub ScrollIntoView(ByVal obj As Object)
        End Sub
    End Class

    Partial Public Class View
        Private ReadOnly viewZoom As New Zoom

        Public ReadOnly Property Zoom As Zoom
            Get
                Return viewZoom
            End Get
        End Property
    End Class

    Partial Public Class Zoom
        Public Property PageFit As WdPageFit = WdPageFit.wdPageFitNone
    End Class

End Namespace
