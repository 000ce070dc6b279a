Imports System.Reflection
Imports AxFPUSpreadADO
Imports TeamIssueTrackerAdmin
Imports TeamIssueTrackerHelper

''' <summary>
''' Issue 9: the admin's screens, each opened and driven in this process as modMain opens it, on a
''' settings site of the SharePoint stand-in.
''' </summary>
<Collection("SharePoint")>
Public Class AdminTests
    Private ReadOnly objFixture As SharePointFixture

    Public Sub New(objFixture As SharePointFixture)
        Me.objFixture = objFixture
    End Sub

    ' A team on its own site with the ticket list "Issues" configured, read as modMain reads it.
    Private Function fncTeam(strSite As String) As String
        subUseSettingsSite(objFixture.strBaseURL, "/sites/" & strSite)
        fncNewTicketList(objFixture.strBaseURL, "/sites/" & strSite, "Issues")
        subGetRootCurrent(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)
        objTeamSettings = New cTeamSettings
        Assert.True(objTeamSettings.ReadSettingsData())
        Return objFixture.strBaseURL & "/sites/" & strSite
    End Function

    ' The team settings as a fresh read of the settings item gives them.
    Private Function fncStored() As cTeamSettings
        fncStored = New cTeamSettings
        fncStored.ReadSettingsData()
    End Function

    Private Function fncSP(strURL As String, Optional strList As String = "") As cSharePointConnection
        fncSP = New cSharePointConnection With {.ServerPath = strURL, .ListName = strList}
        fncSP.ConnectLists(False)
    End Function

    ' The values offered by a Choice column, joined by ",".
    Private Function fncChoices(strURL As String, strList As String, strField As String) As String
        Return String.Join(",", fncSP(strURL).GetListFields(strList, True)(strField).SelectNodes("*/*").Cast(Of XmlNode).Select(Function(n) n.InnerText))
    End Function

    Private Function fncShow(Of T As {Form, New})() As T
        fncShow = New T
        fncShow.Show()
    End Function

    Private Function fncControl(objForm As Control, strName As String) As Object
        Return objForm.Controls.Find(strName, True)(0)
    End Function

    Private Sub subToolClick(objForm As Form, strItem As String)
        CType(fncControl(objForm, "tb"), ToolStrip).Items(strItem).PerformClick()
    End Sub

    ' A0: the site browsed to is saved: the settings list and its item are made there, the site is
    ' stored in the registry and the team settings are cached from it. A site whose list can't be
    ' set up is refused at each Save, and the stored site stays.
    <Fact>
    Public Sub DataSourceBrowsedAndSaved()
        Dim strURL As String = objFixture.strBaseURL & "/sites/adm-source"
        objMySettings = New cMySettings
        objTeamSettings = New cTeamSettings
        WriteSettingToRegistry("", "intAllowUntag", "5")
        modMain.iAdminSections = modMain.eAdminSections.SharePointSettingsList
        Using a As New DialogAnswerer("SharePoint site URL=" & strURL & "/")
            Dim f As frmManagerSettings = fncShow(Of frmManagerSettings)()
            fncControl(f.objControl, "cmdBrowse").PerformClick()
            subToolClick(f, "cmdSave")
            Assert.True(f.IsSaved)
            Assert.Equal(strURL, ReadSettingFromRegistry("", "SharePointSettingsSiteURL"))
            Assert.Equal("-1", ReadSettingFromRegistry("", "intAllowUntag"))
            Assert.True(fncSP(strURL, TTS_SETTINGS_LIST).SettingsListExists())
            Assert.Empty(a.ErrorReports())

            Dim strGone As String = "http://127.0.0.1:" & SharePointFixture.fncFreePort() & "/sites/gone"
            f = fncShow(Of frmManagerSettings)()
            f.objControl.GetType().GetField("SettingsURL", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f.objControl, strGone)
            subToolClick(f, "cmdSave")
            subToolClick(f, "cmdSave")
            Assert.False(f.IsSaved)
            Assert.Equal(strURL, ReadSettingFromRegistry("", "SharePointSettingsSiteURL"))
        End Using
    End Sub

    ' A1: the options shown are the stored ones; OK saves the changed ones, the address-book pick
    ' among them, to the settings item and the registry.
    <Fact>
    Public Sub AdvancedOptionsSaved()
        Dim strBook As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(strBook, "Ann Admin <ann@example.com>" & vbLf & "Tom Tech <tom@example.com>")
        Environment.SetEnvironmentVariable("OUTLOOK_ADDRESS_BOOK", strBook)
        Using a As New DialogAnswerer("Select Names=Tom Tech")
            fncTeam("adm-options")
            Dim f As frmSettings = fncShow(Of frmSettings)()
            Assert.True(fncControl(f, "chkAllowUntag").Checked)
            fncControl(f, "chkAllowUntag").Checked = False
            fncControl(f, "cboColorThreadBG").SelectedColor = Color.Wheat
            fncControl(f, "chkNotifyUsersOnNewTicket").Checked = True
            fncControl(f, "TabPage4").Parent.SelectedTab = fncControl(f, "TabPage4")
            fncControl(f, "cmdChooseUsersToNotifyOnNewTicket").PerformClick()
            fncControl(f, "cmdOK").PerformClick()
            With fncStored()
                Assert.Equal({0, -1}, {.intAllowUntag, .intNotifyTheseUsersOnNewTicket})
                Assert.Equal({"Wheat", "tom@example.com"}, {.strThreadColorBG, .strNotifyTheseUsersOnNewTicket})
            End With
            Assert.Equal("0", ReadSettingFromRegistry("", "intAllowUntag"))
            Assert.Empty(a.ErrorReports())
        End Using
    End Sub

    ' A4: categories and types from the grids are saved and pushed to the configured list.
    <Fact>
    Public Sub ProblemCategoriesAndTypesSavedAndPushed()
        Using a As New DialogAnswerer
            Dim strURL As String = fncTeam("adm-problems")
            Dim f As frmListManager = fncShow(Of frmListManager)()
            Dim fpsCategories As AxfpSpread = fncControl(f, "fpsCategories")
            Dim fpsTypes As AxfpSpread = fncControl(f, "fpsTypes")
            fpsCategories.SetText(1, 1, "Hardware")
            fpsCategories.SetText(1, 2, "Software")
            fpsTypes.SetText(1, 1, "Printer")
            fpsTypes.SetText(2, 1, "Hardware")
            subToolClick(f, "cmdSave")
            With fncStored()
                Assert.Equal({"Hardware:Software", "Printer;Hardware"}, {.ProblemCategories, .ProblemTypes})
            End With
            Assert.Equal("Hardware,Software", fncChoices(strURL, "Issues", "Category"))
            Assert.Equal("Printer", fncChoices(strURL, "Issues", "Problem_x0020_Type"))
            Assert.Empty(a.ErrorReports())
        End Using
    End Sub

    ' A5: the statuses are saved and pushed; asked first (mode 1) and answered No, or never
    ' (mode 2), they are saved and the list keeps its choices.
    <Fact>
    Public Sub StatusesSavedAndPushedAsTheOptionSays()
        Using a As New DialogAnswerer("Admin Process=No")
            Dim strURL As String = fncTeam("adm-statuses")
            Dim f As frmListStatuses = fncShow(Of frmListStatuses)()
            CType(fncControl(f, "fps"), AxfpSpread).SetArray(1, 1, New Object(,) {{"Open"}, {""}, {"Closed"}, {"Open"}})
            subToolClick(f, "cmdSave")
            Assert.Equal("Open:Closed", fncStored().ProblemStatuses)
            Assert.Equal("Open,Closed", fncChoices(strURL, "Issues", "Status"))
            For Each intMode As Integer In {1, 2}
                objTeamSettings.intProblemDropDownAutoUpdateChoiceFields = intMode
                f = fncShow(Of frmListStatuses)()
                CType(fncControl(f, "fps"), AxfpSpread).SetText(1, 3, "Waiting " & intMode)
                subToolClick(f, "cmdSave")
                Assert.Equal("Open:Closed:Waiting " & intMode, fncStored().ProblemStatuses)
                Assert.Equal("Open,Closed", fncChoices(strURL, "Issues", "Status"))
            Next
            Assert.Single(a.lstSeen.FindAll(Function(s) s.Contains("Admin Process")))
        End Using
    End Sub

    ' A6: a new custom list is named, filled and saved, and pushed to the column mapped to it; a
    ' second list of the same name is refused, and then no list is shown.
    <Fact>
    Public Sub CustomListCreatedSavedAndPushed()
        Using a As New DialogAnswerer("custom list=Region", "custom list=Region", "Admin Process=Cancel")
            Dim strURL As String = fncTeam("adm-custom")
            fncSP(strURL, "Issues").AddSingleField("Region", "Choice")
            With objTeamSettings.objConfiguredListsMail.DicList.Values.First().Mappings
                .FromString(.ToStringText & ":CL_Region;Region")
            End With
            Dim f As frmCustomLists = fncShow(Of frmCustomLists)()
            fncControl(f, "cboLists").SelectedIndex = 0
            CType(fncControl(f, "fps"), AxfpSpread).SetText(1, 1, "North")
            fncControl(f, "cboLists").SelectedIndex = 0
            Assert.Equal(0, CType(fncControl(f, "fps"), AxfpSpread).MaxCols)
            Assert.False(fncControl(f, "cmdDeleteList").Visible)
            subToolClick(f, "cmdSave")
            Assert.Equal({"North"}, fncStored().objCustomLists.DicList("Region").dicList.Keys)
            Assert.Equal("North", fncChoices(strURL, "Issues", "Region"))
            Assert.Empty(a.ErrorReports())
        End Using
    End Sub

    ' A6: a list renamed keeps the values typed in the grid just before the rename.
    <Fact>
    Public Sub CustomListRenamedKeepsItsEdits()
        Using a As New DialogAnswerer("name for this custom list=Floor", "name for this custom list=Zone", "new name=Level")
            fncTeam("adm-custom-rename")
            Dim f As frmCustomLists = fncShow(Of frmCustomLists)()
            Dim cboLists As ComboBox = fncControl(f, "cboLists")
            Dim fps As AxfpSpread = fncControl(f, "fps")
            cboLists.SelectedIndex = 0
            fps.SetText(1, 1, "1st")
            cboLists.SelectedIndex = 0
            cboLists.SelectedItem = "Floor"
            fps.SetText(1, 1, "2nd")
            fncControl(f, "cmdRenameList").PerformClick()
            subToolClick(f, "cmdSave")
            Assert.Equal({"2nd"}, fncStored().objCustomLists.DicList("Level").dicList.Keys)
            Assert.Empty(a.ErrorReports())
        End Using
    End Sub

    ' A7: an edited subject outlives a switch to another template and back, and is saved; a first
    ' template missing from the stored settings is shown and saved as its default.
    <Fact>
    Public Sub TemplateSubjectEditedAndSaved()
        Using a As New DialogAnswerer
            fncTeam("adm-templates")
            objTeamSettings.MessageTemplates.SetValue(PRO_MESSAGETEMPLATE_DISPLAY(0), "")
            objTeamSettings.SaveGlobalSettings(DBAction.con_INSERTORUPDATE)
            objTeamSettings = fncStored()
            Dim f As frmTemplates = fncShow(Of frmTemplates)()
            fncControl(f, "txtSubject").Text = "Ticket TIT_TICKET_ID received"
            fncControl(f, "cmbTemplate").SelectedIndex = 1
            fncControl(f, "cmbTemplate").SelectedIndex = 0
            Assert.Equal("Ticket TIT_TICKET_ID received", fncControl(f, "txtSubject").Text)
            subToolClick(f, "cmdSave")
            Assert.Equal("Ticket TIT_TICKET_ID received", fncStored().MessageTemplates.GetValue("NotifyCallerOnNewTicketSubject"))
            Assert.Contains("TIT_TICKET_ID", fncStored().MessageTemplates.GetValue(PRO_MESSAGETEMPLATE_DISPLAY(0)))
            Assert.Empty(a.ErrorReports())
        End Using
    End Sub

    ' A8: "[NEW LIST FIELD]" picked in the mapping grid adds the named column to the list and maps
    ' it; the chooser deletes a configured list once confirmed.
    <Fact>
    Public Sub NewListFieldAddedAndListDeleted()
        Using a As New DialogAnswerer("new field=Ticket Source", "Admin Process=Yes")
            Dim strURL As String = fncTeam("adm-mapping")
            LoadSupportFields()
            Dim fMapping As New fCommonMappings
            fMapping.ConfigureListSetting = objTeamSettings.objConfiguredListsMail.DicList.Values.First()
            CommonConfiguredLists = objTeamSettings.objConfiguredListsMail
            fMapping.LoadForm()
            fMapping.Show()
            Dim objGrid As AxfpSpread = fncControl(fMapping, "FPS")
            objGrid.SetText(3, 2, CONST_NEW_FIELD)
            fMapping.GetType().GetMethod("FPS_ComboSelChange", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fMapping, {objGrid, New _DSpreadEvents_ComboSelChangeEvent(3, 2)})
            Dim objCell As Object = Nothing
            objGrid.GetText(3, 2, objCell)
            Assert.Equal("Ticket Source", objCell)
            Assert.Contains("Ticket_x0020_Source", fncSP(strURL).GetListFields("Issues", True).Keys)

            Dim f As fChooseCommonLists = fncShow(Of fChooseCommonLists)()
            CType(fncControl(f, "lvLists"), ListView).Items(0).Selected = True
            fncControl(f, "cmdDelete").PerformClick()
            Assert.Empty(fncStored().objConfiguredListsMail.DicList)
            Assert.Empty(a.ErrorReports())
        End Using
    End Sub

    ' A9: an error while a screen saves shows the error report, whose button puts the report in a
    ' support mail.
    <Fact>
    Public Sub ErrorReportHandedToSupportMail()
        Using a As New DialogAnswerer("Error Report=Send to Support")
            fncTeam("adm-error")
            With objTeamSettings.objConfiguredListsMail.DicList.Values.First()
                .ListName = "Gone"
                .ListGUID = ""
            End With
            subToolClick(fncShow(Of frmListStatuses)(), "cmdSave")
            Dim ouiMail As Object = ounCurrNameSpace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDrafts).Items.Cast(Of Object).Last()
            Assert.Contains("PopulateListValuesToChoiceField", ouiMail.Body)
            Assert.Contains(ouiMail.Body, a.ErrorReports()(0))
        End Using
    End Sub

End Class
