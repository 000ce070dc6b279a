Imports Microsoft.Win32
Imports TeamIssueTrackerHelper

''' <summary>
''' The team settings kept in the settings list and cached in the registry, and stored credentials.
''' </summary>
<Collection("SharePoint")>
Public Class SettingsTests
    Private ReadOnly objFixture As SharePointFixture

    Public Sub New(objFixture As SharePointFixture)
        Me.objFixture = objFixture
    End Sub

    ' Issue 4: the settings list is set up on a new site with the seeded defaults, then general
    ' options (with the separators the stored text uses) and a problem list are saved and read back
    ' by a fresh cTeamSettings.
    <Fact>
    Public Sub SettingsListSetUpThenOptionsAndProblemListReadBack()
        Using w As New DialogAnswerer
            subUseSettingsSite(objFixture.strBaseURL, "/sites/settings-read")
            Assert.Equal(-1, objClientSettings.intRetainAttachmentsInSharePoint)
            objTeamSettings.intAllowUntag = 0
            objTeamSettings.strCommonAccount = "Desk, 1st line: EU; desk@example.com"
            Assert.True(objTeamSettings.SaveOtherSettingsToSharePointItem())
            objTeamSettings.dicProblemCategories.FromString("Hardware:Software")
            objTeamSettings.SaveGlobalSettings(0)

            Dim objFresh As New cTeamSettings
            Assert.True(objFresh.ReadSettingsData())
            Assert.Equal(0, objFresh.intAllowUntag)
            Assert.Equal(-1, objFresh.intRetainAttachmentsInSharePoint)
            Assert.Equal("Desk, 1st line: EU; desk@example.com", objFresh.strCommonAccount)
            Assert.Equal({"Hardware", "Software"}, objFresh.dicProblemCategories.dicList.Keys)
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 8: statuses and a custom list, with values holding the characters that frame the stored
    ' text, are saved through SaveGlobalSettings and read back from the list and from the registry.
    <Fact>
    Public Sub CustomListAndStatusesSavedAndReadBack()
        Using w As New DialogAnswerer
            subUseSettingsSite(objFixture.strBaseURL, "/sites/settings-lists")
            objTeamSettings.dicProblemStatuses.FromString("Open")
            objTeamSettings.dicProblemStatuses.dicList.Add("Waiting: caller", "Waiting: caller")
            Dim objCL As New cSingleList
            objCL.ListName = "Site"
            objCL.dicList.Add("Oslo|Bergen; North", "Oslo|Bergen; North")
            objCL.dicList.Add("Rome", "Rome")
            objTeamSettings.objCustomLists.DicList.Add("Site", objCL)
            objTeamSettings.SaveGlobalSettings(2)
            objTeamSettings.SaveGlobalSettings(CustomLists)

            Dim objFresh As New cTeamSettings
            objFresh.ReadSettingsData()
            Assert.Equal({"Open", "Waiting: caller"}, objFresh.dicProblemStatuses.dicList.Keys)
            Assert.Equal({"Oslo|Bergen; North", "Rome"}, objFresh.objCustomLists.DicList("Site").dicList.Keys)
            objClientSettings.ReadGeneralSettings()
            Assert.Equal({"Oslo|Bergen; North", "Rome"}, objClientSettings.objCustomLists.DicList("Site").dicList.Keys)
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 6: a new cTeamSettings holds the default templates; an edited one is saved and read
    ' back, and loading the defaults again (as the templates screen does) keeps it and refills a
    ' blanked one.
    <Fact>
    Public Sub DefaultTemplatesLoadAndEditedOnesAreKept()
        Using w As New DialogAnswerer
            subUseSettingsSite(objFixture.strBaseURL, "/sites/settings-templates")
            Dim strDefaultUsers As String = objTeamSettings.MessageTemplates.GetValue(NOTIFY_USERS_ON_NEW_TICKET)
            Assert.Equal(8, objTeamSettings.MessageTemplates.dicList.Count)
            Assert.Contains("TIT_TICKET_ID", objTeamSettings.MessageTemplates.GetValue(NOTIFY_CALLER_ON_NEW_TICKET))
            Assert.Contains("TIT_TICKET_ID", strDefaultUsers)
            objTeamSettings.MessageTemplates.SetValue(PRO_MESSAGETEMPLATE_DISPLAY(0), "<p>Yours: TIT_TICKET_ID;&nbsp;</p>")
            objTeamSettings.MessageTemplates.SetValue(NOTIFY_USERS_ON_NEW_TICKET, "")
            objTeamSettings.SaveGlobalSettings(DBAction.con_INSERTORUPDATE)

            Dim objFresh As New cTeamSettings
            objFresh.ReadSettingsData()
            subLoadDefaultTemplates(objFresh.MessageTemplates)
            Assert.Equal("<p>Yours: TIT_TICKET_ID;&nbsp;</p>", objFresh.MessageTemplates.GetValue(NOTIFY_CALLER_ON_NEW_TICKET))
            Assert.Equal(strDefaultUsers, objFresh.MessageTemplates.GetValue(NOTIFY_USERS_ON_NEW_TICKET))
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

    ' Issue 4: a credential saved for a site serves the lists under the same root site, is not
    ' stored in clear text, and is not used for another server.
    <Fact>
    Public Sub CredentialSavedIsReadBackEncryptedPerRootSite()
        mSharePoint.UserName = "EXAMPLE\ann"
        mSharePoint.Password = "Pa55:word"
        SaveCredential("http://helpdesk.example/sites/it/")
        mSharePoint.UserName = ""
        mSharePoint.Password = ""
        ReadCredential("http://helpdesk.example/sites/hr/Lists/Tickets")
        Assert.Equal("EXAMPLE\ann", mSharePoint.UserName)
        Assert.Equal("Pa55:word", mSharePoint.Password)
        Assert.DoesNotContain("Pa55:word", fncRegistryText(Registry.CurrentUser.OpenSubKey("Software")))

        ReadCredential("http://helpdesk.other/sites/it/")
        Assert.Equal("", mSharePoint.UserName)
    End Sub

    ' All value names and values under a registry key and its subkeys.
    Private Function fncRegistryText(objKey As RegistryKey) As String
        Dim strText As String = ""
        For Each strName As String In objKey.GetValueNames()
            strText &= strName & "=" & CStr(objKey.GetValue(strName)) & vbLf
        Next
        For Each strSub As String In objKey.GetSubKeyNames()
            strText &= fncRegistryText(objKey.OpenSubKey(strSub))
        Next
        Return strText
    End Function

End Class
