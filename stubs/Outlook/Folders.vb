' Stands in for Microsoft.Office.Interop.Outlook (Outlook's interop assembly): folders, their
' subfolders, items and current view, kept in memory.
Imports System.Text

Namespace Microsoft.Office.Interop.Outlook

    Public Class MAPIFolder

        Private Const DEFAULT_VIEW_XML As String = "<?xml version=""1.0""?>" & vbCrLf &
            "<view type=""table"">" & vbCrLf &
            "<viewname>Messages</viewname>" & vbCrLf &
            "<column>" & vbCrLf & "<heading>From</heading>" & vbCrLf & "<prop>urn:schemas:httpmail:fromname</prop>" & vbCrLf & "<type>string</type>" & vbCrLf & "</column>" & vbCrLf &
            "<column>" & vbCrLf & "<heading>Subject</heading>" & vbCrLf & "<prop>urn:schemas:httpmail:subject</prop>" & vbCrLf & "<type>string</type>" & vbCrLf & "</column>" & vbCrLf &
            "<column>" & vbCrLf & "<heading>Received</heading>" & vbCrLf & "<prop>urn:schemas:httpmail:datereceived</prop>" & vbCrLf & "<type>datetime</type>" & vbCrLf & "</column>" & vbCrLf &
            "</view>"

        ''' <summary>The view that CurrentView starts from; View.Save writes it back.</summary>
        Friend strViewXML As String = DEFAULT_VIEW_XML

        Public Property Name As String
        Public ReadOnly Property Parent As Object
        Public ReadOnly Property DefaultItemType As OlItemType
        Public ReadOnly Property Folders As Folders
        Public ReadOnly Property Items As Items
        ''' <summary>Made from the folder's path when it is created, so it is the same in every run.</summary>
        Public ReadOnly Property EntryID As String

        Friend Sub New(ByVal strName As String, ByVal objParent As Object, ByVal intItemType As OlItemType)
            Name = strName
            Parent = objParent
            DefaultItemType = intItemType
            Folders = New Folders(Me)
            Items = New Items(Me)
            EntryID = BitConverter.ToString(Encoding.UTF8.GetBytes(FolderPath)).Replace("-", "")
        End Sub

        Public ReadOnly Property FolderPath As String
            Get
                If TypeOf Parent Is MAPIFolder Then Return CType(Parent, MAPIFolder).FolderPath & "\" & Name
                Return "\\" & Name
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                If TypeOf Parent Is MAPIFolder Then Return CType(Parent, MAPIFolder).StoreID
                Return EntryID
            End Get
        End Property

        Public ReadOnly Property CurrentView As View
            Get
                Return New View(Me)
            End Get
        End Property

        Friend Function FindByID(ByVal strEntryID As String) As MAPIFolder
            Dim oufFolder As MAPIFolder
            If EntryID = strEntryID Then Return Me
            For Each oufSubFolder As MAPIFolder In Folders
                oufFolder = oufSubFolder.FindByID(strEntryID)
                If oufFolder IsNot Nothing Then Return oufFolder
            Next
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Folders here has no Count and no Remove, both of which Outlook's Folders collection has.
    ''' </summary>
    Public Class Folders
        Implements IEnumerable

        Private objParent As Object
        Private colFolders As New List(Of MAPIFolder)

        Friend Sub New(ByVal objOwner As Object)
            objParent = objOwner
        End Sub

        ''' <summary>By position from 1, or by name in any case.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As MAPIFolder
            Get
                If TypeOf Index Is String Then
                    For Each oufFolder As MAPIFolder In colFolders
                        If String.Equals(oufFolder.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return oufFolder
                    Next
                    Throw New System.Runtime.InteropServices.COMException("The folder " & CStr(Index) & " could not be found.")
                End If
                Return colFolders(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Type is the OlDefaultFolders value whose kind of items the folder holds; without it the
        ''' folder holds what its parent holds.
        ''' </summary>
        Public Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As MAPIFolder
            Dim intItemType As OlItemType = OlItemType.olMailItem
            Dim oufFolder As MAPIFolder

            For Each oufFolder In colFolders
                If String.Equals(oufFolder.Name, Name, StringComparison.OrdinalIgnoreCase) Then
                    Throw New System.Runtime.InteropServices.COMException("Cannot create the folder: " & Name & " already exists.")
                End If
            Next

            If Type Is Nothing Then
                If TypeOf objParent Is MAPIFolder Then intItemType = CType(objParent, MAPIFolder).DefaultItemType
            Else
                Select Case CType(Type, OlDefaultFolders)
                    Case OlDefaultFolders.olFolderCalendar : intItemType = OlItemType.olAppointmentItem
                    Case OlDefaultFolders.olFolderContacts : intItemType = OlItemType.olContactItem
                    Case OlDefaultFolders.olFolderJournal : intItemType = OlItemType.olJournalItem
                    Case OlDefaultFolders.olFolderNotes : intItemType = OlItemType.olNoteItem
                    Case OlDefaultFolders.olFolderTasks : intItemType = OlItemType.olTaskItem
                End Select
            End If

            oufFolder = New MAPIFolder(Name, objParent, intItemType)
            colFolders.Add(oufFolder)
            Return oufFolder
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return colFolders.ToArray().GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' Items here offers only Count, Item, Add and enumeration; Outlook's Items also has Find,
    ''' Restrict, Sort, GetFirst and GetNext.
    ''' </summary>
    Public Class Items
        Implements IEnumerable

        Private oufFolder As MAPIFolder
        Friend colItems As New List(Of ItemBase)

        Friend Sub New(ByVal oufOwner As MAPIFolder)
            oufFolder = oufOwner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return colItems.Count
            End Get
        End Property

        ''' <summary>By position from 1.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                ' A string index goes through CInt here, so a subject fails with an
                ' InvalidCastException; Outlook's Items.Item also matches a string against the
                ' default property of the items.
                Return colItems(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Type is an OlItemType or a message class such as "IPM.Post"; without it the folder's
        ''' default item type. The new item is stored in this folder when it is saved.
        ''' </summary>
        Public Function Add(Optional ByVal Type As Object = Nothing) As Object
            Dim objItem As ItemBase

            If TypeOf Type Is String Then
                If CStr(Type).StartsWith("IPM.Post", StringComparison.OrdinalIgnoreCase) Then
                    objItem = New PostItem
                Else
                    ' Any message class other than a post class gives a mail item here, even
                    ' "IPM.Contact" or "IPM.Appointment", whereas Outlook creates the kind of item
                    ' that the class names.
                    objItem = New MailItem
                End If
                objItem.MessageClass = CStr(Type)
            ElseIf Type Is Nothing Then
                objItem = Application.NewItem(oufFolder.DefaultItemType)
            Else
                objItem = Application.NewItem(CType(Type, OlItemType))
            End If

            objItem.oufParent = oufFolder
            Return objItem
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return colItems.ToArray().GetEnumerator()
        End Function

    End Class

    ''' <summary>A copy of the folder's view: changes to XML reach the folder when Save is called.</summary>
    Public Class View

        Private oufFolder As MAPIFolder

        Public Property XML As String

        Friend Sub New(ByVal oufOwner As MAPIFolder)
            oufFolder = oufOwner
            XML = oufOwner.strViewXML
        End Sub

        Public Sub Save()
            oufFolder.strViewXML = XML
        End Sub

        ''' <summary>Would redraw the open explorer in this view; no explorer window is open here.</summary>
        Public Sub Apply()
        End Sub

    End Class

End Namespace
