' Hosts a settings user control chosen by iAdminSections and records whether the user saved. Only
' the SharePointSettingsList section creates a ucSettingsData control; any other value is shown in
' a message box. Save asks the hosted control to save through its SaveGlobalSettings. On True, it
' sends SaveSettings, sets IsSaved and hides the form. Exit clears IsSaved and hides the form, so
' the caller reads IsSaved after the form is hidden.
Imports TeamIssueTrackerHelper
Imports TeamIssueTrackerHelper.mVariables
Public Class frmManagerSettings
    Public objControl As Object
    Public IsSaved As Boolean

    Private Sub subSetSetupControl()
        On Error GoTo PROC_ERR

        Select Case iAdminSections
            Case eAdminSections.SharePointSettingsList
                Me.Text = "Team Settings : Helpdesk Data Source"
                objControl = New ucSettingsData
                objControl.Name = "DataSettings"
                objControl.Visible = True
            Case Else
                MsgBox(iAdminSections)
        End Select

        ' The control goes into column 0, row 1 of the table layout.
        tlp1.Controls.Add(objControl, 0, 1)
        Me.Width = 630
        Me.Height = 496
PROC_EXIT:
        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fManagerSettings.subSetSetupControl")
        ' After the error is reported, loading ends quietly instead of falling back into the
        ' handler.
        Resume PROC_EXIT

    End Sub

    Private Sub frmManagerSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subSetSetupControl()

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' This is a late-bound call on the Object field, and it works only when the hosted control
        ' exposes SaveGlobalSettings.
        If objControl.SaveGlobalSettings = True Then
            subSendMessage(SaveSettings)
            IsSaved = True
            Me.Hide()
        End If


    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        IsSaved = False
        Me.Hide()
    End Sub
End Class
