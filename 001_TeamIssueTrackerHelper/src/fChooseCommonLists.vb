''' <summary>
''' Lists the team's configured ticket lists. Closing sets SelectedKey: "NEW" for a new list, the
''' chosen row's key to edit that list, "" otherwise. A chosen list can also be deleted here.
''' </summary>
Public Class fChooseCommonLists

    ''' <summary>
    ''' CommonConfiguredLists, which the mapping dialog edits and saves, is the team settings' own
    ''' collection of configured lists.
    ''' </summary>
    Private Sub fChooseCommonLists_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        SelectedKey = ""
        CommonConfiguredLists = objTeamSettings.objConfiguredListsMail
        CommonConfiguredLists.ToListView(lvLists)

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.Load")
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        SelectedKey = "NEW"
        Me.Close()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        If lvLists.SelectedItems.Count = 0 Then Exit Sub
        SelectedKey = CStr(lvLists.SelectedItems(0).Tag)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes the chosen list from the team settings once the user confirms, then shows the lists
    ''' that remain.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        On Error GoTo ErrorHandler

        If lvLists.SelectedItems.Count = 0 Then Exit Sub

        If MsgBox("Are you sure you want to remove the configured list '" & lvLists.SelectedItems(0).Text & "'?", vbQuestion + vbYesNo, gcTITADMIN) = vbYes Then
            objTeamSettings.RemoveCommonlyConfiguredListFromSharePoint(CStr(lvLists.SelectedItems(0).Tag))
            CommonConfiguredLists.ToListView(lvLists)
        End If

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.cmdDelete_Click")
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        SelectedKey = ""
        Me.Close()
    End Sub

End Class
