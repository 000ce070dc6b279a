' Stands in for Microsoft.Office.Interop.Outlook (Outlook's interop assembly): the application, its
' MAPI session with one mailbox kept in memory for the life of the process, and Outlook's enums.

Namespace Microsoft.Office.Interop.Outlook

    ''' <summary>
    ''' Only the kinds up to post items are listed; Outlook's OlItemType also has
    ''' olDistributionListItem (7) and others.
    ''' </summary>
    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
        olJournalItem = 4
        olNoteItem = 5
        olPostItem = 6
    End Enum

    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderOutbox = 4
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderCalendar = 9
        olFolderContacts = 10
        olFolderJournal = 11
        olFolderNotes = 12
        olFolderTasks = 13
        olFolderDrafts = 16
    End Enum

    Public Enum OlUserPropertyType
        olOutlookInternal = 0
        olText = 1
        olNumber = 3
        olDateTime = 5
        olYesNo = 6
        olDuration = 7
        olKeywords = 11
        olPercent = 12
        olCurrency = 14
        olFormula = 18
        olCombination = 19
        olInteger = 20
    End Enum

    Public Enum OlFlagStatus
        olNoFlag = 0
        olFlagComplete = 1
        olFlagMarked = 2
    End Enum

    Public Enum OlBodyFormat
        olFormatUnspecified = 0
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum

    Public Enum OlSaveAsType
        olTXT = 0
        olMSG = 3
        olHTML = 5
        olMSGUnicode = 9
    End Enum

    Public Class Application

        ''' <summary>
        ''' A fixed version string is reported whatever is installed, whereas Outlook's Version
        ''' gives the installed build.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0.0.0"

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return [NameSpace].Current
            End Get
        End Property

        ''' <summary>
        ''' Type is ignored here, so any string returns the session; Outlook accepts only "MAPI".
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return Session
        End Function

        ''' <summary>
        ''' A new item belongs to its default folder (mail and posts to Drafts) and is stored there
        ''' when it is saved.
        ''' </summary>
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Dim objItem As ItemBase = NewItem(ItemType)
            objItem.oufParent = Session.GetDefaultFolder(OlDefaultFolders.olFolderDrafts)
            Return objItem
        End Function

        ''' <summary>
        ''' Only mail and post kinds are built here; Outlook's CreateItem also returns appointments,
        ''' contacts, tasks, journal entries and notes, which throw here.
        ''' </summary>
        Friend Shared Function NewItem(ByVal ItemType As OlItemType) As ItemBase
            Select Case ItemType
                Case OlItemType.olMailItem
                    Return New MailItem
                Case OlItemType.olPostItem
                    Return New PostItem
            End Select
            Throw New NotSupportedException("The Outlook stand-in keeps only mail and post items, not " & ItemType.ToString() & ".")
        End Function

    End Class

    Public Class [NameSpace]

        Private Shared objCurrent As [NameSpace]
        Private dicDefaultFolders As New Dictionary(Of OlDefaultFolders, MAPIFolder)

        ''' <summary>The stores; there is one, named "Mailbox".</summary>
        Public ReadOnly Property Folders As Folders

        Private Sub New()
            Folders = New Folders(Me)
            Folders.Add("Mailbox")
        End Sub

        Friend Shared ReadOnly Property Current As [NameSpace]
            Get
                If objCurrent Is Nothing Then objCurrent = New [NameSpace]
                Return objCurrent
            End Get
        End Property

        ''' <summary>Default folders are made in the mailbox on first use, with Outlook's English names.</summary>
        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Dim strName As String
            If Not dicDefaultFolders.ContainsKey(FolderType) Then
                Select Case FolderType
                    Case OlDefaultFolders.olFolderDeletedItems : strName = "Deleted Items"
                    Case OlDefaultFolders.olFolderOutbox : strName = "Outbox"
                    Case OlDefaultFolders.olFolderSentMail : strName = "Sent Items"
                    Case OlDefaultFolders.olFolderInbox : strName = "Inbox"
                    Case OlDefaultFolders.olFolderCalendar : strName = "Calendar"
                    Case OlDefaultFolders.olFolderContacts : strName = "Contacts"
                    Case OlDefaultFolders.olFolderJournal : strName = "Journal"
                    Case OlDefaultFolders.olFolderNotes : strName = "Notes"
                    Case OlDefaultFolders.olFolderTasks : strName = "Tasks"
                    Case Else : strName = "Drafts"
                End Select
                dicDefaultFolders.Add(FolderType, Folders.Item(1).Folders.Add(strName, FolderType))
            End If
            Return dicDefaultFolders(FolderType)
        End Function

        Public Function GetFolderFromID(ByVal EntryIDFolder As String, Optional ByVal EntryIDStore As Object = Nothing) As MAPIFolder
            Dim oufStore As MAPIFolder
            Dim oufFolder As MAPIFolder
            For Each oufStore In Folders
                If EntryIDStore Is Nothing OrElse CStr(EntryIDStore) = "" OrElse CStr(EntryIDStore) = oufStore.StoreID Then
                    oufFolder = oufStore.FindByID(EntryIDFolder)
                    If oufFolder IsNot Nothing Then Return oufFolder
                End If
            Next
            Throw New System.Runtime.InteropServices.COMException("The folder " & EntryIDFolder & " could not be found.")
        End Function

        Public Function GetSelectNamesDialog() As SelectNamesDialog
            Return New SelectNamesDialog
        End Function

    End Class

End Namespace
