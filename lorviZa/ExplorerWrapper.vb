' Wraps one Outlook explorer window and keeps it in the add-in's explorer list. Each wrapper gets
' an ID from a shared counter. On activation it asks the Connect parent to remove printed mail
' items. On close it deletes every mail item whose entry ID the parent stored, empties that list
' and removes itself from the collection.
Imports Outlook = Interop.Outlook

Public Class ExplorerWrapper
    Private Explorer_ID As Integer
    Public WithEvents myExplorer As Outlook.Explorer
    Private myParent As Connect
    Public Sub New(ByRef oExplorer As Outlook.Explorer, ByRef my_Parent As Connect)
        ' The counter is raised before use, so the first wrapper gets 1.
        explorerIDCounter += 1
        Explorer_ID = explorerIDCounter
        myParent = my_Parent
        myExplorer = oExplorer
    End Sub

    Friend Sub Close()
        Finalize()
    End Sub

    ''' <summary>
    ''' Close calls it: the wrapper leaves its list and its window, and the collector need not
    ''' run it again.
    ''' </summary>
    Protected Overrides Sub Finalize()
        RemoveExplorerFromCollection(Me)
        myExplorer = Nothing
        GC.SuppressFinalize(Me)
    End Sub

    Public ReadOnly Property explorerID() As Integer
        Get
            Return Explorer_ID
        End Get
    End Property

    Private Sub myExplorer_Activate() Handles myExplorer.Activate
        Try
            myParent.RemovePrintedMailItems()
        Catch

        End Try

    End Sub

    Private Sub myExplorer_Close() Handles myExplorer.Close
        Dim Item As Outlook.MailItem
        ' Items are looked up by entry ID in the current session.
        For Each entryID In myParent.objInspectorEntryID
            Item = myParent.OutlookApp.Session.GetItemFromID(entryID)
            Item.Delete()
            Item = Nothing
        Next
        myParent.objInspectorEntryID.Clear()
        ' Two collect-and-wait passes let COM wrappers freed in the first pass be finalized and
        ' released.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        ' Finalize sets myExplorer to Nothing, so an earlier Close stops a second removal.
        If Not myExplorer Is Nothing Then
            Finalize()
        End If
    End Sub

End Class
