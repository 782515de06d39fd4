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

    Friend Sub Close()
        Finalize()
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
