Imports Outlook = Interop.Outlook
Imports Office = Microsoft.Office.Core

''' <summary>
''' Holds an inspector opened for printing, kept apart from the inspector it came from.
''' </summary>
Public Class PrintInspectorWrapper
    Private Inspector_ID As Integer
    Protected Friend myInspector As Outlook.Inspector
    Private myCommandBars As Office.CommandBars

    Private myParent As Connect

    ''' <summary>
    ''' Listens to the window's command bars: an update while it is the active window closes it.
    ''' </summary>
    Public Sub New(ByRef oInspector As Outlook.Inspector, ByRef my_Parent As Connect)
        printinspectorIDCounter += 1
        Inspector_ID = printinspectorIDCounter
        myParent = my_Parent
        myInspector = oInspector
        myCommandBars = oInspector.CommandBars
        AddHandler myCommandBars.OnUpdate, AddressOf myCommandBars_Update
    End Sub

    Friend Sub Close()
        Finalize()
    End Sub

    ''' <summary>
    ''' Close calls it: the wrapper leaves its list and its window, and the collector need not
    ''' run it again.
    ''' </summary>
    Protected Overrides Sub Finalize()
        RemovePrintInspectorFromCollection(Me)
        myInspector = Nothing
        GC.SuppressFinalize(Me)
    End Sub

    Public ReadOnly Property inspectorID() As Integer
        Get
            Return Inspector_ID
        End Get
    End Property

    Private bUpdate As Boolean
    Private myOrgInspector As Outlook.Inspector
    Private count As Integer

    Private Sub myCommandBars_Update()
        ' Closes only when this print inspector is the active window. Discarding drops any
        ' changes to the print copy.
        If Not myParent.OutlookApp.ActiveWindow Is Nothing And myParent.OutlookApp.ActiveWindow Is myInspector Then
            myInspector.Close(Outlook.OlInspectorClose.olDiscard)
        End If
    End Sub

End Class
