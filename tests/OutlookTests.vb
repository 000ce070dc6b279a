Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports TeamIssueTrackerHelper

''' <summary>
''' Issue 5: tagging and filing the mails of tickets in Outlook, their attachments and the
''' notifications, on the Outlook stand-in of this process.
''' </summary>
Public Class OutlookTests

    Private Const SITE As String = "http://sharepoint.example/sites/tags"

    ' Fresh client settings (the class defaults) and the ticket list strList selected.
    Private Sub subSelectList(strList As String, strPrefix As String, Optional blnNewSettings As Boolean = True)
        If blnNewSettings Then objClientSettings = New cGlobalSettings
        objSelectedConfigureList = New cConfiguredList
        objSelectedConfigureList.ListSiteURL = SITE
        objSelectedConfigureList.ListName = strList
        objSelectedConfigureList.PrefixCode = strPrefix
    End Sub

    ' Tagged twice for one ticket (new, then added to it again): ticket fields, one link block, the
    ' prefix once, the technician in a property and a view column, filed in Inbox\Tickets and not
    ' moved again from there.
    <Fact>
    Public Sub SaveResponseFlagTagsAndFilesMail()
        Using w As New DialogAnswerer
            subSelectList("Tickets", "HD")
            objClientSettings.intEmbedSharePointURLToOutlook = 1
            objClientSettings.intMoveProcessedEmailsTo = 1
            strAssignedTo = "Tom Tech"
            Dim ouiMail = fncOutlookMail("Toner empty", "<html><body><p>No toner.</p></body></html>")
            Dim oufInbox As Outlook.MAPIFolder = ouiMail.Parent

            Assert.True(SaveResponseFlagToOutlookItem(ouiMail, "5", True))
            Assert.True(SaveResponseFlagToOutlookItem(ouiMail, "5", False))
            strAssignedTo = ""

            Assert.Equal({SITE, "Tickets", "5"}, {GetFieldValueFromItem(ouiMail, PUBLISHED_SITE, VariantType.String), GetFieldValueFromItem(ouiMail, PUBLISHED_LIST, VariantType.String), GetFieldValueFromItem(ouiMail, PUBLISHED_ID, VariantType.String)})
            Dim strBlock As String = GetEmbeddedURLFormatValue(GetTicketURLToEmbedToMail("5", SITE, "Tickets"), "5", True)
            Assert.Single(Regex.Matches(ouiMail.HTMLBody, Regex.Escape(strBlock)))
            Assert.Contains("No toner.", ouiMail.HTMLBody)
            Assert.Equal("Toner empty [HD-5]", ouiMail.Subject)
            Assert.Equal(Outlook.OlFlagStatus.olFlagComplete, ouiMail.FlagStatus)
            Assert.Equal("Tom Tech", ouiMail.UserProperties.Find("Technician").Value)
            Assert.Contains(CONST_TECHNICIAN_FIELD_NAME_IN_VIEW, oufInbox.CurrentView.XML)
            Assert.Equal("Tickets", ouiMail.Parent.Name)
            Assert.Same(oufInbox, ouiMail.Parent.Parent)
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Added to another ticket, the link is swapped in place; relinked to the moved list, the URL
    ' follows; untagged, the link is gone and the text stays.
    <Fact>
    Public Sub LinkReplacedRelinkedAndRemoved()
        Using w As New DialogAnswerer
            subSelectList("Tickets", "HD")
            objClientSettings.intEmbedSharePointURLToOutlook = 1
            Dim ouiMail = fncOutlookMail("Toner empty", "<html><body><p>No toner.</p></body></html>")
            SaveResponseFlagToOutlookItem(ouiMail, "5", True)

            SaveResponseFlagToOutlookItem(ouiMail, "7", False)
            Assert.Equal(GetEmbeddedURLFormatValue(GetTicketURLToEmbedToMail("7", SITE, "Tickets"), "7", True) & vbCrLf & "<html><body><p>No toner.</p></body></html>", ouiMail.HTMLBody)

            subSelectList("Archive", "AR", False)
            Assert.True(UpdateResponseFlagToOutlookItem(ouiMail, "7"))
            Assert.Equal("Archive", GetFieldValueFromItem(ouiMail, PUBLISHED_LIST, VariantType.String))
            Assert.Contains(GetEmbeddedURLFormatValue(GetTicketURLToEmbedToMail("7", SITE, "Archive"), "7", True), ouiMail.HTMLBody)

            EmptySharePointURLFromOutlookItem(ouiMail)
            Assert.Equal(vbCrLf & "<html><body><p>No toner.</p></body></html>", ouiMail.HTMLBody)
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Regular files follow the attachments setting, files with a content ID the images setting.
    <Fact>
    Public Sub CopyAttachmentsByRetainSettingsAndContentID()
        Using w As New DialogAnswerer
            subSelectList("Tickets", "HD")
            Dim ouiMail = fncOutlookMail("Scan", "<html><body><img src='cid:logo@1'></body></html>", "report.pdf", "logo.png")
            ouiMail.Attachments(2).ContentID = "logo@1"
            For Each objCase In {({1, 0, "report.pdf", ""}), ({0, 1, "logo.png", "logo@1"})}
                Dim dicAttachments As New Dictionary(Of String, cNameValuePair)
                objClientSettings.intRetainAttachmentsInSharePoint = objCase(0)
                objClientSettings.intRetainImagesInSharePoint = objCase(1)
                CopyAttachmentsToTicket(GetSafeObject(ouiMail), dicAttachments)
                Assert.Equal({objCase(2)}, dicAttachments.Keys)
                Assert.Equal(objCase(2), File.ReadAllText(dicAttachments(objCase(2)).FieldValue))
                Assert.Equal(objCase(3), dicAttachments(objCase(2)).CID)
            Next
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' The caller, the users to notify and the technician each get their template filled in.
    <Fact>
    Public Sub NotificationSentFilledToItsRecipient()
        Using w As New DialogAnswerer
            subSelectList("Tickets", "HD")
            subGetRootCurrent(Outlook.OlDefaultFolders.olFolderInbox)
            objClientSettings.strNotifyTheseUsersOnNewTicket = "ann@example.com"
            strAssignedToEmail = "tom@example.com"
            Dim objData As New cDataEmpty
            objData.dicList.Add("SenderEmailAddress", "carol@example.com")
            objData.dicList.Add("Subject", "Toner empty")
            Dim oufSent As Outlook.MAPIFolder = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail)
            For Each objCase In {({enNotification.NotifyCallerOnNewTicket, "carol@example.com", "Notification: New Ticket [HD-5] generated from 'Toner empty'"}),
                                 ({enNotification.NotifyUsersOnNewTicket, "ann@example.com", "Notification: New Ticket {HD-5} generated from 'Toner empty'"}),
                                 ({enNotification.NotifyTechnicianOnTicketAssignment, "tom@example.com", "Notification: Ticket Assignment {HD-5}"})}
                EmailNotificationManager(objCase(0), objData, "5")
                Dim ouiSent = oufSent.Items(oufSent.Items.Count)
                Assert.Equal(objCase(1), ouiSent.To)
                Assert.Equal(objCase(2), ouiSent.Subject)
                Assert.Contains("HD-5", ouiSent.HTMLBody)
                Assert.DoesNotContain("TIT_", ouiSent.HTMLBody)
            Next
            strAssignedToEmail = ""
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

End Class
