' Stands in for Redemption, the COM library of "safe" Outlook objects: SafeMailItem reads an Outlook
' item (the Outlook stand-in's) and its attachments with their MAPI fields, MAPIUtils delivers mail.
' CreateObject finds the classes by their ProgIDs.
Imports System.Runtime.InteropServices

Namespace Redemption

    <ProgId("Redemption.SafeMailItem")>
    Public Class SafeMailItem

        ''' <summary>The Outlook item that this safe item reads.</summary>
        Public Property Item As Object

        Public ReadOnly Property Body As String
            Get
                Return Item.Body
            End Get
        End Property

        Public ReadOnly Property HTMLBody As String
            Get
                Return Item.HTMLBody
            End Get
        End Property

        Public ReadOnly Property Subject As String
            Get
                Return Item.Subject
            End Get
        End Property

        Public ReadOnly Property ReceivedTime As Date
            Get
                Return Item.ReceivedTime
            End Get
        End Property

        Public ReadOnly Property Attachments As Attachments
            Get
                Return New Attachments(Item.Attachments)
            End Get
        End Property

        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
            Item.SaveAs(Path, Type)
        End Sub

    End Class

    Public Class Attachments
        Implements IEnumerable

        Private colAttachments As Object

        Friend Sub New(ByVal colItemAttachments As Object)
            colAttachments = colItemAttachments
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return colAttachments.Count
            End Get
        End Property

        ''' <summary>By position from 1.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Attachment
            Get
                Return New Attachment(colAttachments.Item(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim colSafe As New List(Of Attachment)
            For Each objAttachment As Object In colAttachments
                colSafe.Add(New Attachment(objAttachment))
            Next
            Return colSafe.GetEnumerator()
        End Function

    End Class

    Public Class Attachment

        Private Const PR_ATTACH_CONTENT_ID As Integer = &H3712001E

        Private objAttachment As Object

        Friend Sub New(ByVal objItemAttachment As Object)
            objAttachment = objItemAttachment
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return objAttachment.FileName
            End Get
        End Property

        ''' <summary>A MAPI property by its tag; Nothing for a property the attachment lacks.</summary>
        Public ReadOnly Property Fields(ByVal PropTag As Integer) As Object
            Get
                If PropTag = PR_ATTACH_CONTENT_ID Then Return objAttachment.ContentID
                Return Nothing
            End Get
        End Property

        Public Sub SaveAsFile(ByVal Path As String)
            objAttachment.SaveAsFile(Path)
        End Sub

        Public Sub Delete()
            objAttachment.Delete()
        End Sub

    End Class

    <ProgId("Redemption.MAPIUtils")>
    Public Class MAPIUtils

        ''' <summary>
        ''' Delivers the mail that waits in the Outbox. The Outlook stand-in's Send delivers at once
        ''' (the mail goes to Sent Items), so nothing waits.
        ''' </summary>
        Public Sub DeliverNow(Optional ByVal Flags As Integer = 0, Optional ByVal ParentWndHandle As Integer = 0)
        End Sub

    End Class

End Namespace
