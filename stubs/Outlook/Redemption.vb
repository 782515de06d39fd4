' Stand-in for Redemption (Redemption.dll): an RDO session on the store of the running stand-in
' Outlook, its Deleted Items folder, RDOMail with Import of a .msg file, and SafeMailItem.SaveAs.
' A .msg file of this stand-in is the item's fields written as XML.
Imports Interop.Outlook

Namespace Redemption

    Public Enum rdoDefaultFolders
        olFolderDeletedItems = 3
    End Enum

    Partial Public Class RDOSession
        Private store As [NameSpace]

        ''' <summary>
        ''' Logs on to the profile of the Outlook that is running.
        ''' </summary>
        Public Sub Logon(Optional ByVal ProfileName As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal ShowDialog As Object = Nothing, Optional ByVal NewSession As Object = Nothing)
            store = [NameSpace].Current
            If store Is Nothing Then Throw New Runtime.InteropServices.COMException("No Outlook profile is open.")
        End Sub

        Public Sub Logoff()
            store = Nothing
        End Sub

        Public Function GetDefaultFolder(ByVal FolderType As rdoDefaultFolders) As RDOFolder
            Return New RDOFolder(store)
        End Function
    End Class

    Partial Public Class RDOFolder
        Private ReadOnly folderItems As RDOItems

        Friend Sub New(ByVal store As [NameSpace])
            folderItems = New RDOItems(store)
        End Sub

        Public ReadOnly Property Items As RDOItems
            Get
                Return folderItems
            End Get
        End Property
    End Class

    Partial Public Class RDOItems
        Private ReadOnly store As [NameSpace]

        Friend Sub New(ByVal session As [NameSpace])
            store = session
        End Sub

        ''' <summary>
        ''' A new, unsaved item of the folder.
        ''' </summary>
        Public Function Add(Optional ByVal Type As Object = Nothing) As RDOMail
            Return New RDOMail(New MailItem(store))
        End Function
    End Class

    ''' <summary>
    ''' An item of the store seen through RDO; it is the same item Outlook gives by its EntryID.
    ''' </summary>
    Partial Public Class RDOMail
        Private ReadOnly mail As MailItem

        Friend Sub New(ByVal item As MailItem)
            mail = item
        End Sub

        Public Sub Import(ByVal Path As String, Optional ByVal Type As Object = Nothing)
            mail.ReadFields(XElement.Load(Path))
        End Sub

        Public Property Subject As String
            Get
                Return mail.Subject
            End Get
            Set(ByVal value As String)
                mail.Subject = value
            End Set
        End Property

        Public Property [To] As String
            Get
                Return mail.To
            End Get
            Set(ByVal value As String)
                mail.To = value
            End Set
        End Property

        Public Property Cc As String
            Get
                Return mail.CC
            End Get
            Set(ByVal value As String)
                mail.CC = value
            End Set
        End Property

        Public Property Bcc As String
            Get
                Return mail.BCC
            End Get
            Set(ByVal value As String)
                mail.BCC = value
            End Set
        End Property

        Public Property Sent As Boolean
            Get
                Return mail.Sent
            End Get
            Set(ByVal value As Boolean)
                mail.Sent = value
            End Set
        End Property

        Public Sub Save()
            mail.Save()
        End Sub

        Public ReadOnly Property EntryID As String
            Get
                Return mail.EntryID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Reads an Outlook item without Outlook's security prompts.
    ''' </summary>
    Partial Public Class SafeMailItem
        Public Property Item As Object

        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
            CType(Item, MailItem).Fields().Save(Path)
        End Sub
    End Class

End Namespace
