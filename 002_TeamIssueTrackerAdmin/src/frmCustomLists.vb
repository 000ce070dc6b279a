' Lets an administrator edit the team's custom lists, each a named list of values kept in
' objTempCustomLists.dicList and shown one at a time in the single-column grid fps. The grid's Tag
' holds the name of the list now on screen. Every selection change first calls
' SavePreviousListFromFPS, which writes the grid into that list before the next one is loaded.
' Save writes the grid back once more, then stores the lists in objTeamSettings and may push them
' to SharePoint choice fields.
Imports TeamIssueTrackerHelper
Imports TeamIssueTrackerHelper.mVariables
Imports TeamIssueTrackerHelper.mCommonCodes

Public Class frmCustomLists
    Const SEPARATOR_CONTROL = 10
    Const SS_BDM_CURRENT_ROW = 4

    ''' <summary>
    ''' Lists being edited, keyed by list name; set from objTeamSettings.objCustomLists on load and
    ''' assigned back to it on save.
    ''' </summary>
    Private objTempCustomLists As TeamIssueTrackerHelper.cCustomLists = Nothing
    ''' <summary>
    ''' List last looked up by the combo, rename or delete handlers; stays Nothing when a lookup
    ''' fails.
    ''' </summary>
    Private objCurrentList As TeamIssueTrackerHelper.cSingleList = Nothing
    Private intSelectedColumn As Long

#Region "Local Methods"
    'Clear all FPS cells.
    Private Sub ResetGrids()
        On Error GoTo HandleEr

        Dim i As Integer

        ' Clears only the text of column 1 in rows 1 to DataRowCnt, so with 3 filled rows, rows 1
        ' to 3 become empty. The row count itself is not changed.
        For i = 1 To fps.DataRowCnt
            With fps
                .SetText(1, i, "")
            End With
        Next i
        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ResetGrids")
    End Sub

    ''' <summary>
    ''' Acts only on the Delete key, removing every row in the selected block: a selection from row
    ''' 2 to row 4 gives Cnt = 4 - 2 + 1 = 3 rows deleted from row 2.
    ''' </summary>
    Private Sub DeleteRows(ByVal KeyCode As Integer, ByRef FPS As AxFPUSpreadADO.AxfpSpread)
        On Error GoTo HandleEr

        If KeyCode = Keys.Delete Then
            Dim Cnt As Integer
            Cnt = FPS.SelBlockRow2 - FPS.SelBlockRow + 1
            If Cnt > 0 Then
                FPS.DeleteRows(FPS.SelBlockRow, Cnt)
            End If
        End If
        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fCustomLists.DeleteRows")
    End Sub

    ''' <summary>
    ''' MaxCols 1 shows the one list column, while 0 leaves the grid with no columns when no list is
    ''' loaded. Widths are then recomputed.
    ''' </summary>
    Private Sub subResize(ByVal blnGridMode As Boolean)
        If blnGridMode = True Then
            fps.MaxCols = 1
        Else
            fps.MaxCols = 0
        End If
        subResizeSpreadSheets()
    End Sub

#End Region

#Region "Common Methods"
    ''' <summary>
    ''' Makes two passes: the first counts the unhidden columns, the second gives each the same
    ''' share of the grid width, times 10. With Width 300 and one visible column, ColWidth becomes
    ''' 3000. If every column is hidden, the second pass assigns nothing, so there is no division by
    ''' zero. Errors are ignored and cleared at the end.
    ''' </summary>
    Public Sub subResizeSpreadSheets()
        Dim i As Integer
        Dim lngVisibleColumns As Long

        lngVisibleColumns = 0
        On Error Resume Next

        With Me
            If fps.MaxCols > 0 Then
                For i = 1 To fps.MaxCols
                    fps.Col = i
                    If fps.ColHidden = False Then
                        lngVisibleColumns = lngVisibleColumns + 1
                    End If
                Next
                For i = 1 To fps.MaxCols
                    fps.Col = i
                    If fps.ColHidden = False Then
                        fps.ColWidth(i) = fps.Width / lngVisibleColumns * 10
                    End If
                Next
            End If
        End With
        Err.Clear()
    End Sub

    Private Sub subSetCaptions()
        On Error GoTo HandleEr

        Me.Text = "Team Settings : Customs List"

        ' The combo is filled from the same list object that later code looks names up in.
        objTempCustomLists = objTeamSettings.objCustomLists
        objTempCustomLists.ToComboBox(cboLists)

        ' The grid has no columns until a list is chosen.
        subResize(False)

        '''''''''''''''''''''''''''''''''''''''''
        ' Hide these two buttons.
        cmdRenameList.Visible = False
        cmdDeleteList.Visible = False
        '''''''''''''''''''''''''''''''''''''''''

        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fCustomLists.subSetCaptions")
    End Sub

    Private Sub subSaveSettings()
        On Error GoTo HandleEr

        ' Must run before the assignment below, or the edits still in the grid would not reach the
        ' stored lists.
        SavePreviousListFromFPS()

        objTeamSettings.objCustomLists = objTempCustomLists
        objTeamSettings.SaveGlobalSettings(CustomLists)

        Me.Hide()

        ' A value of 0 updates SharePoint without asking and 1 asks first; any other value skips
        ' the update.
        If objTeamSettings.intCustomDropDownAutoUpdateChoiceFields = 0 Then
            objTeamSettings.UpdateCustomFieldsChoiceListsToSharePoint()
        ElseIf objTeamSettings.intCustomDropDownAutoUpdateChoiceFields = 1 Then
            If MsgBox("Do you want to update the Custom Fields drop down lists in all the mapped SharePoint Lists?", vbQuestion + vbYesNo, gcTITADMIN) = vbYes Then
                objTeamSettings.UpdateCustomFieldsChoiceListsToSharePoint()
            End If
        End If

        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fCustomLists.subSaveSettings")
    End Sub


#End Region

#Region "Form Events"

    ''' <summary>
    ''' Before a user sort on a real column (col &gt; 0), selects column intSelectedColumn and sets
    ''' the back colour of row -1 to white.
    ''' </summary>
    Private Sub fps_BeforeUserSort(ByVal sender As Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_BeforeUserSortEvent) Handles fps.BeforeUserSort
        If e.col > 0 Then
            fps.Col = intSelectedColumn
            Me.fps.Row = -1
            Me.fps.BackColor = System.Drawing.Color.White
        End If

    End Sub

    Private Sub fps_KeyUpEvent(ByVal sender As System.Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_KeyUpEvent) Handles fps.KeyUpEvent
        On Error Resume Next

        ' Errors from deleting rows are ignored and cleared.
        DeleteRows(e.keyCode, fps)

        Err.Clear()
    End Sub


    Private Sub frmCustomLists_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subSetCaptions()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        subSaveSettings()
        ' Runs after subSaveSettings has stored and saved the lists and hidden the form.
        TeamIssueTrackerHelper.mCommonCodes.subSendMessage(SaveSettings)
        Me.Close()
    End Sub

    Private Sub frmCustomLists_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call subResizeSpreadSheets()
    End Sub

    Private Sub SavePreviousListFromFPS()
        On Error GoTo HandleEr

        Dim strListName As String
        Dim objList As cSingleList
        strListName = fps.Tag

        If strListName <> "" Then
            On Error Resume Next

            objList = objTempCustomLists.dicList.Item(strListName)

            Err.Clear()

            If Not objList Is Nothing Then
                objList.ToObject(fps)
                objTempCustomLists.dicList.Item(strListName) = objList
            End If
        End If

        ' Clearing Tag and the grid means a second call writes nothing. Without it, the now-empty
        ' grid could overwrite the list on the next call.
        fps.Tag = ""
        ResetGrids()

        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fCustomLists.SavePreviousListFromFPS")
    End Sub

    Private Sub cboLists_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLists.SelectedIndexChanged

        On Error GoTo HandleEr

        Dim strListName As String
        Dim UserInput As Microsoft.VisualBasic.MsgBoxResult

        ' Saves the grid into the list that was shown before this selection replaces it.
        SavePreviousListFromFPS()

        strListName = cboLists.SelectedItem

        If strListName = "New List..." Then
            subResize(False)

            ' Asks again until the name is non-empty and unused. An empty answer leaves the sub
            ' with the grid hidden. Cancel on the duplicate message ends the loop with an empty
            ' name.
            Do
                cmdDeleteList.Visible = False
                cmdRenameList.Visible = False

                strListName = InputBox("Enter the name for this custom list:", "New Custom List")
                If strListName <> "" Then
                    If Not objTempCustomLists.dicList.ContainsKey(strListName) Then
                        Exit Do
                    Else
                        UserInput = MsgBox("'" & strListName & "' already exists!" & vbNewLine & _
                                           "You need to specify a unique name for this new list." & vbNewLine & vbNewLine & _
                                           "Do you want to try again?", vbInformation + vbOKCancel, gcTITADMIN)
                        If UserInput = vbOK Then
                            strListName = ""
                        Else
                            strListName = ""
                            Exit Do
                        End If
                    End If
                Else
                    Exit Sub
                End If
            Loop
            If strListName = "" Then
                ' Clearing the selection raises this handler again. With no item selected, the
                ' lookup finds nothing and the grid stays hidden.
                cboLists.SelectedIndex = -1
            Else
                cboLists.Items.Add(strListName)
                cboLists.SelectedItem = strListName
                objCurrentList = New cSingleList
                objCurrentList.ListName = strListName
                objTempCustomLists.dicList.Add(strListName, objCurrentList)

                With fps
                    .MaxCols = 1
                    ' Row 0 is the column header, which shows the list name.
                    .SetText(1, 0, objCurrentList.ListName)
                    ' Makes the next write-back go into this new list.
                    .Tag = strListName
                End With

                ResetGrids()
                subResize(True)
            End If
        Else
            On Error Resume Next

            ' With no list selected the lookup fails and no list is shown.
            objCurrentList = Nothing
            objCurrentList = objTempCustomLists.dicList.Item(strListName)

            Err.Clear()

            On Error GoTo HandleEr
            'Show the list buttons.
            If Not objCurrentList Is Nothing Then
                cmdDeleteList.Visible = True
                cmdRenameList.Visible = True
                With fps
                    .MaxCols = 1
                    .SetText(1, 0, objCurrentList.ListName)
                    .Tag = objCurrentList.ListName
                End With

                ' Rows are filled from row 1 only when the list has values; an empty list leaves
                ' the cleared grid.
                If objCurrentList.dicList.Count > 0 Then
                    fps.SetArray(1, 1, objCurrentList.ToArray())
                End If

                subResize(True)
            Else
                cmdDeleteList.Visible = False
                cmdRenameList.Visible = False
                ' A failed lookup, such as after SelectedIndex is set to -1, hides the list
                ' buttons and the grid column.
                subResize(False)
            End If
        End If

        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fCustomLists.cboLists_SelectedIndexChanged")
    End Sub

    Private Sub tb_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tb.ItemClicked
        On Error Resume Next
        ' Closes without calling subSaveSettings.
        Me.Close()
    End Sub

    Private Sub cmdRenameList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRenameList.Click

        On Error Resume Next

        Dim strListName As String
        strListName = cboLists.SelectedItem

        If strListName = "" Then Exit Sub

        On Error Resume Next

        objCurrentList = objTempCustomLists.dicList.Item(strListName)

        Err.Clear()

        On Error GoTo HandleEr

        If Not objCurrentList Is Nothing Then
            Dim strNewName As String
            strNewName = InputBox("Enter the new name of this custom list '" & strListName & "'" & vbNewLine & vbNewLine & _
                                   "NOTE: Renaming this custom list will affect the current fields mapping settings involving the old name. You should run the fields mapping tool to map a SharePoint field for this new custom list name.", gcTITADMIN)
            If strNewName <> "" Then
                ' Keeping the same name is allowed; a name used by another list is rejected and
                ' nothing changes.
                If strNewName <> strListName AndAlso objTempCustomLists.dicList.ContainsKey(strNewName) Then
                    MsgBox("'" & strNewName & "' already exists!", vbInformation, gcTITADMIN)
                    Exit Sub
                End If

                ' The same list object is removed and re-added under the new key, so its values
                ' are kept.
                objCurrentList.ListName = strNewName
                objTempCustomLists.dicList.Remove(strListName)
                objTempCustomLists.dicList.Add(strNewName, objCurrentList)
                fps.Tag = strNewName
                ' The grid's unsaved edits go into the list before the grid is refilled from it.
                objCurrentList.ToObject(fps)

                With fps
                    .MaxCols = 1
                    .SetText(1, 0, objCurrentList.ListName)
                    .Tag = objCurrentList.ListName

                    If objCurrentList.dicList.Count > 0 Then
                        .SetArray(1, 1, objCurrentList.ToArray())
                    End If


                End With
                objTempCustomLists.ToComboBox(cboLists)
                On Error Resume Next
                ' Reselects the renamed list in the rebuilt combo; errors are ignored, for
                ' instance if the name is not in the combo.
                cboLists.SelectedItem = strNewName
                Err.Clear()
            End If
        End If

        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fCustomLists.cmdRenameList_Click")
    End Sub

    Private Sub cmdDeleteList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteList.Click

        On Error Resume Next

        Dim strListName As String
        strListName = cboLists.SelectedItem

        If strListName = "" Then
            Exit Sub
        End If

        On Error Resume Next

        objCurrentList = objTempCustomLists.dicList.Item(strListName)

        Err.Clear()

        On Error GoTo HandleEr

        If Not objCurrentList Is Nothing Then

            If MsgBox("Are you sure you want to remove the custom list '" & strListName & "'", vbQuestion + vbYesNo, gcTITADMIN) = vbYes Then

                ' Removes the list only from objTempCustomLists; it is stored in the team settings
                ' only when Save runs.
                objTempCustomLists.dicList.Remove(strListName)
                ' Clearing Tag first means the selection change below writes nothing back for the
                ' deleted name.
                fps.Tag = ""
                Call subResize(False)

                objTempCustomLists.ToComboBox(cboLists)
                ' Leaves no list selected, which raises the selection handler and hides the grid
                ' and buttons.
                cboLists.SelectedIndex = -1

            End If
        End If

        Exit Sub
HandleEr:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fCustomLists.cmdDeleteList_Click")
    End Sub


#End Region


End Class
