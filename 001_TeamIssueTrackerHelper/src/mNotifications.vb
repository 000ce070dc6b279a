' Sends Outlook e-mail notifications about tickets, built from per-kind message templates stored
' in the client settings. subLoadDefaultTemplates fills any blank body or subject template, taking
' bodies from embedded resources and subjects from the constants below. One of the four Send*
' entry points checks that its notification is switched on and has a body, then calls
' EmailNotificationManager. That routine looks up the template and subject, lets the data object
' fill placeholders, picks the recipient by kind, and sends or shows the mail. The module reads
' the shared objClientSettings and strAssignedToEmail.
Imports Microsoft.Office.Interop

Public Module mNotifications

    ''' <summary>
    ''' Equals the number of notification kinds handled by the Select Case blocks in this module.
    ''' </summary>
    Public Const PRO_NotificationCount As Integer = 4
    Public PRO_MESSAGETEMPLATE_DISPLAY() As String
    ''' <summary>
    ''' Used as the BillingInformation label for the users-on-new-ticket mail, alongside the literal
    ''' labels in GetSnippedNotificationString.
    ''' </summary>
    Public Const NOTIFY_USERS_ON_NEW_TICKET_HEADING As String = "New Ticket Availiability Sent to"
    ''' <summary>
    ''' Keys into the MessageTemplates store for the four body templates; each has a matching
    ''' _SUBJECT key and a _DEFAULT subject below.
    ''' </summary>
    Public Const NOTIFY_CALLER_ON_NEW_TICKET As String = "NotifyCallerOnNewTicket"
    Public Const NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT As String = "NotifyTechnicianOnTicketAssignment"
    Public Const NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED As String = "NotifyTechnicianOnReplyReceived"
    Public Const NOTIFY_USERS_ON_NEW_TICKET As String = "NotifyUsersOnNewTicket"

    Public Const NOTIFY_CALLER_ON_NEW_TICKET_SUBJECT As String = "NotifyCallerOnNewTicketSubject"
    Public Const NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT_SUBJECT As String = "NotifyTechnicianOnTicketAssignmentSubject"
    Public Const NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED_SUBJECT As String = "NotifyTechnicianOnReplyReceivedSubject"
    Public Const NOTIFY_USERS_ON_NEW_TICKET_SUBJECT As String = "NotifyUsersOnNewTicketSubject"

    ''' <summary>
    ''' Default subject texts; the bracketed and quoted TIT_ tokens are left for the data object's
    ''' ReplacePlaceHolderVariables to fill at send time.
    ''' </summary>
    Public Const NOTIFY_CALLER_ON_NEW_TICKET_SUBJECT_DEFAULT As String = "Notification: New Ticket [TIT_TICKET_ID] generated from 'TIT_SUBJECT'"
    Public Const NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT_SUBJECT_DEFAULT As String = "Notification: Ticket Assignment {TIT_TICKET_ID}"
    Public Const NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED_SUBJECT_DEFAULT As String = "Notification: Reply Received on Ticket {TIT_TICKET_ID}"
    Public Const NOTIFY_USERS_ON_NEW_TICKET_SUBJECT_DEFAULT As String = "Notification: New Ticket {TIT_TICKET_ID} generated from 'TIT_SUBJECT'"


    ''' <summary>
    ''' Each key is filled only when its trimmed value is blank, so templates the user already
    ''' saved, even whitespace-only ones, are treated as follows: whitespace-only is replaced,
    ''' anything else is kept. An error on one key jumps to the handler, so the keys after it stay
    ''' unfilled for this call.
    ''' </summary>
    Public Sub subLoadDefaultTemplates(ByRef MessageTemplates As cMessageTemplates)
        On Error GoTo ErrorHandler

        With MessageTemplates
            If Trim(.GetValue(NOTIFY_CALLER_ON_NEW_TICKET)) = "" Then .SetValue(NOTIFY_CALLER_ON_NEW_TICKET, ExtractResourceTextContent("NOTIFY_CALLER_ON_NEW_TICKET.TXT"))
            If Trim(.GetValue(NOTIFY_CALLER_ON_NEW_TICKET_SUBJECT)) = "" Then .SetValue(NOTIFY_CALLER_ON_NEW_TICKET_SUBJECT, NOTIFY_CALLER_ON_NEW_TICKET_SUBJECT_DEFAULT)

            If Trim(.GetValue(NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT)) = "" Then .SetValue(NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT, ExtractResourceTextContent("NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT.TXT"))
            If Trim(.GetValue(NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT_SUBJECT)) = "" Then .SetValue(NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT_SUBJECT, NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT_SUBJECT_DEFAULT)

            If Trim(.GetValue(NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED)) = "" Then .SetValue(NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED, ExtractResourceTextContent("NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED.TXT"))
            If Trim(.GetValue(NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED_SUBJECT)) = "" Then .SetValue(NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED_SUBJECT, NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED_SUBJECT_DEFAULT)

            If Trim(.GetValue(NOTIFY_USERS_ON_NEW_TICKET)) = "" Then .SetValue(NOTIFY_USERS_ON_NEW_TICKET, ExtractResourceTextContent("NOTIFY_USERS_ON_NEW_TICKET.TXT"))
            If Trim(.GetValue(NOTIFY_USERS_ON_NEW_TICKET_SUBJECT)) = "" Then .SetValue(NOTIFY_USERS_ON_NEW_TICKET_SUBJECT, NOTIFY_USERS_ON_NEW_TICKET_SUBJECT_DEFAULT)
        End With

        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.LoadDefaultTemplates")
    End Sub

    ''' <summary>
    ''' Maps a resource name, case-insensitively through UCase, to the matching text in
    ''' CommonResources. An unknown name returns an empty string. After an error the handler logs it
    ''' and the function returns Nothing, because the result is assigned only at the end.
    ''' </summary>
    Public Function ExtractResourceTextContent(ByVal strRescID As String) As String
        Dim strResult As String = ""
        On Error GoTo ErrorHandler

        Select Case UCase(strRescID)
            Case "NOTIFY_CALLER_ON_NEW_TICKET.TXT"
                strResult = My.Resources.CommonResources.NOTIFY_CALLER_ON_NEW_TICKET.ToString
            Case "NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT.TXT"
                strResult = My.Resources.CommonResources.NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT.ToString
            Case "NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED.TXT"
                strResult = My.Resources.CommonResources.NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED.ToString
            Case "NOTIFY_USERS_ON_NEW_TICKET.TXT"
                strResult = My.Resources.CommonResources.NOTIFY_USERS_ON_NEW_TICKET.ToString
        End Select

        ExtractResourceTextContent = strResult
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Global.ExtractResourceTextContent")
    End Function


    ''' <summary>
    ''' Returns the body template stored under the key for this notification kind, or an empty
    ''' string for a value no Case matches. Used only by EmailNotificationManager.
    ''' </summary>
    Private Function GetEmailTemplate(ByVal intNotificationName As enNotification) As String
        Dim strResult As String = ""
        On Error GoTo ErrorHandler

        Select Case intNotificationName
            Case enNotification.NotifyCallerOnNewTicket
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_CALLER_ON_NEW_TICKET)
            Case enNotification.NotifyTechnicianOnReplyReceived
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED)
            Case enNotification.NotifyTechnicianOnTicketAssignment
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT)
            Case enNotification.NotifyUsersOnNewTicket
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_USERS_ON_NEW_TICKET)
        End Select

        GetEmailTemplate = strResult
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.GetEmailTemplate")
    End Function


    ''' <summary>
    ''' Same mapping as GetEmailTemplate, but for the subject keys, so a kind's body and subject
    ''' always come from matching keys.
    ''' </summary>
    Private Function GetEmailNotificationSubject(ByVal intNotificationName As enNotification) As String
        Dim strResult As String = ""
        On Error GoTo ErrorHandler

        Select Case intNotificationName
            Case enNotification.NotifyCallerOnNewTicket
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_CALLER_ON_NEW_TICKET_SUBJECT)
            Case enNotification.NotifyTechnicianOnReplyReceived
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED_SUBJECT)
            Case enNotification.NotifyTechnicianOnTicketAssignment
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT_SUBJECT)
            Case enNotification.NotifyUsersOnNewTicket
                strResult = objClientSettings.MessageTemplates.GetValue(NOTIFY_USERS_ON_NEW_TICKET_SUBJECT)
        End Select

        GetEmailNotificationSubject = strResult
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.GetEmailNotificationSubject")
    End Function


    ''' <summary>
    ''' objData supplies the placeholder values and, for the caller notification, the recipient.
    ''' blnInstant False opens the mail for the user instead of sending it; every caller in this
    ''' module passes True.
    ''' </summary>
    Public Sub EmailNotificationManager(ByVal intNotificationName As enNotification, ByVal objData As Object, ByVal TicketID As String, Optional ByVal blnInstant As Boolean = True)
        On Error GoTo ErrorHandler

        ' objMessage has no type, so it is an Object and its members are resolved only at run
        ' time.
        Dim oEmailItem As Outlook.MailItem, objMessage
        Dim strTemplate As String
        Dim strSubject As String
        Dim strRecipientEmail As String = ""

        ' Both texts come from the stored templates, so a template removed after the caller's
        ' non-blank check yields an empty body here.
        strTemplate = GetEmailTemplate(intNotificationName)
        strSubject = GetEmailNotificationSubject(intNotificationName)

        ' objData is late-bound, so it must expose ReplacePlaceHolderVariables. For the caller
        ' notification it must also expose dicList with a "SenderEmailAddress" key. A missing
        ' member only shows up at run time and goes to ErrorHandler.
        strTemplate = objData.ReplacePlaceHolderVariables(strTemplate, TicketID)
        strSubject = objData.ReplacePlaceHolderVariables(strSubject, TicketID)

        ' Picks the recipient by notification type.
        If intNotificationName = enNotification.NotifyCallerOnNewTicket Then
            'send data from converted email in notifycaller on new ticket
            strRecipientEmail = objData.dicList.Item("SenderEmailAddress")
        ElseIf intNotificationName = enNotification.NotifyUsersOnNewTicket Then
            'notify users on new ticket
            strRecipientEmail = objClientSettings.strNotifyTheseUsersOnNewTicket
        Else
            'send data to technician email when reply received / send assignment email to technician
            strRecipientEmail = strAssignedToEmail
        End If

        ' A blank recipient, or Nothing from the lookup, which VB compares as equal to "", ends
        ' the call before any Outlook item is created.
        If strRecipientEmail = "" Then Exit Sub
        ' From here failures in creating or filling the Outlook item are skipped instead of
        ' reaching ErrorHandler, which is why the item is checked for Nothing next. The handler comes back
        ' only for the send block further down.
        On Error Resume Next

        ' Creates a new Outlook mail item through oua; under Resume Next a failure leaves
        ' oEmailItem as Nothing and skips the whole block below.
        oEmailItem = oua.CreateItem(Outlook.OlItemType.olMailItem)

        If oEmailItem IsNot Nothing Then
            With oEmailItem

                ' HTML body format is set only when OutlookVersion reports 10 or higher; HTMLBody
                ' is assigned either way.
                If OutlookVersion() >= 10 Then .BodyFormat = Outlook.OlBodyFormat.olFormatHTML

                'Now set the new body
                oEmailItem.HTMLBody = strTemplate

                'Sets the subject
                .Subject = strSubject


                ' Stores a per-kind label such as "Ticket Assignment Notification Sent to" in the
                ' item's BillingInformation field.
                .BillingInformation = GetSnippedNotificationString(intNotificationName)
                ' The recipient string is used as-is for the To line.
                .To = strRecipientEmail

                ' The item is saved before SentOnBehalfOfName is set below.
                .Save()
            End With

            ' The common account is used as sender only when the setting is nonzero and an account
            ' name is present.
            If objClientSettings.intUseCommonAccountOnMailReply <> 0 Then
                If objClientSettings.strCommonAccount <> "" Then oEmailItem.SentOnBehalfOfName = objClientSettings.strCommonAccount
            End If

            If blnInstant = False Then
                oEmailItem.Display()
            Else
                'Else send the outlook item
                If funcStartRedemption() Then
                    objMessage = fncCreateObject("AMTLib.AMTMailItem")
                    If objMessage IsNot Nothing Then
                        With objMessage
                            'Set the properties
                            .Item = oEmailItem
                            .AuthKey = "YOUR_AMT_AUTH_KEY"

                            ' A failed send clears the error and leaves the sub at once. In that
                            ' case neither DeliverNow nor the plain Outlook send runs, and the
                            ' saved item stays unsent. The Exit Sub also bypasses the clean-up at
                            ' ExitProc.
                            On Error Resume Next
                            .Send()
                            If Err.Number <> 0 Then
                                Err.Clear()
                                Exit Sub
                            End If
                            On Error GoTo ErrorHandler

                        End With
                        ' Runs only after the wrapper's Send returned without error, since a
                        ' failure left the sub above.
                        objRedemption.DeliverNow()
                    Else
                        oEmailItem.Send()
                    End If
                Else
                    oEmailItem.Send()
                End If
            End If
        End If
' Reached both on normal completion and through Resume ExitProc after an error, so the Outlook
' references are always dropped here.
ExitProc:
        ' Releasing both references here frees the COM objects whichever path led to ExitProc.
        objMessage = Nothing
        oEmailItem = Nothing
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.EmailNotificationManager")
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Sends the caller notification only when intNotifyCallerNewTicket is nonzero and a non-blank
    ''' body template exists. objData must expose dicList with a "SenderEmailAddress" key, since
    ''' that supplies the recipient.
    ''' </summary>
    Public Sub SendEmailNotificationToCallerWhenTicketAlloted(ByVal TicketID As String, ByVal objData As Object)
        On Error GoTo ErrorHandler

        If objClientSettings.intNotifyCallerNewTicket <> 0 Then

            If Trim(objClientSettings.MessageTemplates.GetValue(NOTIFY_CALLER_ON_NEW_TICKET)) <> "" Then
                EmailNotificationManager(enNotification.NotifyCallerOnNewTicket, objData, TicketID, True)
            End If
        End If
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.SendEmailNotificationToCallerWhenTicketAlloted")
    End Sub


    ''' <summary>
    ''' Same gate pattern for the assignment notice. The recipient is strAssignedToEmail, which this
    ''' module only reads, so it must be filled before calling.
    ''' </summary>
    Public Sub SendEmailNotificationOnTicketAssignment(ByVal TicketID As String, ByVal objData As Object)
        On Error GoTo ErrorHandler

        If objClientSettings.intNotifyTechnicianWhenAssigned <> 0 Then
            If Trim(objClientSettings.MessageTemplates.GetValue(NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT)) <> "" Then
                EmailNotificationManager(enNotification.NotifyTechnicianOnTicketAssignment, objData, TicketID, True)
            End If
        End If
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.SendEmailNotificationOnTicketAssignment")
    End Sub



    ''' <summary>
    ''' Takes no data object: it builds a cDataEmpty from the ticket ID and sends only when
    ''' FromSharePointTicket returns True. The recipient is strAssignedToEmail, as for the
    ''' assignment notice.
    ''' </summary>
    Public Sub SendEmailNotificationOnReplyReceived(ByVal TicketID As String)
        On Error GoTo ErrorHandler

        If objClientSettings.intNotifyTechnicianReplyReceived <> 0 Then
            If Trim(objClientSettings.MessageTemplates.GetValue(NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED)) <> "" Then
                Dim objDataEmpty As New cDataEmpty

                If objDataEmpty.FromSharePointTicket(TicketID) Then
                    EmailNotificationManager(enNotification.NotifyTechnicianOnReplyReceived, objDataEmpty, TicketID, True)
                End If
            End If
        End If
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.SendEmailNotificationOnReplyReceived")
    End Sub


    ''' <summary>
    ''' Gated by intNotifyTheseUsersOnNewTicket; the recipient string comes from
    ''' strNotifyTheseUsersOnNewTicket in the same settings object.
    ''' </summary>
    Public Sub SendEmailNotificationToUsersOnNewTicket(ByVal TicketID As String, ByVal objData As Object)
        On Error GoTo ErrorHandler

        If objClientSettings.intNotifyTheseUsersOnNewTicket <> 0 Then

            If Trim(objClientSettings.MessageTemplates.GetValue(NOTIFY_USERS_ON_NEW_TICKET)) <> "" Then
                EmailNotificationManager(enNotification.NotifyUsersOnNewTicket, objData, TicketID, True)
            End If
        End If
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.SendEmailNotificationToUsersOnNewTicket")
    End Sub

    ''' <summary>
    ''' Gives the label written into BillingInformation for each notification kind. Any other value
    ''' gives an empty string, which clears that field on the mail.
    ''' </summary>
    Public Function GetSnippedNotificationString(ByVal OutputOption As enNotification) As String
        On Error GoTo ErrorHandler

        Dim strResult As String
        Select Case OutputOption
            Case enNotification.NotifyCallerOnNewTicket
                strResult = "Ticket Allotment Notification Sent to"
            Case enNotification.NotifyTechnicianOnTicketAssignment
                strResult = "Ticket Assignment Notification Sent to"
            Case enNotification.NotifyTechnicianOnReplyReceived
                strResult = "Reply Received Notification Sent to"
            Case enNotification.NotifyUsersOnNewTicket
                strResult = NOTIFY_USERS_ON_NEW_TICKET_HEADING
            Case Else
                strResult = ""
        End Select
        GetSnippedNotificationString = strResult

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Notifications.GetSnippedNotificationString")
    End Function

End Module
