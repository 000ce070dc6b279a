Imports TeamIssueTrackerHelper
Imports TeamIssueTrackerClient

''' <summary>
''' The add-in's part joined as the example program joins it: a ticket from a mail, a reply
''' threaded into it, and the "Add to ticket" dialog.
''' </summary>
<Collection("SharePoint")>
Public Class TicketTests
    Private ReadOnly objFixture As SharePointFixture

    Public Sub New(objFixture As SharePointFixture)
        Me.objFixture = objFixture
    End Sub

    ' A settings site with the ticket list "Tickets" (prefix HD) and a ticket made from a mail as
    ' the example's "new" makes it. Returns the ticket ID.
    Private Function fncNewTicket(strSite As String, ouiMail As Object) As String
        Dim objData As New cDataEmpty
        Dim strID As String
        subUseSettingsSite(objFixture.strBaseURL, strSite)
        fncNewTicketList(objFixture.strBaseURL, strSite, "Tickets")
        strCallerName = ouiMail.SenderName
        strCallerEmail = ouiMail.SenderEmailAddress
        strProblemCategory = "Software"
        For Each objMapping As cMapping In objSelectedConfigureList.Mappings.dicList.Values
            Dim objProperty As Object = ouiMail.ItemProperties.Item(objMapping.OutlookField)
            If objProperty IsNot Nothing Then objData.dicList.Add(objMapping.OutlookField, CStr(objProperty.Value))
        Next
        objData.FromNewIssueForm()
        CopyAttachmentsToTicket(GetSafeObject(ouiMail), objData.dicAttachments)
        strID = objData.ToSharePoint()
        SaveResponseFlagToOutlookItem(ouiMail, strID, True)
        SendEmailNotificationToCallerWhenTicketAlloted(strID, objData)
        Return strID
    End Function

    Private Function fncAttachments(strID As String) As String
        Dim objSP As New cSharePointConnection
        AssignSharePointPathAndName(objSP)
        objSP.ConnectLists(False)
        Return CObj(objSP).objSOAPLists.GetAttachmentCollection("Tickets", strID).InnerText
    End Function

    ' Issue 10 "new": the list item has the mail's and the form's mapped fields and the mail's
    ' attachment; the mail carries the ticket and its prefix.
    <Fact>
    Public Sub NewTicketFromMailHasMappedFieldsAndAttachment()
        Using w As New DialogAnswerer
            Dim ouiMail = fncOutlookMail("Printer jams", "<html><body><p>It jams.</p></body></html>", "log.txt")
            Dim strID As String = fncNewTicket("/sites/ticket-new", ouiMail)

            Dim objRow As XmlNode = fncTicketRows()(0)
            Assert.Equal(strID, objRow.Attributes("ows_ID").Value)
            Assert.Equal("Printer jams", objRow.Attributes("ows_Title").Value)
            Assert.Equal("Carol Caller", objRow.Attributes("ows_Caller").Value)
            Assert.Equal("carol@example.com", objRow.Attributes("ows_Caller_x0020_Email").Value)
            Assert.Equal("Software", objRow.Attributes("ows_Category").Value)
            Assert.Contains("It jams.", objRow.Attributes("ows_Description").Value)
            Assert.Contains("/Attachments/" & strID & "/log.txt", fncAttachments(strID))
            Assert.Equal("Printer jams [HD-" & strID & "]", ouiMail.Subject)
            Assert.Equal(strID, GetFieldValueFromItem(ouiMail, PUBLISHED_ID, VariantType.String))
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 10 "add": the reply's new text under its header goes on top of the ticket body with the
    ' new attachment listed; the quoted mail is left out. Marked resolved, the ticket gets both the
    ' resolved flag and the date.
    <Fact>
    Public Sub ReplyThreadedIntoTicketGoesOnTop()
        Using w As New DialogAnswerer
            Dim strID As String = fncNewTicket("/sites/ticket-reply", fncOutlookMail("Printer jams", "<html><body><p>It jams.</p></body></html>"))
            Dim ouiReply = fncOutlookMail("RE: Printer jams", "<html><body><p>Fixed now.</p>" &
                "<div style='border:none;border-top:solid #B5C4DF 1.0pt;padding:3.0pt 0in 0in 0in'><p>From: Help Desk</p></div>" &
                "<p>Quoted question</p></body></html>", "after.txt")

            ProcessEmailThreadInCaseItem(strID, ouiReply, EmailThreadEntries.Reply_Received, "", False, True)

            Dim strBody As String = GetIssueBodyFromSharepointItem(strID)
            Assert.Matches("(?s)^<html>.*?<body>\s*<DIV align=left>.*Reply received from <b>Carol Caller</b>.*Fixed now\..*New Attachments:.*/Attachments/" & strID & "/after\.txt'>after\.txt</a>.*It jams\.", strBody)
            Assert.DoesNotContain("Quoted question", strBody)
            Assert.Contains("/after.txt", fncAttachments(strID))
            Assert.Equal("1", fncTicketRows()(0).Attributes("ows_Resolved")?.Value)
            Assert.NotEqual("", fncTicketRows()(0).Attributes("ows_Resolved_x0020_Date")?.Value & "")
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 14: a post, and a mail in rich text, are threaded into the ticket with their formatting.
    <Fact>
    Public Sub PostAndRichTextMailThreadedIntoTicket()
        Using w As New DialogAnswerer
            Dim strID As String = fncNewTicket("/sites/ticket-post", fncOutlookMail("Printer jams", "<html><body><p>It jams.</p></body></html>"))
            Dim ouiPost As Object = ounCurrNameSpace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox).Items.Add(Microsoft.Office.Interop.Outlook.OlItemType.olPostItem)
            ouiPost.Subject = "Printer jams"
            ouiPost.SenderName = "Carol Caller"
            ouiPost.HTMLBody = "<html><body><p><b>Posted</b> note.</p></body></html>"
            ouiPost.Save()
            Dim ouiRTF = fncOutlookMail("RE: Printer jams", "<html><body><p><i>Rich</i> reply.</p></body></html>")
            ouiRTF.BodyFormat = Microsoft.Office.Interop.Outlook.OlBodyFormat.olFormatRichText

            ProcessEmailThreadInCaseItem(strID, ouiPost, EmailThreadEntries.Reply_Received)
            ProcessEmailThreadInCaseItem(strID, ouiRTF, EmailThreadEntries.Reply_Received)

            Dim strBody As String = GetIssueBodyFromSharepointItem(strID)
            Assert.Contains("<b>Posted</b>", strBody)
            Assert.Contains("<i>Rich</i>", strBody)
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 10 dialog: it lists the tickets of the chosen configured list and returns the chosen
    ' ID; Confirm with no row chosen shows the error report and keeps the dialog open.
    <Fact>
    Public Sub AddToTicketDialogReturnsChosenTicket()
        Using w As New DialogAnswerer
            Dim strID As String = fncNewTicket("/sites/ticket-dialog", fncOutlookMail("Printer jams", "<html><body><p>It jams.</p></body></html>"))
            objSelectedConfigureList = Nothing
            Using fAddToTicket As New frmAddToTicket
                fAddToTicket.Show()
                Dim lvTickets As ListView = fAddToTicket.Controls.Find("lvTickets", True)(0)
                Dim cmdConfirm As Button = fAddToTicket.Controls.Find("cmdConfirm", True)(0)
                CType(fAddToTicket.Controls.Find("cboLists", True)(0), ComboBox).SelectedIndex = 0

                Assert.Equal(strID, lvTickets.Items(0).Text)
                Assert.Equal("Printer jams", lvTickets.Items(0).SubItems(1).Text)
                cmdConfirm.PerformClick()
                Assert.Single(w.ErrorReports())
                Assert.True(fAddToTicket.Visible)
                Assert.Equal("", fAddToTicket.TicketID)

                lvTickets.Items(0).Selected = True
                cmdConfirm.PerformClick()
                Assert.Equal(strID, fAddToTicket.TicketID)
                Assert.False(fAddToTicket.Visible)
                Assert.Equal("Tickets", objSelectedConfigureList.ListName)
            End Using
        End Using
    End Sub
End Class
