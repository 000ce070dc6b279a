Imports Microsoft.Office.Interop
Imports TeamIssueTrackerHelper
Imports TeamIssueTrackerClient

''' <summary>
''' Does the Outlook add-in's part with a mail made from the command line:
''' "new SUBJECT SENDERNAME SENDERADDRESS BODYFILE [ATTACHMENT...]" turns a received mail into a
''' ticket; "add ..." (same arguments) threads a received reply into the ticket chosen in the
''' "Add to ticket" dialog.
''' </summary>
Module modExample

    Sub Main(ByVal aryArgs() As String)

        On Error GoTo ErrorHandler

        Dim ouiMail As Object
        Dim strID As String
        Dim fAddToTicket As frmAddToTicket

        If aryArgs.Length < 5 Then
            Console.WriteLine("usage: TeamIssueTrackerExample.exe new|add SUBJECT SENDERNAME SENDERADDRESS BODYFILE [ATTACHMENT...]")
            Exit Sub
        End If

        ' The add-in's start: the Outlook session, then the client settings from the registry
        ' after they are refreshed from the team's settings list.
        subGetRootCurrent(Outlook.OlDefaultFolders.olFolderInbox)
        objClientSettings = New cGlobalSettings
        SyncTeamSettingsFromSharePointList()
        objClientSettings.ReadGeneralSettings()

        ouiMail = fncReceiveMail(aryArgs)

        If aryArgs(0) = "new" Then
            strID = fncNewTicket(ouiMail)
            Console.WriteLine("Ticket ID: " & strID)
            Console.WriteLine("Mail subject: " & ouiMail.Subject)
            Console.WriteLine("Mail folder: " & ouiMail.Parent.FolderPath)
        ElseIf aryArgs(0) = "add" Then
            fAddToTicket = New frmAddToTicket
            fAddToTicket.ShowDialog()
            strID = fAddToTicket.TicketID
            If strID <> "" Then
                ' The dialog leaves the list whose ticket was chosen in objSelectedConfigureList.
                ProcessEmailThreadInCaseItem(strID, ouiMail, EmailThreadEntries.Reply_Received)
                Console.WriteLine("Ticket " & strID & " body now begins: " & Left(GetIssueBodyFromSharepointItem(strID), 500))
            End If
        End If

        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Example.Main")
    End Sub

    ''' <summary>
    ''' A mail received in the Inbox: subject, sender name and address, the HTML body read from a
    ''' file, and the files to attach.
    ''' </summary>
    Private Function fncReceiveMail(ByVal aryArgs() As String) As Object

        Dim ouiMail As Object
        Dim intI As Integer

        ouiMail = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add(Outlook.OlItemType.olMailItem)
        ouiMail.Subject = aryArgs(1)
        ouiMail.SenderName = aryArgs(2)
        ouiMail.SenderEmailAddress = aryArgs(3)
        ouiMail.HTMLBody = IO.File.ReadAllText(aryArgs(4))
        ouiMail.ReceivedTime = Now
        For intI = 5 To aryArgs.Length - 1
            ouiMail.Attachments.Add(IO.Path.GetFullPath(aryArgs(intI)))
        Next
        ouiMail.Save()

        fncReceiveMail = ouiMail
    End Function

    ''' <summary>
    ''' Makes a ticket of the first configured list from the mail, with the values the add-in's
    ''' new-ticket form starts with: the caller from the mail and the default problem category,
    ''' type and status. Returns the ticket ID, "" when none was made.
    ''' </summary>
    Private Function fncNewTicket(ByVal ouiMail As Object) As String

        Dim objData As New cDataEmpty
        Dim objMapping As cMapping
        Dim objProperty As Object
        Dim strID As String

        objSelectedConfigureList = objClientSettings.objConfiguredListsMail.DicList.Values.First()

        strCallerName = ouiMail.SenderName
        strCallerEmail = ouiMail.SenderEmailAddress
        strProblemCategory = objClientSettings.strDefaultProblemCategory
        strProblemType = objClientSettings.strDefaultProblemType
        strProblemStatus = objClientSettings.strDefaultProblemStatus

        ' The mail's own fields that the list maps, then the form's values.
        For Each objMapping In objSelectedConfigureList.Mappings.dicList.Values
            objProperty = ouiMail.ItemProperties.Item(objMapping.OutlookField)
            If Not objProperty Is Nothing Then objData.dicList.Add(objMapping.OutlookField, CStr(objProperty.Value))
        Next
        objData.FromNewIssueForm()

        CopyAttachmentsToTicket(GetSafeObject(ouiMail), objData.dicAttachments)
        strID = objData.ToSharePoint()

        If strID <> "" Then
            SaveResponseFlagToOutlookItem(ouiMail, strID, True)
            If objClientSettings.intDisableNotificationToCallerIfNoTechnicianAssigned = 0 Or strAssignedToEmail <> "" Then
                SendEmailNotificationToCallerWhenTicketAlloted(strID, objData)
            End If
            If strAssignedToEmail <> "" Then SendEmailNotificationOnTicketAssignment(strID, objData)
            SendEmailNotificationToUsersOnNewTicket(strID, objData)
            subSendMessage(CInt(strNewItemToken & strID))
        End If

        fncNewTicket = strID
    End Function

End Module
