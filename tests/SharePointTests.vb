Imports TeamIssueTrackerHelper

''' <summary>
''' Tickets in a configured SharePoint list: create, update, read, delete, choice values.
''' </summary>
<Collection("SharePoint")>
Public Class SharePointTests
    Private ReadOnly objFixture As SharePointFixture

    Public Sub New(objFixture As SharePointFixture)
        Me.objFixture = objFixture
    End Sub

    Private Function fncPair(strName As String, strValue As String) As cNameValuePair
        fncPair = New cNameValuePair
        fncPair.FieldName = strName
        fncPair.FieldValue = strValue
    End Function

    ' Issue 4: a ticket is created with an attachment (which its URL serves back), its body is
    ' updated and read back, the ticket is read, and it is deleted; deleting it again succeeds.
    <Fact>
    Public Sub TicketCreatedWithAttachmentUpdatedReadAndDeleted()
        Using w As New DialogAnswerer
            subUseSettingsSite(objFixture.strBaseURL, "/sites/sp-ticket")
            fncNewTicketList(objFixture.strBaseURL, "/sites/sp-ticket", "Issues")
            Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "t1-printer.log")
            IO.File.WriteAllText(strFile, "paper jam at tray 2")
            Dim dicFields As New Dictionary(Of String, cNameValuePair)
            dicFields.Add("Title", fncPair("Title", "Printer jams"))
            dicFields.Add("Description", fncPair("Description", "<p>It jams</p>"))
            Dim dicFiles As New Dictionary(Of String, cNameValuePair)
            dicFiles.Add("t1-printer.log", fncPair("t1-printer.log", strFile))

            Dim strID As String = PerformSharePointOperation("New", dicFields, dicFiles)
            Assert.NotEqual("", strID)
            Assert.False(IO.File.Exists(strFile))
            Dim objConnection As Object = objSharePoint
            Dim objFiles As XmlNode = objConnection.objSOAPLists.GetAttachmentCollection(objSelectedConfigureList.ListName, strID)
            Assert.Equal("paper jam at tray 2", ExecuteUrl(objFiles.FirstChild.InnerText))

            Assert.Equal(strID, UpdateCaseBodyInSharePoint(strID, fncPair("Description", "<p>Reply on " & CASE_ID_CID & "</p>")))
            Assert.Equal("<p>Reply on " & strID & "</p>", GetIssueBodyFromSharepointItem(strID))
            Dim objData As New cDataEmpty
            Assert.True(objData.FromSharePointTicket(strID))
            Assert.Equal("Printer jams", objData.dicList("Subject"))

            Assert.True(DeleteItemFromSharePoint(strID))
            Assert.Empty(fncTicketRows())
            Assert.True(DeleteItemFromSharePoint(strID))
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 4: the statuses pushed reach the mapped status field of every configured list, open to
    ' values of the user's own when the team allows them; a value with markup characters arrives as
    ' typed.
    <Fact>
    Public Sub ChoiceValuesPushedReachEachListsField()
        Using w As New DialogAnswerer
            subUseSettingsSite(objFixture.strBaseURL, "/sites/sp-choices")
            fncNewTicketList(objFixture.strBaseURL, "/sites/sp-choices", "Issues", "IS")
            fncNewTicketList(objFixture.strBaseURL, "/sites/sp-choices", "Requests", "RQ")
            objTeamSettings.dicProblemStatuses.FromString("Open:R&D <review>:Closed")
            objTeamSettings.intAllowOwnProblemStatusValue = 1
            objTeamSettings.UpdateChoiceListsToSharePoint(cTeamSettings.CHOICE_UPDATE.ProblemStatus)

            For Each strList As String In {"Issues", "Requests"}
                Dim objSP As New cSharePointConnection
                objSP.ServerPath = objFixture.strBaseURL & "/sites/sp-choices"
                objSP.ConnectLists(False)
                Dim objStatus As XmlNode = objSP.GetListFields(strList, True)("Status")
                Assert.Equal({"Open", "R&D <review>", "Closed"}, objStatus.SelectNodes("*/*").Cast(Of XmlNode).Select(Function(n) n.InnerText))
                Assert.Equal("TRUE", objStatus.Attributes("FillInChoice").Value)
            Next
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 4: an Update of a ticket that is gone creates it anew and tells the caller the mode
    ' became New, while an Update of an existing one stays an Update; the other calls on a missing
    ' ticket read its result as not found.
    <Fact>
    Public Sub UpdateFallsBackToNewAndMissingTicketResults()
        Using w As New DialogAnswerer
            subUseSettingsSite(objFixture.strBaseURL, "/sites/sp-missing")
            fncNewTicketList(objFixture.strBaseURL, "/sites/sp-missing", "Issues")
            Dim dicFields As New Dictionary(Of String, cNameValuePair)
            dicFields.Add("Title", fncPair("Title", "Lost mail"))
            Dim dicNone As New Dictionary(Of String, cNameValuePair)

            Dim strMode As String = "Update"
            Dim strID As String = PerformSharePointOperation(strMode, dicFields, dicNone, "41")
            Assert.Equal("New", strMode)
            Assert.Equal("Lost mail", fncTicketRows()(0).Attributes("ows_Title").Value)
            strMode = "Update"
            Assert.Equal(strID, PerformSharePointOperation(strMode, dicFields, dicNone, strID))
            Assert.Equal("Update", strMode)
            Assert.Single(fncTicketRows())

            Assert.Equal("-1", PerformSharePointOperation("Delete", dicFields, dicNone, "41"))
            Assert.Equal("", UpdateCaseBodyInSharePoint("41", fncPair("Description", "<p>x</p>")))
            Assert.Equal("NIL", GetIssueBodyFromSharepointItem("41"))
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

End Class
