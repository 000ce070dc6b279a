''' <summary>
''' Edits the team's advanced options, held in the shared
''' TeamIssueTrackerHelper.mVariables.objTeamSettings object, through checkboxes, radio groups,
''' color pickers and text boxes. On load, GetSettings copies the stored values into the controls
''' and then runs the enable/disable handlers so that dependent controls match what was loaded. OK
''' runs SaveSettings, which copies the controls back and calls SaveOtherSettingsToSharePointItem
''' before the form closes. Cancel closes without writing to the shared object. The numbered line
''' labels inside the methods let each error handler pass Erl, the label of the failing line, to
''' modErrorHandling.subGlobalErrorHandler.
''' </summary>
Public Class frmSettings

    ''' <summary>
    ''' Integer fields are assigned to Checked through implicit conversion, so 0 gives False and any
    ''' nonzero value gives True. Each radio group treats 0 as its first option and any other value
    ''' as its last. For example, intProblemDropDownAutoUpdateChoiceFields of 1 selects the prompt
    ''' option, while 2 or 7 selects do-nothing. Colors are stored as HTML color strings and parsed
    ''' by ColorTranslator.FromHtml. The handler calls at the end are needed because setting Checked
    ''' to the value it already holds raises no CheckedChanged, so the enabled states would
    ''' otherwise stay as designed.
    ''' </summary>
    Private Sub GetSettings()

1:      On Error GoTo ErrorHandler

2:      Me.Text = "Team Settings : Advanced Team Options"

3:      With TeamIssueTrackerHelper.mVariables.objTeamSettings

4:          chkAllowUntag.Checked = .intAllowUntag
5:          chkAllowPreFillOnTicketFromMail.Checked = .intAllowPreFillOnTicketFromMail
6:          chkAllowMarkResolved.Checked = .intAllowMarkResolved
7:          chkAllowOwnProblemCategoryTypeValue.Checked = .intAllowOwnProblemCategoryTypeValue
8:          chkAllowOwnProblemStatusValue.Checked = .intAllowOwnProblemStatusValue

9:          If .intSharePointDataTypeForTechnician = 0 Then
10:             optTechnicianPerson.Checked = True
11:         Else
12:             optTechnicianText.Checked = True
13:         End If

14:         If .intSharePointDataTypeForCaller = 0 Then
15:             optCallerPerson.Checked = True
16:         Else
17:             optCallerText.Checked = True
18:         End If

19:         If .intOpenTicketInMode = 0 Then
20:             optReadMode.Checked = True
21:         Else
22:             optEditMode.Checked = True
23:         End If

24:         If .intProblemDropDownAutoUpdateChoiceFields = 0 Then
25:             optProblemDropDownAutoUpdateChoiceFields.Checked = True
26:         ElseIf .intProblemDropDownAutoUpdateChoiceFields = 1 Then
27:             optProblemDropDownPromptMeForConfirmation.Checked = True
28:         Else
29:             optProblemDropDownDoNothing.Checked = True
30:         End If

31:         If .intCustomDropDownAutoUpdateChoiceFields = 0 Then
32:             optCustomDropDownAutoUpdateChoiceFields.Checked = True
33:         ElseIf .intCustomDropDownAutoUpdateChoiceFields = 1 Then
34:             optCustomDropDownPromptMeForConfirmation.Checked = True
35:         Else
36:             optCustomDropDownDoNothing.Checked = True
37:         End If

38:         cboColorThreadFont.SelectedColor = System.Drawing.ColorTranslator.FromHtml(.strThreadColorFont)
39:         cboColorThreadBG.SelectedColor = System.Drawing.ColorTranslator.FromHtml(.strThreadColorBG)

40:         chkEmbedCaseURL.Checked = .intEmbedSharePointURLToOutlook
41:         chkAutoSyncSettingsAtStartup.Checked = .intAutoSyncSettingsAtOutlookStartup
42:         chkRemoveTickerURLFromOutgoingMail.Checked = .intRemoveTickerURLFromOutgoingMail
43:         chkAddTechnicianFieldToOutlookView.Checked = .intAddTechnicianFieldToOutlookView

44:         chkTrackIncomingMails.Checked = .intTrackIncomingMails
45:         chkTrackOutgoingMails.Checked = .intTrackOutgoingMails

46:         chkAccountOutgoingMails.Checked = .intAccountOutgoingMails
47:         txtCommonAccount.Text = .strCommonAccount
48:         chkUseCommonAccountOnMailReply.Checked = .intUseCommonAccountOnMailReply

49:         chkUploadAttachments.Checked = .intRetainAttachmentsInSharePoint
50:         chkRemoveAttachmentsFromOutlookItem.Checked = .intRemoveAttachmentsFromOutlook
51:         ckhUploadEmails.Checked = .intUploadOutlookItemAsMSG
52:         chkRetainEmbeddedImages.Checked = .intRetainImagesInSharePoint

53:         chkNotifyCallerNewTicket.Checked = .intNotifyCallerNewTicket
54:         chkDisableNotificationToCallerIfNoTechnicianAssigned.Checked = .intDisableNotificationToCallerIfNoTechnicianAssigned
55:         chkNotifyTechnicianWhenAssigned.Checked = .intNotifyTechnicianWhenAssigned
56:         chkNotifyTechnicianReplyReceived.Checked = .intNotifyTechnicianReplyReceived
57:         chkNotifyUsersOnNewTicket.Checked = .intNotifyTheseUsersOnNewTicket
58:         txtNotifyTheseUsersOnNewTicket.Text = .strNotifyTheseUsersOnNewTicket

59:     End With

60:     Call chkAccountOutgoingMails_CheckedChanged(Nothing, Nothing)
61:     Call chkNotifyCallerNewTicket_CheckedChanged(Nothing, Nothing)
62:     Call chkNotifyUsersOnNewTicket_CheckedChanged(Nothing, Nothing)
63:     Call chkUploadAttachments_Action()

64:     Exit Sub

' Reached on any runtime error while loading. Controls after the failing line keep their designer
' values, and Erl reports that line's label, for example 38 for a failure on the thread font
' color.
ErrorHandler:
65:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Settings.GetSettings")

    End Sub
    ''' <summary>
    ''' Checked values convert to Integer as -1 for True and 0 for False. A box loaded from 1 and
    ''' left checked is therefore written back as -1, which GetSettings reads as checked again.
    ''' Radio groups are written as 0/1 or 0/1/2, with the last value used whenever no earlier
    ''' option in the group is checked. Controls disabled by the handlers below are still read and
    ''' saved, so their previous values persist. All fields are assigned before
    ''' SaveOtherSettingsToSharePointItem runs on the same object.
    ''' </summary>
    Private Sub SaveSettings()

1:      On Error GoTo ErrorHandler

2:      With TeamIssueTrackerHelper.mVariables.objTeamSettings

3:          .intAllowUntag = chkAllowUntag.Checked
4:          .intAllowPreFillOnTicketFromMail = chkAllowPreFillOnTicketFromMail.Checked
5:          .intAllowMarkResolved = chkAllowMarkResolved.Checked
6:          .intAllowOwnProblemCategoryTypeValue = chkAllowOwnProblemCategoryTypeValue.Checked
7:          .intAllowOwnProblemStatusValue = chkAllowOwnProblemStatusValue.Checked

8:          If optTechnicianPerson.Checked = True Then
9:              .intSharePointDataTypeForTechnician = 0
10:         Else
11:             .intSharePointDataTypeForTechnician = 1
12:         End If

13:         If optCallerPerson.Checked = True Then
14:             .intSharePointDataTypeForCaller = 0
15:         Else
16:             .intSharePointDataTypeForCaller = 1
17:         End If

18:         If optReadMode.Checked = True Then
19:             .intOpenTicketInMode = 0
20:         Else
21:             .intOpenTicketInMode = 1
22:         End If

23:         If optProblemDropDownAutoUpdateChoiceFields.Checked = True Then
24:             .intProblemDropDownAutoUpdateChoiceFields = 0
25:         ElseIf optProblemDropDownPromptMeForConfirmation.Checked = True Then
26:             .intProblemDropDownAutoUpdateChoiceFields = 1
27:         Else
28:             .intProblemDropDownAutoUpdateChoiceFields = 2
29:         End If

30:         If optCustomDropDownAutoUpdateChoiceFields.Checked = True Then
31:             .intCustomDropDownAutoUpdateChoiceFields = 0
32:         ElseIf optCustomDropDownPromptMeForConfirmation.Checked = True Then
33:             .intCustomDropDownAutoUpdateChoiceFields = 1
34:         Else
35:             .intCustomDropDownAutoUpdateChoiceFields = 2
36:         End If

37:         .strThreadColorFont = System.Drawing.ColorTranslator.ToHtml(cboColorThreadFont.SelectedColor)
38:         .strThreadColorBG = System.Drawing.ColorTranslator.ToHtml(cboColorThreadBG.SelectedColor)
39:         .intEmbedSharePointURLToOutlook = chkEmbedCaseURL.Checked
40:         .intAutoSyncSettingsAtOutlookStartup = chkAutoSyncSettingsAtStartup.Checked
41:         .intRemoveTickerURLFromOutgoingMail = chkRemoveTickerURLFromOutgoingMail.Checked
42:         .intAddTechnicianFieldToOutlookView = chkAddTechnicianFieldToOutlookView.Checked

43:         .intTrackIncomingMails = chkTrackIncomingMails.Checked
44:         .intTrackOutgoingMails = chkTrackOutgoingMails.Checked

45:         .intAccountOutgoingMails = chkAccountOutgoingMails.Checked
46:         .strCommonAccount = txtCommonAccount.Text
47:         .intUseCommonAccountOnMailReply = chkUseCommonAccountOnMailReply.Checked

48:         .intRetainAttachmentsInSharePoint = chkUploadAttachments.Checked
49:         .intRemoveAttachmentsFromOutlook = chkRemoveAttachmentsFromOutlookItem.Checked
50:         .intUploadOutlookItemAsMSG = ckhUploadEmails.Checked
51:         .intRetainImagesInSharePoint = chkRetainEmbeddedImages.Checked

52:         .intNotifyCallerNewTicket = chkNotifyCallerNewTicket.Checked
53:         .intDisableNotificationToCallerIfNoTechnicianAssigned = chkDisableNotificationToCallerIfNoTechnicianAssigned.Checked
54:         .intNotifyTechnicianWhenAssigned = chkNotifyTechnicianWhenAssigned.Checked
55:         .intNotifyTechnicianReplyReceived = chkNotifyTechnicianReplyReceived.Checked
56:         .intNotifyTheseUsersOnNewTicket = chkNotifyUsersOnNewTicket.Checked
57:         .strNotifyTheseUsersOnNewTicket = txtNotifyTheseUsersOnNewTicket.Text

58:         Call .SaveOtherSettingsToSharePointItem()

59:         Me.Hide()

60:     End With

61:     Exit Sub

' On error the form is not hidden here and the SharePoint save call may not have run, but fields
' assigned before the failing label remain changed on the shared settings object.
ErrorHandler:
62:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Settings.SaveSettings")
    End Sub

    ''' <summary>
    ''' Fills the controls from the shared object's current values before the form is first shown.
    ''' </summary>
    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call GetSettings()
    End Sub

    ''' <summary>
    ''' Close runs even when SaveSettings hit an error, because that error is handled inside
    ''' SaveSettings and does not propagate here.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Call SaveSettings()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Discards any edits, since GetSettings only reads the shared object and nothing is written
    ''' back on this path.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Delegates to the shared action so that start-up and user clicks follow the same rule.
    ''' </summary>
    Private Sub chkUploadAttachments_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUploadAttachments.CheckedChanged
        Call chkUploadAttachments_Action()
    End Sub
    ''' <summary>
    ''' Called both from the CheckedChanged handler and directly from GetSettings. A disabled
    ''' remove-attachments box keeps its check mark, and SaveSettings still stores that value.
    ''' </summary>
    Private Sub chkUploadAttachments_Action()
        If chkUploadAttachments.Checked = True Then
            chkRemoveAttachmentsFromOutlookItem.Enabled = True
        Else
            chkRemoveAttachmentsFromOutlookItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Gets a result from GetUsersFromGAL(True), held here as a single cContact, and writes its
    ''' FullName into the common account box. When Nothing comes back, the box keeps its previous
    ''' text.
    ''' </summary>
    Private Sub cmdChooseCommonAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChooseCommonAccount.Click

1:      On Error GoTo ErrorHandler

2:      Dim objUser As TeamIssueTrackerHelper.cContact
3:      objUser = TeamIssueTrackerHelper.mPickContactsFromGAL.GetUsersFromGAL(True)
4:      If (Not objUser Is Nothing) Then
5:          With objUser
6:              txtCommonAccount.Text = .FullName
7:          End With
8:      End If
9:      objUser = Nothing

10:     Exit Sub

' Erl reports which label failed, for example 3 if the address list call raised the error.
ErrorHandler:
11:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "NewIssueForm.cmdChooseCaller_Click")
    End Sub

    ''' <summary>
    ''' Turns the common account box, its picker button, the reply option and the permission label
    ''' on or off together. GetSettings calls this with Nothing for both arguments, which works
    ''' because neither argument is read.
    ''' </summary>
    Private Sub chkAccountOutgoingMails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAccountOutgoingMails.CheckedChanged
1:      On Error GoTo ErrorHandler

2:      txtCommonAccount.Enabled = chkAccountOutgoingMails.Checked
3:      cmdChooseCommonAccount.Enabled = chkAccountOutgoingMails.Checked
4:      chkUseCommonAccountOnMailReply.Enabled = chkAccountOutgoingMails.Checked
5:      lblBehalfPermission.Enabled = chkAccountOutgoingMails.Checked

6:      Exit Sub

' Only the four Enabled assignments can fail here, so Erl will be one of labels 2 through 5.
ErrorHandler:
7:      Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "NewIssueForm.chkAccountOutgoingMails_CheckedChanged")
    End Sub

    ''' <summary>
    ''' Has no error handler of its own. GetSettings calls it with Nothing arguments to set the
    ''' starting state. The user list text is saved even while it is disabled.
    ''' </summary>
    Private Sub chkNotifyUsersOnNewTicket_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNotifyUsersOnNewTicket.CheckedChanged
        txtNotifyTheseUsersOnNewTicket.Enabled = chkNotifyUsersOnNewTicket.Checked
        cmdChooseUsersToNotifyOnNewTicket.Enabled = chkNotifyUsersOnNewTicket.Checked
    End Sub

    ''' <summary>
    ''' Gets a result from GetUsersFromGAL(False), held as a cContacts collection, and appends its
    ''' Emails() to the list. Existing text A plus picked B gives A;B, while an empty box receives B
    ''' alone so the list does not start with a semicolon. Repeated picks are not checked for
    ''' duplicates.
    ''' </summary>
    Private Sub cmdChooseUsersToNotifyOnNewTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChooseUsersToNotifyOnNewTicket.Click

1:      On Error GoTo ErrorHandler

2:      Dim objUsers As TeamIssueTrackerHelper.cContacts
3:      objUsers = TeamIssueTrackerHelper.mPickContactsFromGAL.GetUsersFromGAL(False)

4:      If (Not objUsers Is Nothing) Then
5:          If txtNotifyTheseUsersOnNewTicket.Text = "" Then
6:              txtNotifyTheseUsersOnNewTicket.Text = objUsers.Emails()
7:          Else
8:              txtNotifyTheseUsersOnNewTicket.Text = txtNotifyTheseUsersOnNewTicket.Text & ";" & objUsers.Emails()
9:          End If
10:     End If

11:     objUsers = Nothing

12:     Exit Sub

' Erl distinguishes a failed pick (label 3) from a failure while building the list text (labels 6
' or 8).
ErrorHandler:
13:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "NewIssueForm.cmdChooseTechnicians_Click")

    End Sub

    ''' <summary>
    ''' Makes the no-technician exception editable only while caller notification is on. GetSettings
    ''' calls this at load, and the exception's check state is saved either way.
    ''' </summary>
    Private Sub chkNotifyCallerNewTicket_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNotifyCallerNewTicket.CheckedChanged
        chkDisableNotificationToCallerIfNoTechnicianAssigned.Enabled = chkNotifyCallerNewTicket.Checked
    End Sub
End Class
