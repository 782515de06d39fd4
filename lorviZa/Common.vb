Imports Interop

''' <summary>
''' Holds one stylesheet rule's name, font name and 16-bit font size.
''' </summary>
Public Class clsStyleSheetRuleStyle
    Public styleName As String
    Public fontName As String
    Public fontsize As Int16
End Class
Module Common


    ''' <summary>
    ''' These are 1-based Visual Basic Collections, so removal uses a position found by matching
    ''' IDs.
    ''' </summary>
    Public colInspectors As New Collection
    Public colPrintInspectors As New Collection
    Public colExplorers As New Collection

    Public inspectorIDCounter As Integer
    Public printinspectorIDCounter As Integer
    Public explorerIDCounter As Integer

    ' Searches the inspector collection for an inspectorwrapper that's linked to inspector
    ' if no inspectorwrapper can be found that's linked to inspector, this function returns nothing
    Public Function GetInspectorWrapperFromCollection(ByVal inspector As Outlook.Inspector) As InspectorWrapper
        Dim inspectorWrapper As InspectorWrapper

        For Each inspectorWrapper In colInspectors
            ' Matches by object reference, not by inspectorID.
            If inspectorWrapper.myInspector Is inspector Then
                Return inspectorWrapper
            End If
        Next
        ' if we fall through all the way down to here, return nothing
        Return Nothing
    End Function

    ' Searches the collection for ins and removes it
    Public Sub RemoveInspectorFromCollection(ByVal ins As InspectorWrapper)
        Dim inspectorWrapper As InspectorWrapper

        If colPrintInspectors Is Nothing Then
            ' don't try to remove from a collection that no longer exists
        Else

            Dim index As Integer
            Dim removeindex As Integer

            For Each inspectorWrapper In colInspectors
                ' Counted before the comparison so the position is 1-based, as Collection.Remove
                ' expects. removeindex stays 0 when no ID matches.
                index = index + 1

                If inspectorWrapper.inspectorID = ins.inspectorID Then
                    removeindex = index
                    ' Stops at the first match, so only one wrapper with this ID is removed.
                    Exit For
                End If
            Next

            ' Zero means no match, so an unknown wrapper is ignored.
            If removeindex > 0 Then
                colInspectors.Remove(removeindex)
            End If
        End If

    End Sub

    ' searches the print inspector collection for ins and removes it
    Public Sub RemovePrintInspectorFromCollection(ByVal ins As PrintInspectorWrapper)
        Dim inspectorWrapper As PrintInspectorWrapper

        If colPrintInspectors Is Nothing Then
            ' don't try to remove from a collection that no longer exists
        Else

            Dim index As Integer
            Dim removeindex As Integer

            For Each inspectorWrapper In colPrintInspectors
                ' Same 1-based position counting as for colInspectors.
                index = index + 1

                If inspectorWrapper.inspectorID = ins.inspectorID Then
                    removeindex = index
                    Exit For
                End If
            Next

            If removeindex > 0 Then
                colPrintInspectors.Remove(removeindex)
            End If
        End If

    End Sub

    Public Sub RemoveExplorerFromCollection(ByVal exp As ExplorerWrapper)

        If colExplorers Is Nothing Then
            ' don't try and remove from a collection that no longer exists
        Else

            Dim index As Integer
            Dim removeindex As Integer
            Dim expWrapper As ExplorerWrapper

            For Each expWrapper In colExplorers
                ' Same 1-based position counting; explorers match on explorerID.
                index = index + 1

                If expWrapper.explorerID = exp.explorerID Then
                    removeindex = index
                    Exit For
                End If
            Next

            If removeindex > 0 Then
                colExplorers.Remove(removeindex)
            End If
        End If
    End Sub


End Module
