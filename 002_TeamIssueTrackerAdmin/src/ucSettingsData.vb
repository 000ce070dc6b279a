''' <summary>
''' A user control that lets a manager choose, test, export and save the SharePoint site holding the
''' "TeamIssueTrackerSettings" list. The private SettingsURL field is the working value: loading the
''' control copies it from the shared objMySettings, the Browse dialog may replace it, and Test,
''' Export and SaveGlobalSettings all read it. The shared settings change only when
''' SaveGlobalSettings runs, and it first makes sure the list can be found or created. Most handlers
''' send runtime errors to modErrorHandling.subGlobalErrorHandler.
''' </summary>
Public Class ucSettingsData

    ''' <summary>
    ''' Site URL without the list path; it may differ from the stored setting until a save succeeds.
    ''' </summary>
    Private SettingsURL As String

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        On Error GoTo ErrorHandler

        ' Reloads SettingsURL from the stored settings, so an unsaved earlier Browse choice is
        ' dropped and the dialog opens on the stored site.
        GetSettings()
        ' The parent form stays below the dialog while it is shown and is set TopMost again during
        ' cleanup.
        Me.ParentForm.TopMost = False
        Dim fSetupSharePoint As New TeamIssueTrackerHelper.fChooseSharePointList
        fSetupSharePoint.blnSelectSettingsList = True
        fSetupSharePoint.blnManagerMode = True
        fSetupSharePoint.SelectedListName = "TeamIssueTrackerSettings"
        fSetupSharePoint.SelectedSiteURL = SettingsURL
        fSetupSharePoint.ShowDialog()

        Dim strSiteURL As String = ""
        ' From here errors are ignored instead of reported, so a failure while reading the dialog
        ' still reaches the cleanup and restores TopMost.
        On Error Resume Next
        If Not fSetupSharePoint Is Nothing Then

            strSiteURL = TeamIssueTrackerHelper.mCommonCodes.fncClearEndSlash(fSetupSharePoint.SelectedSiteURL)
            ' An empty URL leaves SettingsURL, the text and both buttons unchanged.
            If strSiteURL <> "" Then
                SettingsURL = strSiteURL
                DisplayFriendlySettingsURL()
                lblWarning.Text = "Now click 'Save' to continue." & vbNewLine & "(Note: If the list 'TeamIssueTrackerSettings' does not exist in the specified site, a new one will be created automatically)"
                cmdTest.Enabled = True
                cmdExportURLToFile.Enabled = True
            End If

        End If

        On Error Resume Next
        fSetupSharePoint.Close()
        fSetupSharePoint.Dispose()
        fSetupSharePoint = Nothing
        Err.Clear()
        Me.ParentForm.TopMost = True
        Exit Sub

ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cmdBrowse.Click")
        Exit Sub
    End Sub

    Sub DisplayFriendlySettingsURL()
        If Trim(SettingsURL) <> "" Then
            txtSharePointListSource.Text = TeamIssueTrackerHelper.mCommonCodes.fncClearEndSlash(SettingsURL) & "/Lists/TeamIssueTrackerSettings"
        End If
    End Sub

    Sub GetSettings()
        On Error GoTo ErrorHandler

        SettingsURL = TeamIssueTrackerHelper.mVariables.objMySettings.SharePointSettingsSiteURL
        DisplayFriendlySettingsURL()

        Exit Sub

ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SettingsData.GetSettings")
        Exit Sub
    End Sub

    Public Function SaveGlobalSettings() As Boolean
        On Error GoTo ErrorHandler

        If UCase(Trim(SettingsURL)) <> UCase(Trim(TeamIssueTrackerHelper.mVariables.objMySettings.SharePointSettingsSiteURL)) And SettingsURL <> "" Then
            TeamIssueTrackerHelper.mVariables.objMySettings.SharePointSettingsSiteURL = SettingsURL

            If TeamIssueTrackerHelper.mVariables.objTeamSettings Is Nothing Then TeamIssueTrackerHelper.mVariables.objTeamSettings = New TeamIssueTrackerHelper.cTeamSettings
            ' The settings are persisted and synced only after the list is found or created; on
            ' failure the stored settings are read back, so the next Save tries the new URL again.
            If TeamIssueTrackerHelper.mVariables.objTeamSettings.SetupSettingsDataList Then
                TeamIssueTrackerHelper.mVariables.objMySettings.SaveSettings()
                TeamIssueTrackerHelper.mCommonCodes.SyncTeamSettingsFromSharePointList()
                SaveGlobalSettings = True
            Else
                TeamIssueTrackerHelper.mVariables.objMySettings.ReadSettings()
                lblWarning.Text = "There is a problem in creating/accessing the Settings Data from the Team Issue Tracking list under '" & SettingsURL & "'"
                SaveGlobalSettings = False
            End If
        Else
            ' Nothing to change is treated as a successful save.
            SaveGlobalSettings = True
        End If

        Exit Function

' After an error the function returns False, the default Boolean result.
ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointMapping.SaveSettings")
        Exit Function
    End Function

    Private Sub ucSettingsData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetSettings()
    End Sub

    Private Sub cmdExportURLToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportURLToFile.Click

        SaveFileDialog1.Filter = "Settings URL files (*.settingURL)|*.settingURL"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim strFile As String = SaveFileDialog1.FileName
            If strFile <> "" Then
                ' Any existing file is deleted first, and the URL is written only if no error has
                ' been raised by then.
                If My.Computer.FileSystem.FileExists(strFile) Then
                    On Error Resume Next
                    My.Computer.FileSystem.DeleteFile(strFile)
                End If
                If Err.Number = 0 Then
                    My.Computer.FileSystem.WriteAllText(strFile, SettingsURL, False)
                End If
            End If
        End If

    End Sub

    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        On Error GoTo ErrorHandler

        ' Replaces the shared objSettingsDataSharePoint connection with one aimed at the working
        ' URL, so a test changes shared state even when nothing is saved.
        TeamIssueTrackerHelper.mVariables.objSettingsDataSharePoint = New TeamIssueTrackerHelper.cSharePointConnection
        TeamIssueTrackerHelper.mVariables.objSettingsDataSharePoint.ServerPath = SettingsURL
        TeamIssueTrackerHelper.mVariables.objSettingsDataSharePoint.ListName = "TeamIssueTrackerSettings"
        If TeamIssueTrackerHelper.mVariables.objSettingsDataSharePoint.SettingsListExists = True Then
            lblWarning.Text = "Connection to Team Settings list succeeded under '" & SettingsURL & "'"
        Else
            ' The text box is filled only for a non-blank URL, so an empty box means no site has
            ' been chosen yet.
            If txtSharePointListSource.Text <> "" Then
                lblWarning.Text = "Connection to Team Settings list under '" & SettingsURL & "' failed!" & vbCrLf & "If you click 'Save', it would create a new Team Settings list!"
            Else
                lblWarning.Text = "Please specify a SharePoint site where the Team Settings list is located, or to be created!"
            End If
        End If
        Exit Sub

ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointMapping.cmdTest_Click")
        Exit Sub
    End Sub

End Class
