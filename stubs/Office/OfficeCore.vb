' Stand-in for Microsoft.Office.Core (office.dll): the command bars of Office 2003 and their
' buttons, the built-in controls' texts and ExecuteMso of Office 2007 and later, COMAddIn and
' LanguageSettings. Only the members the add-ins call. A button's Click reaches every subscriber
' in the order they subscribed, as Office raises it for each add-in handling the same button.
Imports System.Collections.Generic

Namespace Microsoft.Office.Core

    Public Enum MsoBarPosition
        msoBarTop = 1
    End Enum

    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIcon = 1
    End Enum

    Public Enum MsoAppLanguageID
        msoLanguageIDUI = 2
    End Enum

    ''' <summary>
    ''' The command bars of one host window or application. ExecuteMso hands a built-in command to
    ''' the host that owns the bars.
    ''' </summary>
    Partial Public Class CommandBars
        Implements IEnumerable

        ' English label, screentip and supertip of the built-in controls the add-ins name.
        Private Shared ReadOnly msoTexts As New Dictionary(Of String, String()) From {
            {"FilePrint", {"Print", "Print (Ctrl+P)", "Select a printer, number of copies, and other printing options before printing."}},
            {"FilePrintQuick", {"Quick Print", "Quick Print", "Send the document directly to the default printer without making changes."}},
            {"FilePrintPreview", {"Print Preview", "Print Preview", "Preview and make changes to pages before printing."}},
            {"GroupPrintPreviewPrint", {"Print", "Print", "Print the document."}},
            {"PrintOptionsMenuWord", {"Print", "Print", "Preview and print the document."}}}

        Private ReadOnly bars As New List(Of CommandBar)
        Private ReadOnly owner As Object
        Private ReadOnly executeBuiltIn As Action(Of String)

        Public Sub New(ByVal application As Object, Optional ByVal builtInCommand As Action(Of String) = Nothing)
            owner = application
            executeBuiltIn = builtInCommand
        End Sub

        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            Dim bar As New CommandBar(CStr(Name), owner)
            bars.Add(bar)
            Return bar
        End Function

        ''' <summary>
        ''' A bar by its name (case-insensitive) or by its 1-based position.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                If TypeOf Index Is String Then
                    For Each bar As CommandBar In bars
                        If String.Equals(bar.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return bar
                    Next
                    Throw New ArgumentException("Invalid procedure call or argument: no command bar named " & CStr(Index))
                End If
                Return bars(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return bars.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return bars.ToArray().GetEnumerator()
        End Function

        Public Function GetLabelMso(ByVal idMso As String) As String
            Return msoTexts(idMso)(0)
        End Function

        Public Function GetScreentipMso(ByVal idMso As String) As String
            Return msoTexts(idMso)(1)
        End Function

        Public Function GetSupertipMso(ByVal idMso As String) As String
            Return msoTexts(idMso)(2)
        End Function

        Public Sub ExecuteMso(ByVal idMso As String)
            If Not msoTexts.ContainsKey(idMso) Then Throw New ArgumentException("Unknown control id: " & idMso)
            If executeBuiltIn IsNot Nothing Then executeBuiltIn(idMso)
        End Sub
    End Class

    Partial Public Class CommandBar
        Private ReadOnly barName As String
        Private ReadOnly barControls As CommandBarControls

        Public Sub New(ByVal name As String, ByVal application As Object)
            barName = name
            barControls = New CommandBarControls(application)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return barName
            End Get
        End Property

        Public Property Visible As Boolean

        Public ReadOnly Property Controls As CommandBarControls
            Get
                Return barControls
            End Get
        End Property
    End Class

    Partial Public Class CommandBarControls
        Private ReadOnly items As New List(Of CommandBarButton)
        Private ReadOnly owner As Object

        Public Sub New(ByVal application As Object)
            owner = application
        End Sub

        ''' <summary>
        ''' Adds a button at the end of the bar (the add-ins only add buttons).
        ''' </summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarButton
            Dim button As New CommandBarButton(owner)
            items.Add(button)
            Return button
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarButton
            Get
                Return items(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Partial Public Class CommandBarButton
        Private ReadOnly owner As Object

        ''' <summary>
        ''' Raised for a click; every handler gets the same CancelDefault.
        ''' </summary>
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Public Sub New(ByVal application As Object)
            owner = application
        End Sub

        Public Property Caption As String = ""
        Public Property TooltipText As String = ""
        Public Property Tag As String = ""
        Public Property Parameter As String = ""
        Public Property Enabled As Boolean = True
        Public Property Style As MsoButtonStyle
        Public Property FaceId As Integer
        Public Property Picture As stdole.IPictureDisp
        Public Property Mask As stdole.IPictureDisp

        Public ReadOnly Property Application As Object
            Get
                Return owner
            End Get
        End Property

        ''' <summary>
        ''' Clicks the button as a user does: a disabled button cannot be clicked.
        ''' </summary>
        Public Sub Execute()
            Dim cancelDefault As Boolean = False
            If Enabled Then RaiseEvent Click(Me, cancelDefault)
        End Sub
    End Class

    Partial Public Class COMAddIn
        Public Property [Object] As Object
    End Class

    Partial Public Class LanguageSettings
        Private ReadOnly uiLanguage As Integer

        Public Sub New(ByVal languageId As Integer)
            uiLanguage = languageId
        End Sub

        Public ReadOnly Property LanguageID(ByVal Id As MsoAppLanguageID) As Integer
            Get
                Return uiLanguage
            End Get
        End Property
    End Class

End Namespace
