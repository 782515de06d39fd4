' Stand-in for Microsoft.Office.Interop.Outlook: an Outlook without a screen. It holds a store of mail
' items by EntryID, its explorer and inspector windows with their events, the active windows, its
' version and language. A mail window's WordEditor is a document of the Word stand-in (Word is the
' e-mail editor of Outlook 2007 and later, and of Outlook 2003 for unsent mail).
Imports System.Runtime.InteropServices
Imports Word = Interop.Word

Namespace Interop.Outlook

    Public Enum OlBodyFormat
        olFormatUnspecified = 0
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum

    Public Enum OlEditorType
        olEditorText = 1
        olEditorHTML = 2
        olEditorRTF = 3
        olEditorWord = 4
    End Enum

    Public Enum OlInspectorClose
        olSave = 0
        olDiscard = 1
        olPromptForSave = 2
    End Enum

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Partial Public Class Application
        Private ReadOnly appVersion As String
        Private ReadOnly appLanguage As Microsoft.Office.Core.LanguageSettings
        Private ReadOnly appSession As [NameSpace]
        Private ReadOnly appInspectors As New Inspectors
        Private ReadOnly appExplorers As Explorers
        ' The open windows, the one most recently activated last.
        Private ReadOnly windows As New List(Of Object)
        Private wordApp As Word.Application

        ''' <summary>
        ''' version is Outlook's version string, e.g. "11.0" for Outlook 2003, "12.0" for 2007, "14.0"
        ''' for 2010. Outlook starts with its main window, one explorer.
        ''' </summary>
        Public Sub New(ByVal version As String, Optional ByVal languageId As Integer = 1033)
            appVersion = version
            appLanguage = New Microsoft.Office.Core.LanguageSettings(languageId)
            appSession = New [NameSpace](Me)
            appExplorers = New Explorers(Me)
            appExplorers.Add()
        End Sub

        Public ReadOnly Property Version As String
            Get
                Return appVersion
            End Get
        End Property

        Public ReadOnly Property LanguageSettings As Microsoft.Office.Core.LanguageSettings
            Get
                Return appLanguage
            End Get
        End Property

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return appSession
            End Get
        End Property

        Public ReadOnly Property Explorers As Explorers
            Get
                Return appExplorers
            End Get
        End Property

        Public ReadOnly Property Inspectors As Inspectors
            Get
                Return appInspectors
            End Get
        End Property

        ''' <summary>
        ''' The Word that edits mail: a host may give the Word it runs; else one of the same version
        ''' is started when first needed.
        ''' </summary>
        Public Property WordApplication As Word.Application
            Get
                If wordApp Is Nothing Then wordApp = New Word.Application(appVersion)
                Return wordApp
            End Get
            Set(ByVal value As Word.Application)
                wordApp = value
            End Set
        End Property

        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Return New MailItem(appSession)
        End Function

        Public Function ActiveWindow() As Object
            Return windows.LastOrDefault()
        End Function

        Public Function ActiveInspector() As Inspector
            Return windows.OfType(Of Inspector)().LastOrDefault()
        End Function

        Public Function ActiveExplorer() As Explorer
            Return windows.OfType(Of Explorer)().LastOrDefault()
        End Function

        Friend Sub Activated(ByVal window As Object)
            windows.Remove(window)
            windows.Add(window)
        End Sub

        Friend Sub Closed(ByVal window As Object)
            windows.Remove(window)
            If TypeOf window Is Inspector Then appInspectors.Remove(CType(window, Inspector)) Else appExplorers.Remove(CType(window, Explorer))
        End Sub
    End Class

    ''' <summary>
    ''' The store: mail items by EntryID.
    ''' </summary>
    Partial Public Class [NameSpace]
        ''' <summary>
        ''' The store of the Outlook started last, which an RDO session logs on to.
        ''' </summary>
        Friend Shared Current As [NameSpace]

        Friend ReadOnly App As Application
        Private ReadOnly items As New Dictionary(Of String, MailItem)

        Friend Sub New(ByVal application As Application)
            App = application
            Current = Me
        End Sub

        Public Function GetItemFromID(ByVal EntryIDItem As String, Optional ByVal EntryIDStore As Object = Nothing) As Object
            If Not items.ContainsKey(EntryIDItem) Then Throw New COMException("The operation failed. An object could not be found.")
            Return items(EntryIDItem)
        End Function

        Friend Sub Store(ByVal item As MailItem)
            items(item.EntryID) = item
        End Sub

        Friend Sub Remove(ByVal item As MailItem)
            items.Remove(item.EntryID)
        End Sub
    End Class

    Public Delegate Sub InspectorsEvents_NewInspectorEventHandler(ByVal Inspector As Inspector)
    Public Delegate Sub ExplorersEvents_NewExplorerEventHandler(ByVal Explorer As Explorer)

    ''' <summary>
    ''' The open windows of one kind.
    ''' </summary>
    Partial Public MustInherit Class OpenWindows(Of T)
        Implements IEnumerable

        Protected ReadOnly list As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToArray().GetEnumerator()
        End Function

        Friend Sub Remove(ByVal window As T)
            list.Remove(window)
        End Sub
    End Class

    Partial Public Class Inspectors
        Inherits OpenWindows(Of Inspector)

        Public Event NewInspector As InspectorsEvents_NewInspectorEventHandler

        Friend Sub Add(ByVal window As Inspector)
            list.Add(window)
            RaiseEvent NewInspector(window)
        End Sub
    End Class

    Partial Public Class Explorers
        Inherits OpenWindows(Of Explorer)

        Private ReadOnly app As Application

        Public Event NewExplorer As ExplorersEvents_NewExplorerEventHandler

        Friend Sub New(ByVal application As Application)
            app = application
        End Sub

        ''' <summary>
        ''' Opens one more explorer window of the same Outlook.
        ''' </summary>
        Public Function Add(Optional ByVal Folder As Object = Nothing, Optional ByVal DisplayMode As Object = Nothing) As Explorer
            Dim window As Explorer = New ExplorerClass(app)
            list.Add(window)
            RaiseEvent NewExplorer(window)
            Return window
        End Function
    End Class

#Region "Explorer and Inspector: methods and events of the same name, as in Outlook's type library"

    Public Delegate Sub ActivateEventHandler()
    Public Delegate Sub CloseEventHandler()

    Public Interface _Explorer
        Sub Activate()
        Sub Close()
    End Interface

    Public Interface ExplorerEvents_10_Event
        Event Activate As ActivateEventHandler
        Event Close As CloseEventHandler
    End Interface

    <CoClass(GetType(ExplorerClass))>
    Partial Public Interface Explorer
        Inherits _Explorer, ExplorerEvents_10_Event
    End Interface

    Partial Public Class ExplorerClass
        Implements Explorer

        Private ReadOnly App As Application

        Public Event ActivateEvent As ActivateEventHandler Implements ExplorerEvents_10_Event.Activate
        Public Event CloseEvent As CloseEventHandler Implements ExplorerEvents_10_Event.Close

        Friend Sub New(ByVal application As Application)
            App = application
            App.Activated(Me)
        End Sub

        Public Sub Activate() Implements _Explorer.Activate
            App.Activated(Me)
            RaiseEvent ActivateEvent()
        End Sub

        Public Sub Close() Implements _Explorer.Close
            App.Closed(Me)
            RaiseEvent CloseEvent()
        End Sub
    End Class

    Public Interface _Inspector
        Sub Activate()
        Sub Close(ByVal SaveMode As OlInspectorClose)
        ReadOnly Property CurrentItem As Object
        ReadOnly Property EditorType As OlEditorType
        ReadOnly Property WordEditor As Object
        ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
        ReadOnly Property Application As Application
        ReadOnly Property Session As [NameSpace]
    End Interface

    Public Interface InspectorEvents_10_Event
        Event Activate As ActivateEventHandler
        Event Close As CloseEventHandler
    End Interface

    <CoClass(GetType(InspectorClass))>
    Partial Public Interface Inspector
        Inherits _Inspector, InspectorEvents_10_Event
    End Interface

    ''' <summary>
    ''' The window of one mail item. With Word as the editor its body is a Word e-mail document; at
    ''' version 11 that window carries Word's command bars.
    ''' </summary>
    Partial Public Class InspectorClass
        Implements Inspector

        Private ReadOnly item As MailItem
        Private ReadOnly app As Application
        Private ownBars As Microsoft.Office.Core.CommandBars
        Private wordDoc As Word.Document

        Public Event ActivateEvent As ActivateEventHandler Implements InspectorEvents_10_Event.Activate
        Public Event CloseEvent As CloseEventHandler Implements InspectorEvents_10_Event.Close

        Friend Sub New(ByVal mail As MailItem)
            item = mail
            app = mail.Store.App
        End Sub

        Public ReadOnly Property CurrentItem As Object Implements _Inspector.CurrentItem
            Get
                Return item
            End Get
        End Property

        Public ReadOnly Property Application As Application Implements _Inspector.Application
            Get
                Return app
            End Get
        End Property

        Public ReadOnly Property Session As [NameSpace] Implements _Inspector.Session
            Get
                Return app.Session
            End Get
        End Property

        ''' <summary>
        ''' Word from Outlook 2007 on; in Outlook 2003 Word edits unsent mail, and a received mail is
        ''' shown by Outlook itself.
        ''' </summary>
        Public ReadOnly Property EditorType As OlEditorType Implements _Inspector.EditorType
            Get
                If Val(app.Version) >= 12 Or Not item.Sent Then Return OlEditorType.olEditorWord
                If item.BodyFormat = OlBodyFormat.olFormatPlain Then Return OlEditorType.olEditorText
                Return OlEditorType.olEditorHTML
            End Get
        End Property

        ''' <summary>
        ''' The Word document of the mail, or Nothing when Word is not the editor.
        ''' </summary>
        Public ReadOnly Property WordEditor As Object Implements _Inspector.WordEditor
            Get
                If EditorType <> OlEditorType.olEditorWord Then Return Nothing
                If wordDoc Is Nothing Then wordDoc = app.WordApplication.Documents.AddMail(item.WordBody(), item.Subject, item)
                Return wordDoc
            End Get
        End Property

        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars Implements _Inspector.CommandBars
            Get
                If EditorType = OlEditorType.olEditorWord And Val(app.Version) < 12 Then Return app.WordApplication.CommandBars
                If ownBars Is Nothing Then ownBars = New Microsoft.Office.Core.CommandBars(app)
                Return ownBars
            End Get
        End Property

        ''' <summary>
        ''' Brings the window to the front (its Word document too) and lets the bars update.
        ''' </summary>
        Public Sub Activate() Implements _Inspector.Activate
            If EditorType = OlEditorType.olEditorWord Then CType(WordEditor, Word.Document).Activate()
            app.Activated(Me)
            RaiseEvent ActivateEvent()
            CommandBars.RaiseOnUpdate()
        End Sub

        ''' <summary>
        ''' With olSave what Word holds is written back into the mail and saved.
        ''' </summary>
        Public Sub Close(ByVal SaveMode As OlInspectorClose) Implements _Inspector.Close
            If SaveMode = OlInspectorClose.olSave Then item.Save()
            If wordDoc IsNot Nothing Then wordDoc.Close(False)
            wordDoc = Nothing
            item.Closed()
            app.Closed(Me)
            RaiseEvent CloseEvent()
        End Sub

        ''' <summary>
        ''' What Word holds of the mail now, or Nothing when no Word document is open for it.
        ''' </summary>
        Friend Function EditedBody() As String
            If wordDoc Is Nothing Then Return Nothing
            Return wordDoc.WordML
        End Function
    End Class

#End Region

End Namespace
