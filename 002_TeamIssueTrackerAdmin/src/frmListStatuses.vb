' Shows the team's problem statuses in a one-column spreadsheet grid and writes the edited list
' back on save. On load, subSetCaptions fills the grid from objTeamSettings.dicProblemStatuses and
' then sizes the visible columns. Each form resize sizes the columns again. Pressing Delete in the
' grid removes the selected rows. Save copies the grid back into the status list and stores the
' global settings, and it may push the statuses to SharePoint choice lists depending on a setting.
' It then sends a SaveSettings message and closes the form.
Imports TeamIssueTrackerAdmin.modMain
Imports vb = Microsoft.VisualBasic
Imports TeamIssueTrackerHelper.mVariables
Imports TeamIssueTrackerHelper
Imports TeamIssueTrackerHelper.cTeamSettings
Imports TeamIssueTrackerHelper.mCommonCodes
Imports TeamIssueTrackerHelper.mConstants
Imports TeamIssueTrackerHelper.mErrorHandling
Public Class frmListStatuses

#Region "Constants"
Const SEPARATOR_CONTROL As Integer = 10
Const SS_BDM_CURRENT_ROW As Integer = &H4
#End Region
#Region "Variables"
    Dim intSelectedColumn As Long
#End Region


    ''' <summary>
    ''' Reacts only to the Delete key and removes every row in the selected block, e.g. rows 3
    ''' to 5 gives 5 - 3 + 1 = 3 rows.
    ''' </summary>
    Private Sub DeleteRows(ByVal KeyCode As Integer, ByRef FPS As AxFPUSpreadADO.AxfpSpread)
        On Error GoTo PROC_ERR
        If KeyCode = Keys.Delete Then
            Dim lngRows As Integer
            lngRows = FPS.SelBlockRow2 - FPS.SelBlockRow + 1
            If lngRows > 0 Then FPS.DeleteRows(FPS.SelBlockRow, lngRows)
        End If
PROC_EXIT:
        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fManagerList.DeleteRows")
    End Sub


    Public Sub subResizeSpreadSheets()
        Dim lngActualWidthableColumns As Long
        Dim intCnt As Integer

        ' Errors while sizing are ignored and cleared at the end, so resizing never reaches the
        ' global error handler.
        On Error Resume Next

        lngActualWidthableColumns = 0
        ' With no columns, both loops are skipped, so there is never a division by a zero count.
        If fps.MaxCols > 0 Then
            For intCnt = 1 To fps.MaxCols
                fps.Col = intCnt
                With fps
                    ' The first pass counts only the visible columns so the width can be split
                    ' evenly among them.
                    If Not .ColHidden Then lngActualWidthableColumns = lngActualWidthableColumns + 1
                End With
            Next
            For intCnt = 1 To fps.MaxCols
                fps.Col = intCnt
                With fps
                    If Not .ColHidden Then
                        ' Each visible column gets an equal share of the control width times 12.
                        ' For example, a width of 600 with 2 visible columns gives 300 * 12 =
                        ' 3600.
                        .ColWidth(intCnt) = (fps.Width / lngActualWidthableColumns) * 12
                    End If
                End With
            Next
        End If
        Err.Clear()

    End Sub
    Private Sub subSetCaptions()
        On Error GoTo PROC_ERR

        Me.Text = "Team Settings : Statuses List"
        With fps
            .MaxCols = 1

            ' Row 0 is the header row, so the title goes above the data.
            .SetText(1, 0, "Statuses")
        End With
        ' The array is written from column 1, row 1, and only when the list has entries.
        If objTeamSettings.dicProblemStatuses.dicList.Count > 0 Then
            Me.fps.SetArray(1, 1, objTeamSettings.dicProblemStatuses.ToArray())

        End If
        subResizeSpreadSheets()

PROC_EXIT:
        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ListStatuses.subSetCaptions")

    End Sub

    Private Sub subSaveSettings()
        On Error GoTo PROC_ERR

        ' The grid contents must be copied into the status list first, so that the save below
        ' stores the edited list.
        objTeamSettings.dicProblemStatuses.ToObject(fps)

        objTeamSettings.SaveGlobalSettings(2)

        ' A value of 0 updates SharePoint without asking, 1 asks the user first, and any other
        ' value skips the update.
        If objTeamSettings.intProblemDropDownAutoUpdateChoiceFields = 0 Then
            objTeamSettings.UpdateChoiceListsToSharePoint(cTeamSettings.CHOICE_UPDATE.ProblemStatus)
        ElseIf objTeamSettings.intProblemDropDownAutoUpdateChoiceFields = 1 Then
            If vb.MsgBox("Do you want to update the status drop down list in all the mapped SharePoint Lists?", vbYesNo + vbQuestion, "Team Issue Tracker Admin Process") = vbYes Then
                Call objTeamSettings.UpdateChoiceListsToSharePoint(cTeamSettings.CHOICE_UPDATE.ProblemStatus)
            End If
        End If
PROC_EXIT:
        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ProblemListManager.subSaveSettings")
    End Sub


    Private Sub frmListStatuses_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subSetCaptions()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        subSaveSettings()
        ' subSaveSettings handles its own errors and returns normally, so this message is sent
        ' even if saving failed.
        subSendMessage(SaveSettings)
        Me.Close()
    End Sub

    Private Sub fps_BeforeUserSort(ByVal sender As System.Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_BeforeUserSortEvent) Handles fps.BeforeUserSort
        ' Clicking a data column header before a sort resets the back color of the whole column at
        ' intSelectedColumn to white, using Row -1.
        If e.col > 0 Then
            With fps
                .Col = intSelectedColumn
                .Row = -1
                .BackColor = System.Drawing.Color.White
            End With
        End If


    End Sub
    Private Sub fps_KeyUpEvent(ByVal sender As Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_KeyUpEvent) Handles fps.KeyUpEvent
        ' Any error from the row deletion is swallowed here.
        On Error Resume Next
        DeleteRows(e.keyCode, fps)
        Err.Clear()

    End Sub

    Private Sub frmListStatuses_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        subResizeSpreadSheets()

    End Sub
End Class
