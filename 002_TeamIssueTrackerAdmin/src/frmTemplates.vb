Imports FPUSpreadADO
Imports TeamIssueTrackerHelper

Public Class frmTemplates

    ''' <summary>
    ''' Working copy of the templates. objTeamSettings is only replaced in SaveGlobalSettings, so
    ''' closing through Exit discards every edit.
    ''' </summary>
    Private tmpMessageTemplates As cMessageTemplates

    ''' <summary>
    ''' Paired with TAGS_TICKETS_DESC by position: the nth keyword gets the nth description line, 16
    ''' of each. A trailing ";" would add an empty row.
    ''' </summary>
    Private Const TAGS_TICKETS As String = "TIT_TICKET_ID;" & _
                                            "TIT_CALLER_NAME;" & _
                                            "TIT_CALLER_EMAIL;" & _
                                            "TIT_CALLER_COMPANY;" & _
                                            "TIT_CALLER_CONTACT_NUMBER;" & _
                                            "TIT_TECHNICIAN;" & _
                                            "TIT_SUBJECT;" & _
                                            "TIT_BODY;" & _
                                            "TIT_PROBLEM_CATEGORY;" & _
                                            "TIT_PROBLEM_TYPE;" & _
                                            "TIT_PROBLEM_STATUS;" & _
                                            "TIT_DUE_DATE;" & _
                                            "TIT_TICKET_URL;" & _
                                            "TIT_RESOLVED;" & _
                                            "TIT_RESOLVED_DATE;" & _
                                            "TIT_GENERATED_DATE"
    ''' <summary>
    ''' Split on vbNewLine in PopulateList. It needs at least as many lines as there are keywords,
    ''' or the loop raises an error and the message box appears.
    ''' </summary>
    Private Const TAGS_TICKETS_DESC As String = "Unique Identification Number of the Ticket item" & vbNewLine & _
                                                  "Name of the Caller requesting Suport" & vbNewLine & _
                                                  "Email of the Caller requesting support" & vbNewLine & _
                                                  "Company name of the Caller" & vbNewLine & _
                                                  "Phone or Mobile number of the Caller" & vbNewLine & _
                                                  "Name of the Technician assigned to the Ticket" & vbNewLine & _
                                                  "Subject of the Ticket" & vbNewLine & _
                                                  "Body content of the Ticket Item" & vbNewLine & _
                                                  "Problem Category of the Ticket" & vbNewLine & _
                                                  "Problem Type of the Ticket" & vbNewLine & _
                                                  "Problem Status of the Ticket" & vbNewLine & _
                                                  "Due Date of the Ticket" & vbNewLine & _
                                                  "Full URL of the SharePoint Ticket item" & vbNewLine & _
                                                  "Resolved state of the Ticket item" & vbNewLine & _
                                                  "Date and time the Ticket was resolved" & vbNewLine & _
                                                  "Date and Time the Ticket was Generated"

    Public Sub subSetCaptions()
        '## 
        '   Arguments    : None
        '   Returns      : None
        '   Purpose      :   Procedure that will set all captions in the current language of the user

        On Error Resume Next

        '## Formats the Spread Item
        With fpsTags
            .MaxCols = 1
            .OperationMode = 2
            .RowHeadersShow = False
            ' Row 0 is the column header row.
            .SetText(1, 0, "Variable")
            .ColWidth(1) = fpsTags.Width - 65
        End With

        'Enable the Text to Column Tips instead of the Popup over the Cell
        fpsTags.TextTip = 2
        'Disable the Red Indicator on the TopRightCorner of the Cell that has a Cell Note attached to it
        fpsTags.CellNoteIndicator = 0

        EnabledFullConstant(1)

        'Clear Errors since some Errors may be pre-presented
        Err.Clear()
    End Sub

    Public Sub PopulateList(ByVal strKeywords As String, ByVal strKeywordsDescription As String)
        '## 
        '   Arguments    : ByVal strKeywords As String
        '                : ByVal strKeywordsDescription As String
        '   Returns      : None
        '   Purpose      :   Function that will Read the Semicolon Delimited list of Keywords in strKeywords
        '                    and Fill the fpsTags Spread Item with those Words
        Dim i, intNoOfItems As Integer
        Dim vArrDscr, vArrData As Object
        On Error GoTo PROC_ERR

        'Read the Array of Keywords in the strKeyWords String
        vArrData = Split(strKeywords, ";")

        ' Split returns a zero-based array, so the row count is UBound + 1. For example, 16
        ' keywords give UBound 15 and MaxRows 16.
        intNoOfItems = UBound(vArrData)
        'Resize the Spread Item based on the number of items in the array vArr
        fpsTags.MaxRows = intNoOfItems + 1
        'Clear the SPread Item
        fpsTags.ClearRange(0, 1, 1, 50, True)

        ' A UBound of 0 means a single keyword, so the whole string and the whole description go
        ' into row 1.
        If intNoOfItems > 0 Then
            'Read and add the Descriptions of the Keywords Values from strKeywordsDescription
            vArrDscr = Split(strKeywordsDescription, vbNewLine)

            fpsTags.Col = 1
            For i = LBound(vArrData) To UBound(vArrData)
                'Add the Keywords into the Col1 of the Spread
                fpsTags.SetText(1, i + 1, CStr(vArrData(i)))
                ' CellNote applies to the active cell, so Col and Row are set before it is
                ' assigned.
                fpsTags.Row = i + 1
                'Add the Description from the vArrDscr as a Cell Note in the Cell
                fpsTags.CellNote = vArrDscr(i)
            Next
        Else
            fpsTags.Col = 1
            fpsTags.SetText(1, 1, strKeywords)
            fpsTags.Row = 1
            fpsTags.CellNote = strKeywordsDescription
        End If

        Exit Sub
PROC_ERR:
        If Err.Number <> 0 Then
            ' Both lists are shown so a count mismatch between keywords and descriptions can be
            ' spotted.
            MsgBox(strKeywords & vbNewLine & _
                   strKeywordsDescription)
        End If
    End Sub

    Private Sub cmbTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTemplate.SelectedIndexChanged
        '## Event that will be fired when a selection is made to the cmbTemplate
        '## 
        '#   Arguments    : ByVal sender As System.Object
        '#                : ByVal e As System.EventArgs
        '#   Returns      : None
        '#   Purpose      : Event that will be fired when a selection is made, it will Load the Template based on the New Template Selected
        Dim strText As String

        On Error GoTo PROC_ERR

        ' Write the editor's contents back to the template that was showing before this selection.
        ' This must run before the subject is cleared and the new HTML is loaded, or those edits
        ' are lost.
        subSaveTemplate(HTMLEditor.Tag)


        txtSubject.Enabled = True

        'Clear Subject
        txtSubject.Text = ""

        Select Case cmbTemplate.SelectedIndex
            Case 0
                EnabledFullConstant(1)
                txtSubject.Text = tmpMessageTemplates.GetValue("NotifyCallerOnNewTicketSubject")
            Case 1
                EnabledFullConstant(1)
                txtSubject.Text = tmpMessageTemplates.GetValue("NotifyTechnicianOnTicketAssignmentSubject")
            Case 2
                EnabledFullConstant(2)
                txtSubject.Text = tmpMessageTemplates.GetValue("NotifyTechnicianOnReplyReceivedSubject")
            Case 3
                EnabledFullConstant(2)
                txtSubject.Text = tmpMessageTemplates.GetValue("NotifyUsersOnNewTicketSubject")
        End Select

        ' SelectedIndex must be a valid index into PRO_MESSAGETEMPLATE_DISPLAY. Any other value
        ' raises an error and goes to PROC_ERR.
        strText = tmpMessageTemplates.GetValue(PRO_MESSAGETEMPLATE_DISPLAY(cmbTemplate.SelectedIndex))

        HTMLEditor.HTML = strText
        HTMLEditor.Visible = True

        ' Record which template now fills the editor. Both the next selection change and
        ' SaveGlobalSettings use this index to decide where the edits are written. If loading
        ' fails before this line, the previous index stays.
        HTMLEditor.Tag = cmbTemplate.SelectedIndex

        Exit Sub
PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fTemplates.lstTemplates.Click")
    End Sub

    Private Sub fpsTags_KeyPressEvent(ByVal sender As Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_KeyPressEvent) Handles fpsTags.KeyPressEvent
        '## Event Procedure that is fired when a key is pressed in the Tags Spread Item
        '## 
        '#   Arguments    : sender - Standard
        '#                : e - Object that contains Key information
        '#   Returns      : None
        '#   Purpose      : Event Procedure to pressing Keys in the Spread Item

        'Do not Accept any Characters to be Entered into the Tags Spread Item
        e.keyAscii = 0
    End Sub

    Private Sub fpsTags_TextTipFetch(ByVal sender As Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_TextTipFetchEvent) Handles fpsTags.TextTipFetch
        '## Event Procedure that is fired when a Text Tip is requested on the Tags Spread Item
        '## 
        '#   Arguments    : sender - Standard
        '#                : e - Object that contains Information about the TextTipFetch Event
        '#   Returns      : None
        '#   Purpose      : Event Procedure to TextTipFetch Events in the Spread Item
        '#                   Displays the Cell Note after retrieving it from the Cell

        On Error Resume Next
        'Set the Col of the Cell where the Event was Fired
        fpsTags.Col = e.col
        'Set the Row of the Cell where the Event was Fired
        fpsTags.Row = e.row

        ' CellNote is read from the active cell, so Col and Row must be set from the event first.
        If fpsTags.IsFetchCellNote() = True Then
            If fpsTags.CellNote <> "" Then
                e.tipText = fpsTags.CellNote
                ' Allows multi-line tips so a long description can wrap.
                e.multiLine = 1
                e.tipWidth = 2500
                e.showTip = True
            End If
        End If

        Err.Clear()
    End Sub

    Public Sub subGetSettings()
        '## Procedure that is responsible for retrieving information from the Team Settings
        Dim x As Integer
        Dim strText As String
        Dim strTemplate As String

        On Error GoTo PROC_ERR

        tmpMessageTemplates = New cMessageTemplates
        ' The stored templates are loaded first, then subLoadDefaultTemplates is applied to the
        ' same object.
        tmpMessageTemplates.FromString(objTeamSettings.strNotificationTemplate1)
        'Load Templates
        subLoadDefaultTemplates(tmpMessageTemplates)

        For x = LBound(PRO_MESSAGETEMPLATE_DISPLAY) To UBound(PRO_MESSAGETEMPLATE_DISPLAY)
            strText = PRO_MESSAGETEMPLATE_DISPLAY(x)
            cmbTemplate.Items.Add(strText)
        Next

        'Clear if there are any other Tags
        HTMLEditor.Tag = ""
        ' Setting SelectedIndex fires cmbTemplate_SelectedIndexChanged; with the Tag empty it saves
        ' nothing, so the still empty editor does not overwrite the first template.
        cmbTemplate.SelectedIndex = 0
        'Load the Template for the Message Item from the working copy, defaults filled in
        strTemplate = tmpMessageTemplates.GetValue(PRO_MESSAGETEMPLATE_DISPLAY(0))

        HTMLEditor.HTML = strTemplate

        txtSubject.Text = tmpMessageTemplates.GetValue("NotifyCallerOnNewTicketSubject")

        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fTemplates.LoadSettings")
    End Sub
    ''' <summary>
    ''' Returns True once the settings have been written and False after an error.
    ''' </summary>
    Public Function SaveGlobalSettings() As Boolean
        '## Function that will Save all the Global Settings
        '## 
        '#   Arguments    : None
        '#   Returns      : True - If saved successfully
        '#                  False - If not saved
        '#   Purpose      : Method that will Save the Setting properties into the Database

        On Error GoTo PROC_ERR

        'Save the Templates
        subSaveTemplate(HTMLEditor.Tag)

        'Move the Templates From the Temp Variable to the Actual Global Variable
        objTeamSettings.MessageTemplates = tmpMessageTemplates

        objTeamSettings.SaveGlobalSettings(mVariables.DBAction.con_INSERTORUPDATE)
        Return True

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SaveGlobalSettings")
        Return False
    End Function
    Public Sub subSaveTemplate(ByVal strTemplate As String)
        'Save the Template
        Dim intTemplate As Integer
        Dim strTxt As String

        On Error GoTo PROC_ERR

        ' Tag is Nothing before the first selection and arrives here as "", so nothing is written.
        ' A non-numeric value or -1 (no selection) is skipped the same way.
        If strTemplate = "" Then Exit Sub
        If IsNumeric(strTemplate) = True Then
            intTemplate = CInt(strTemplate)
        Else
            Exit Sub
        End If

        If intTemplate = -1 Then Exit Sub

        ' The subject keys here must match the ones read in cmbTemplate_SelectedIndexChanged for
        ' the same index. Otherwise an edited subject is saved under one key and shown from
        ' another.
        Select Case intTemplate
            'New Ticket Autoresponse
            Case 0
                tmpMessageTemplates.SetValue("NotifyCallerOnNewTicketSubject", txtSubject.Text)
            'New Ticket Assignment Notification
            Case 1
                tmpMessageTemplates.SetValue("NotifyTechnicianOnTicketAssignmentSubject", txtSubject.Text)
            'New Reply Notification
            Case 2
                tmpMessageTemplates.SetValue("NotifyTechnicianOnReplyReceivedSubject", txtSubject.Text)
            Case 3
                tmpMessageTemplates.SetValue("NotifyUsersOnNewTicketSubject", txtSubject.Text)
        End Select

        strTxt = HTMLEditor.HTML

        ' The combo items were added in PRO_MESSAGETEMPLATE_DISPLAY order, so the combo index also
        ' selects the body key.
        tmpMessageTemplates.SetValue(PRO_MESSAGETEMPLATE_DISPLAY(intTemplate), strTxt)

        Exit Sub

PROC_ERR:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fTemplates.SaveTemplate")
    End Sub

    Private Sub EnabledFullConstant(ByVal intTemplate As Integer)
        'Populate the Tags Spread Item
        PopulateList(TAGS_TICKETS, TAGS_TICKETS_DESC)
        Err.Clear()
    End Sub

    Private Sub frmTemplates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '## Event Procedure that is fired on when the Form is Loaded
        '## 
        '#   Arguments    : sender - Calling Object
        '#                : e - Event Arguments
        '#   Returns      : None
        '#   Purpose      : Event Procedure on Form Load
        On Error Resume Next

        'Set the Captions in the current language
        subSetCaptions()
        'Retrieve the Data to Populate the Screen
        subGetSettings()

        Me.Text = "Team Settings : Email Templates"

        'Clear Errors since some Errors may be pre-presented
        Err.Clear()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The form closes whether this returns True or False.
        SaveGlobalSettings()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
