Imports Microsoft.Office.Interop
Imports AxFPUSpreadADO
Imports TeamIssueTrackerHelper

''' <summary>
''' Mapping Outlook fields to the columns of a ticket list, and the values a mapped ticket carries.
''' </summary>
<Collection("SharePoint")>
Public Class MappingTests
    ''' <summary>
    ''' Injected by xUnit as the shared fixture of the SharePoint collection; every test here reads
    ''' only its strBaseURL, the server under which the test makes its own site.
    ''' </summary>
    Private ReadOnly objFixture As SharePointFixture

    Public Sub New(objFixture As SharePointFixture)
        Me.objFixture = objFixture
    End Sub

    ' Issue 8: the mapping dialog, loaded for a configured list as the admin opens it, shows the
    ' list's captions; its save refuses two Outlook fields on one Text column but takes them on a
    ' Note column, names a mandatory field left unmapped, refuses another list's prefix code in any
    ' case, and otherwise saves the mapping under the columns' internal names.
    <Fact>
    Public Sub MappingDialogRulesOnLoadedList()
        ' With no answers, any modal box opened during the test is closed unanswered, but its text
        ' is still kept, so the ErrorReports check at the end catches any error box.
        Using w As New DialogAnswerer
            Dim strSite As String = "/sites/map-dialog"
            subUseSettingsSite(objFixture.strBaseURL, strSite)
            ' The Issues list is there to own the prefix IS, which the save of the Requests
            ' mapping must refuse further down.
            fncNewTicketList(objFixture.strBaseURL, strSite, "Issues", "IS")
            Dim strKey As String = GetKeyName(fncNewTicketList(objFixture.strBaseURL, strSite, "Requests", "RQ").ListSiteURL, "Requests")
            subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
            LoadSupportFields()
            CommonConfiguredLists = objTeamSettings.objConfiguredListsMail
            Dim fMapping As New fCommonMappings
            fMapping.ConfigureListSetting = objTeamSettings.GetCommonConfigureListFromKey(strKey)
            fMapping.LoadForm()
            fMapping.Show()
            Dim objGrid As AxfpSpread = fMapping.Controls.Find("FPS", True)(0)
            Dim lblWarning As Control = fMapping.Controls.Find("lblWarning", True)(0)
            Dim cmdSave As Button = fMapping.Controls.Find("cmdSave", True)(0)
            ' Maps each field name in column 1 to its row, so the checks below do not depend on
            ' the grid's row order; if a name repeated, its last row would win.
            Dim dicRows As New Dictionary(Of String, Integer)
            For intRow As Integer = 1 To objGrid.DataRowCnt
                Dim objName As Object = Nothing
                objGrid.GetText(1, intRow, objName)
                dicRows(CStr(objName)) = intRow
            Next
            Dim objCaption As Object = Nothing
            ' Column 3 holds the SharePoint caption that a field is mapped to.
            objGrid.GetText(3, dicRows("SenderEmailAddress"), objCaption)
            Assert.Equal("Caller Email", objCaption)

            ' Each save below breaks exactly one rule and the next step repairs it before breaking
            ' the next, so each warning can only come from the rule under test.
            objGrid.SetText(3, dicRows("SenderCompanyName"), "Caller")
            cmdSave.PerformClick()
            Assert.Contains("cannot be mapped to the same SharePoint field", lblWarning.Text)
            objGrid.SetText(3, dicRows("SenderCompanyName"), "Description")
            objGrid.SetText(3, dicRows("DueDate"), "")
            cmdSave.PerformClick()
            Assert.Equal("Due Date field is mandatory for mapping.", lblWarning.Text)
            objGrid.SetText(3, dicRows("DueDate"), "Due Date")
            ' Lower case "is" checks that the prefix clash with IS ignores case.
            fMapping.Controls.Find("txtPrefix", True)(0).Text = "is"
            cmdSave.PerformClick()
            Assert.Contains("'is' has already been defined", lblWarning.Text)
            ' Its own prefix RQ breaks no rule, so this save is the one that writes the mapping.
            fMapping.Controls.Find("txtPrefix", True)(0).Text = "RQ"
            cmdSave.PerformClick()

            ' A fresh cTeamSettings reads the stored settings, so the checks see what was saved
            ' and not the objects the dialog edited in memory.
            Dim objFresh As New cTeamSettings
            objFresh.ReadSettingsData()
            With objFresh.GetCommonConfigureListFromKey(strKey).Mappings
                Assert.Equal("Description", .GetSharePointField("SenderCompanyName"))
                ' The caption "Caller Email" is stored as the column's internal name, with the
                ' space written as _x0020_.
                Assert.Equal("Caller_x0020_Email", .GetSharePointField("SenderEmailAddress"))
            End With
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 14: another list picked in the dialog of a configured list is saved as an entry of its
    ' own, and the configured list keeps its entry.
    <Fact>
    Public Sub OtherListPickedLeavesTheShownListsEntry()
        ' The box showing "Lists of the site" gets Archive picked in its list; once a list is
        ' answered the reply becomes "OK", so its OK button is pressed.
        Using w As New DialogAnswerer("Lists of the site=Archive")
            Dim strSite As String = "/sites/map-other"
            subUseSettingsSite(objFixture.strBaseURL, strSite)
            Dim strArchiveKey As String = GetKeyName(fncNewTicketList(objFixture.strBaseURL, strSite, "Archive").ListSiteURL, "Archive")
            ' Removing Archive's entry makes it an unconfigured list, so the save must create a
            ' new entry for it.
            objTeamSettings.objConfiguredListsMail.DicList.Remove(strArchiveKey)
            Dim strKey As String = GetKeyName(fncNewTicketList(objFixture.strBaseURL, strSite, "Issues", "IS").ListSiteURL, "Issues")
            subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
            LoadSupportFields()
            CommonConfiguredLists = objTeamSettings.objConfiguredListsMail
            Dim fMapping As New fCommonMappings
            fCommonMappingDialog = fMapping
            fMapping.ConfigureListSetting = objTeamSettings.GetCommonConfigureListFromKey(strKey)
            fMapping.LoadForm()
            fMapping.Show()
            Assert.True(fMapping.SelectSiteList())
            Dim objGrid As AxfpSpread = fMapping.Controls.Find("FPS", True)(0)
            ' Each row whose field name matches column 0 of arrTicketColumns gets the caption from
            ' column 1 of that row, mapping every listed field before the save.
            For intRow As Integer = 1 To objGrid.DataRowCnt
                Dim objName As Object = Nothing
                objGrid.GetText(1, intRow, objName)
                For intI As Integer = 0 To arrTicketColumns.GetUpperBound(0)
                    If arrTicketColumns(intI, 0) = CStr(objName) Then objGrid.SetText(3, intRow, arrTicketColumns(intI, 1))
                Next
            Next
            fMapping.Controls.Find("txtPrefix", True)(0).Text = "AR"
            CType(fMapping.Controls.Find("cmdSave", True)(0), Button).PerformClick()

            Dim objFresh As New cTeamSettings
            objFresh.ReadSettingsData()
            ' The configured Issues entry must keep both its prefix and its mapping after another
            ' list was saved from its dialog.
            Assert.Equal({"IS", "Caller_x0020_Email"}, {objFresh.GetCommonConfigureListFromKey(strKey).PrefixCode, objFresh.GetCommonConfigureListFromKey(strKey).Mappings.GetSharePointField("SenderEmailAddress")})
            Assert.Equal("AR", objFresh.GetCommonConfigureListFromKey(strArchiveKey).PrefixCode)
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 8: a ticket filled from the new-issue form carries the caller's e-mail address into
    ' its mapped column and into the notification text.
    <Fact>
    Public Sub NewIssueFormCarriesCallerAddress()
        Using w As New DialogAnswerer
            subUseSettingsSite(objFixture.strBaseURL, "/sites/map-newissue")
            fncNewTicketList(objFixture.strBaseURL, "/sites/map-newissue", "Issues", "NI")
            ' These caller globals are the values the ticket row and the filled text below are
            ' expected to carry.
            strCallerName = "Carl Caller"
            strCallerEmail = "carl@example.com"
            Dim objData As New cDataEmpty
            objData.dicList.Add("Subject", "VPN down")
            objData.FromNewIssueForm()
            Dim strID As String = objData.ToSharePoint()

            ' The first ticket row's attribute carries the column's internal name behind the
            ' "ows_" prefix.
            Assert.Equal("carl@example.com", fncTicketRows()(0).Attributes("ows_Caller_x0020_Email").Value)
            Assert.Equal("NI-" & strID & " Carl Caller <carl@example.com>", objData.ReplacePlaceHolderVariables("TIT_TICKET_ID TIT_CALLER_NAME <TIT_CALLER_EMAIL>", strID))
            ' Added after the ticket was written, these values show that the placeholders are
            ' filled from dicList as it stands when ReplacePlaceHolderVariables is called.
            objData.dicList.Add("Resolved", "Yes")
            objData.dicList.Add("ResolvedDate", "12/15/2026")
            Assert.Equal("Yes on 12/15/2026", objData.ReplacePlaceHolderVariables("TIT_RESOLVED on TIT_RESOLVED_DATE", strID))
            ' Checked last, so an error box raised by any step above fails the test.
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

End Class
