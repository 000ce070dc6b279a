Imports TeamIssueTrackerHelper.mVariables
Imports TeamIssueTrackerHelper
Imports TeamIssueTrackerHelper.mCommonCodes
Public Class frmListManager

    ''' <summary>
    ''' Reacts only to the Delete key and removes every row in the selected block.
    ''' </summary>
    Private Sub DeleteRows(ByVal KeyCode As Integer, ByVal FPS As AxFPUSpreadADO.AxfpSpread)
        On Error GoTo PROC_ERR
        If KeyCode = Keys.Delete Then
            Dim lngRows As Integer
            ' SelBlockRow and SelBlockRow2 bound the selected block inclusively, so a block from
            ' row 3 to row 5 gives 5 - 3 + 1 = 3 rows deleted from row 3; a count of zero or less
            ' deletes nothing.
            lngRows = FPS.SelBlockRow2 - FPS.SelBlockRow + 1
            If lngRows > 0 Then FPS.DeleteRows(FPS.SelBlockRow, lngRows)
        End If
PROC_EXIT:
        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ListManager.DeleteRows")
    End Sub

    ''' <summary>
    ''' Shares a grid's width equally among its visible columns. Errors are swallowed so a resize
    ''' never raises.
    ''' </summary>
    Private Sub subResizeSpreadSheet(ByVal FPS As AxFPUSpreadADO.AxfpSpread)
        Dim lngActualWidthableColumns As Long
        Dim intCnt As Integer

        On Error Resume Next

        ' The first pass counts the visible columns so that the second pass can divide the width
        ' by that count; with no visible column the second pass sets no width.
        lngActualWidthableColumns = 0
        If FPS.MaxCols > 0 Then
            For intCnt = 1 To FPS.MaxCols
                ' ColHidden is read for the column last put in Col, so Col has to be set before
                ' each check.
                FPS.Col = intCnt
                If Not FPS.ColHidden Then lngActualWidthableColumns = lngActualWidthableColumns + 1
            Next
            For intCnt = 1 To FPS.MaxCols
                FPS.Col = intCnt
                ' For example, a grid 600 wide with 3 visible columns gives each of them 600 / 3 *
                ' 12 = 2400.
                If Not FPS.ColHidden Then FPS.ColWidth(intCnt) = (FPS.Width / lngActualWidthableColumns) * 12
            Next
        End If
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Row 0 is the header row; categories fill column 1 of the first grid, types and their
    ''' category columns 1 and 2 of the second.
    ''' </summary>
    Private Sub subSetCaptions()
        On Error GoTo PROC_ERR

        Me.Text = "Team Settings : Problem Categories and Types"
        With fpsCategories
            .MaxCols = 1
            .SetText(1, 0, "Categories")
        End With
        With fpsTypes
            .MaxCols = 2
            .SetText(1, 0, "Problem Types")
            .SetText(2, 0, "Category")
        End With
        ' SetArray runs only for a list with entries and fills from row 1, column 1, so the header
        ' text in row 0 is kept.
        If objTeamSettings.dicProblemCategories.dicList.Count > 0 Then
            fpsCategories.SetArray(1, 1, objTeamSettings.dicProblemCategories.ToArray())
        End If
        If objTeamSettings.dicProblemTypes.dicList.Count > 0 Then
            fpsTypes.SetArray(1, 1, objTeamSettings.dicProblemTypes.ToArray())
        End If
        subResizeSpreadSheet(fpsCategories)
        subResizeSpreadSheet(fpsTypes)

PROC_EXIT:
        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ListManager.subSetCaptions")

    End Sub

    ''' <summary>
    ''' Both grids are copied into the settings, saved (strTPS2 and strTPS3), then pushed to
    ''' SharePoint: mode 0 without asking, mode 1 after asking, any other value never.
    ''' </summary>
    Private Sub subSaveSettings()
        On Error GoTo PROC_ERR

        ' The grids are copied into objTeamSettings before either save, so the saves and the
        ' SharePoint push below work from what the user edited.
        objTeamSettings.dicProblemCategories.ToObject(fpsCategories)
        objTeamSettings.dicProblemTypes.ToObject(fpsTypes)

        objTeamSettings.SaveGlobalSettings(0)
        objTeamSettings.SaveGlobalSettings(1)

        ' Declining the question, or any mode but 0 or 1, leaves before the SharePoint push while
        ' the two saves above still stand.
        If objTeamSettings.intProblemDropDownAutoUpdateChoiceFields = 1 Then
            If MsgBox("Do you want to update the problem category and type drop down lists in all the mapped SharePoint Lists?", vbYesNo + vbQuestion, "Team Issue Tracker Admin Process") <> vbYes Then Exit Sub
        ElseIf objTeamSettings.intProblemDropDownAutoUpdateChoiceFields <> 0 Then
            Exit Sub
        End If
        ' Categories are pushed before types, each by its own call.
        objTeamSettings.UpdateChoiceListsToSharePoint(cTeamSettings.CHOICE_UPDATE.ProblemCategory)
        objTeamSettings.UpdateChoiceListsToSharePoint(cTeamSettings.CHOICE_UPDATE.ProblemType)
PROC_EXIT:
        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ListManager.subSaveSettings")
    End Sub


    ''' <summary>
    ''' The grids are filled from objTeamSettings each time the form loads.
    ''' </summary>
    Private Sub frmListManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subSetCaptions()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' subSendMessage runs once subSaveSettings returns, whether or not the SharePoint push was
        ' made or an error was reported there.
        subSaveSettings()
        subSendMessage(SaveSettings)
        Me.Close()
    End Sub

    Private Sub fpsCategories_KeyUpEvent(ByVal sender As Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_KeyUpEvent) Handles fpsCategories.KeyUpEvent
        ' Every key release is passed on, and DeleteRows acts only on Delete.
        DeleteRows(e.keyCode, fpsCategories)
    End Sub

    Private Sub fpsTypes_KeyUpEvent(ByVal sender As Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_KeyUpEvent) Handles fpsTypes.KeyUpEvent
        DeleteRows(e.keyCode, fpsTypes)
    End Sub

    ''' <summary>
    ''' Widths are shared out again on each resize, so the visible columns keep filling both grids.
    ''' </summary>
    Private Sub frmListManager_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        subResizeSpreadSheet(fpsCategories)
        subResizeSpreadSheet(fpsTypes)
    End Sub
End Class
