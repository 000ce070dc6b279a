' Builds and saves the field mapping between Outlook item properties and the columns of one
' SharePoint list, shown in a three-column spreadsheet grid (FPS) of Outlook field, data type and
' SharePoint field. LoadForm fills columns 1 and 2 from a temporary mail item's properties plus
' fixed issue-tracking fields. LoadSPList then reads the list's editable fields into
' objListFields, gives every row of column 3 a drop-down and, on a first load, writes the saved
' captions back from ConfigureListSetting.Mappings. The list identity lives in tCaseListSiteURL,
' tCaseListName and tCaseListGUID, and LoadCommonMappingDialog, SelectSiteList and cmdClearApp
' change it. cmdSave turns the grid back into a cMappings keyed by Outlook field, checks it for
' shared targets, missing mandatory fields and a unique prefix, then stores it in
' CommonConfiguredLists and the team settings, while the objSharePoint connection made by
' LoadSPList is reused by the helpers that change the list schema.
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports AxFPUSpreadADO
Imports FPUSpreadADO
Imports System.Xml
Imports System.ComponentModel

Public Class fCommonMappings
    ''' <summary>
    ''' SharePoint fields of the current list that the grid can map to, keyed by internal name. Only
    ''' LoadSPList fills it, and it stays Nothing until a list has loaded, in which case
    ''' ApplyMappings exits at once. The grid shows captions, and GetSharePointFieldName turns a
    ''' caption back into the key.
    ''' </summary>
    Dim objListFields As cSharePointFields


    ''' <summary>
    ''' Mappings built by the last cmdSave, keyed by trimmed Outlook field name; cmdExit sets it to
    ''' Nothing and cmdClearApp replaces it with an empty cMappings.
    ''' </summary>
    Public objMappings As cMappings
    ''' <summary>
    ''' Configured-list entry being edited. LoadForm reads the list identity and prefix from it, so
    ''' it has to be assigned before LoadForm runs; cmdSave writes the new values into it and stores
    ''' it in CommonConfiguredLists.
    ''' </summary>
    Public ConfigureListSetting As cConfiguredList

    ''' <summary>
    ''' Identity of the list shown in the grid. Wherever a list reference is built from these, a
    ''' non-empty GUID is used in place of the list name.
    ''' </summary>
    Public tCaseListSiteURL As String
    Public tCaseListName As String
    Public tCaseListGUID As String


    ''' <summary>
    ''' Default Outlook folder chosen from DefaultFolderMode in LoadForm; LoadFields reads its
    ''' default item type to decide whether an HTMLBody row is offered.
    ''' </summary>
    Private objFolder As Outlook.MAPIFolder
    ''' <summary>
    ''' Blanks the SharePoint column of every data row, so a newly chosen list starts without the
    ''' captions of the previous one; the Outlook field and data type columns stay as they are.
    ''' </summary>
    Private Sub ResetGrids()
        On Error GoTo ErrorHandler
        Dim intRowCounter As Integer
        For intRowCounter = 1 To FPS.DataRowCnt
            Call FPS.SetText(3, intRowCounter, "")
        Next
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Sub
    ''' <summary>
    ''' Connects to the given list, keeps its editable fields in objListFields and fills the grid's
    ''' SharePoint column from them. It returns False when the connection fails, when the list
    ''' reports no fields, or when an error reaches the handler, and True once fields were read.
    ''' blnReload is passed on to ApplyMappings: False on a first load, so saved mappings are
    ''' written into the grid, and True after a field was added, so the user's current picks stay.
    ''' </summary>
    Private Function LoadSPList(ByVal strURL As String, ByVal strListName As String, ByVal strListGUID As String, Optional ByVal blnReload As Boolean = False) As Boolean
        Dim dicTemp As Dictionary(Of String, XmlNode)
        Dim strListRef As String
        Dim blnSPConnect As Boolean
        Dim xFieldNode As XmlNode
        Dim objField As cSharePointField

        blnSPConnect = True


        ' The new connection replaces the shared objSharePoint, which
        ' UpdateSharePointCaseFieldSchemaSP and AddNewFieldToSharePointList reuse instead of
        ' connecting again.
        objSharePoint = New cSharePointConnection
        With objSharePoint
            .ServerPath = strURL
            .ListName = strListName
            .ListGUID = strListGUID
        End With

        If strListGUID <> "" Then
            strListRef = strListGUID
        Else
            strListRef = strListName
        End If

        ' A failed connection returns False before any grid change, so objListFields and column 3
        ' keep what they held.
        blnSPConnect = objSharePoint.ConnectLists(False)
        If blnSPConnect = False Then
            LoadSPList = False
            Exit Function
        End If

        'get all the fields from the list
        On Error GoTo ErrorHandler
        ' Errors are routed to the shared handler only from this point on, so a failure while
        ' connecting above reaches the caller instead.
        dicTemp = objSharePoint.GetListFields(strListRef, True)


        ' An empty result is taken to mean the list no longer exists. The warning names the path
        ' still in the text box, the box is then cleared, and the previous objListFields stays in
        ' place.
        If dicTemp.Count > 0 Then
            LoadSPList = True
            objListFields = New cSharePointFields
            For Each xFieldNode In dicTemp.Values()
                objField = New cSharePointField
                Call objField.FromXML(xFieldNode)

                ' Only fields a user can fill are offered. A field is dropped when it is hidden,
                ' read-only or without a caption, when it is named ContentType or captioned
                ' Version, or when its type is Computed or Calculated. For example, a visible,
                ' writable Text field captioned Issue Title passes every test.
                If (objField.Hidden = False And objField.bReadOnly = False) Then
                    If objField.Caption <> "" Then 'exclude empty caption field
                        If objField.Name <> "ContentType" And objField.Caption <> "Version" And objField.FieldType <> "Computed" And objField.FieldType <> "Calculated" Then
                            ' If two field nodes share an internal name, the first one read is
                            ' kept.
                            If objListFields.dicList.ContainsKey(objField.Name) = False Then
                                objListFields.dicList.Add(objField.Name, objField)
                            End If
                        End If
                    End If
                End If
            Next

            ' The drop-downs of column 3 are built only after objListFields is complete, because
            ' every row's list is drawn from it.
            Call ApplyMappings(blnReload)


        Else

            lblWarning.Text = "It seems the SharePoint list '" & txtSharePointListURL.Text & "' does not exist. Try to specify a new SharePoint list"
            txtSharePointListURL.Text = ""
            LoadSPList = False

        End If
        dicTemp.Clear()
        dicTemp = Nothing
        objField = Nothing

        Exit Function

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Exit Function

    End Function
    ''' <summary>
    ''' Gives each grid row a SharePoint drop-down, which ToDropDownList filters for that row from
    ''' its Outlook data type and field name. On a first load (blnReload False) it also locks the
    ''' Outlook field and data type columns and writes the saved mappings of ConfigureListSetting
    ''' into column 3. On a reload these steps are skipped, so what the user has picked stays in the
    ''' grid. It does nothing while objListFields is Nothing or empty.
    ''' </summary>
    Private Sub ApplyMappings(Optional ByVal blnReload As Boolean = False)
        'Used to apply the list of SharePoint fields to the field actions in the spreadsheet.

        Dim lngRowCnt As Long
        Dim objDataType As Object
        Dim objOutlookField As Object

        On Error GoTo ErrorHandler

        If objListFields Is Nothing Then Exit Sub

        If objListFields.dicList.Count > 0 Then
            For lngRowCnt = 1 To FPS.DataRowCnt


                With FPS
                    ' Col and Row select the cell whose TypeComboBoxList is set below, so each
                    ' row's column 3 cell carries its own drop-down list.
                    .Col = 3
                    .Row = lngRowCnt
                    objDataType = Nothing
                    objOutlookField = Nothing

                    Call FPS.GetText(1, lngRowCnt, objOutlookField)

                    ' A row whose column 2 GetText call returns False gets no new drop-down list
                    ' and keeps whatever list it had.
                    If FPS.GetText(2, lngRowCnt, objDataType) = True Then
                        .TypeComboBoxList = objListFields.ToDropDownList(objDataType, objOutlookField)
                    End If
                End With
            Next

            If blnReload = False Then
                With FPS
                    .BackColorStyle = BackColorStyleConstants.BackColorStyleOverVertGridOnly

                    ' Locks columns 1 and 2 over rows 1 to MaxRows, so only the SharePoint column
                    ' can be edited.
                    Call LockCells(1, 2, 1, FPS.MaxRows, True)

                    ' The saved entry's mappings are used here, not the form's objMappings field.
                    ApplySelectedMapping(ConfigureListSetting.Mappings)
                End With
            End If

        End If

        Exit Sub

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Writes saved mappings into column 3. For each mapping it scans every data row and compares
    ''' the row's Outlook name with the mapping's Outlook field, ignoring case. When the mapped
    ''' internal name is still among objListFields, it shows that field's caption. A mapping whose
    ''' SharePoint field has left the list leaves its row blank. An Outlook name that appears in
    ''' several rows gets the caption in each of them. The parameter hides the form field of the
    ''' same name.
    ''' </summary>
    Private Sub ApplySelectedMapping(ByVal objMappings As cMappings)
        ' Used to apply the list of selected mappings to the field actions in the spreadsheet.
        '
        'Paramters:
        '----------
        'objMappings    : The current list of selected mapping fields.

        Dim objMap As cMapping
        Dim objSPFields As cSharePointField
        Dim lngRowCnt As Long
        Dim objOutlookName As Object


        On Error GoTo ErrorHandler

        For Each objMap In objMappings.dicList.Values

            For lngRowCnt = 1 To FPS.DataRowCnt
                objOutlookName = Nothing
                Call FPS.GetText(1, lngRowCnt, objOutlookName)
                ' Example: a mapping with Outlook field subject matches the row Subject; if its
                ' SharePoint field has internal name IssueTitle and caption Issue Title, that row
                ' shows Issue Title.
                If LCase(objOutlookName) = LCase(objMap.OutlookField) Then
                    If objListFields.dicList.ContainsKey(objMap.SharePointField) Then
                        objSPFields = objListFields.dicList.Item(objMap.SharePointField)
                        Call FPS.SetText(3, lngRowCnt, objSPFields.Caption)

                    End If

                End If
            Next

        Next
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets up the three grid columns. Headers go in row 0, column 2 is centred, and column 3
    ''' becomes a combo box so each of its cells can carry its own drop-down list. Units are twips,
    ''' which the widths set by GridResize are given in. LoadForm runs it before any rows are
    ''' loaded.
    ''' </summary>
    Private Sub subSetupGrid()
        'set up the basic specreadsheet
        On Error GoTo ErrorHandler

        Me.Text = "Team Settings : Fields Mapping"
        With FPS
            .FontName = "Tahoma"
            .UnitType = UnitTypeConstants.UnitTypeTwips
            .MaxCols = 3
            ' SetText addresses its cell directly; the Col assignment after it chooses the column
            ' that the next formatting properties apply to.
            Call .SetText(1, 0, "Outlook Field")
            .Col = 1
            Call .SetText(2, 0, "Data Type")
            .Col = 2
            .TypeHAlign = TypeHAlignConstants.TypeHAlignCenter
            Call .SetText(3, 0, "SharePoint Field")
            .Col = 3
            .CellType = CellTypeConstants.CellTypeComboBox
            .UserColAction = 1
        End With

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.subSetupGrid")
    End Sub
    ''' <summary>
    ''' Locks or unlocks the rectangle from Col and Row to col2 and row2 in one step. With BlockMode
    ''' on, the Lock value applies to the whole block, and switching BlockMode off afterwards keeps
    ''' later single-cell property settings from reaching the block.
    ''' </summary>
    Public Sub LockCells(ByVal Col As Long, ByVal col2 As Long, ByVal Row As Long, ByVal row2 As Long, ByVal celllock As Boolean)

        On Error GoTo ErrorHandler

        FPS.Col = Col
        FPS.Col2 = col2
        FPS.Row = Row
        FPS.Row2 = row2
        FPS.BlockMode = True
        FPS.Lock = celllock
        FPS.BlockMode = False
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LockCells")
    End Sub

    ''' <summary>
    ''' Closes without saving. The built mappings are dropped and the form is only hidden, so its
    ''' instance and grid are kept.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        objMappings = Nothing
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Sets one lookup field of an existing list item through an Update batch. It returns the
    ''' ows_ID attribute of the row in the response, or an empty string when the connection fails or
    ''' the response has no such attribute. The connection is set up by AssignSharePointPathAndName,
    ''' and the list name and GUID are read back from it. Example: strReportID 12, strName Category
    ''' and strvalue 3 produce a batch with Method ID 1 and Cmd Update that holds Field ID 12 and
    ''' the lookup field Category set to 3.
    ''' </summary>
    Public Function LoadLookUpSharePointField(ByVal strReportID As String, ByVal strName As String, ByVal strvalue As String) As String
        Dim strListName As String
        Dim strListGUID As String
        Dim strListRef As String
        Dim blnSPConnect As Boolean
        Dim objResults As XmlNode
        Dim objAttrib As XmlAttribute
        Dim strStatus As String
        Dim strXML As String

        strXML = ""

        strStatus = ""
        blnSPConnect = True

        objSharePoint = New cSharePointConnection
        Call AssignSharePointPathAndName(objSharePoint)

        blnSPConnect = objSharePoint.ConnectLists(False)
        If blnSPConnect = False Then
            Return ""
        End If

        strListName = objSharePoint.ListName
        strListGUID = objSharePoint.ListGUID

        If strListGUID <> "" Then
            strListRef = strListGUID
        Else
            strListRef = strListName
        End If

        On Error GoTo ErrorHandler

        If objSharePoint Is Nothing = False Then

            strXML = "<Method ID='1' Cmd='Update'>"
            strXML = strXML & "<Field Name='ID'>" & Security.SecurityElement.Escape(strReportID) & "</Field>"
            strXML = strXML & "<Field Name ='" & Security.SecurityElement.Escape(strName) & "' Type='Lookup'>" & Security.SecurityElement.Escape(strvalue) & "</Field>"
            strXML = strXML & "</Method>"
            ' The values are escaped, apostrophes included, so only the quotes of the markup are
            ' swapped for double quotes.
            strXML = Replace(strXML, "'", ControlChars.Quote)

            objResults = objSharePoint.UpdateListItems(strXML)

            If Not (objResults Is Nothing) Then
                If objResults.HasChildNodes = True Then
                    If objResults.FirstChild.HasChildNodes Then
                        ' The result is read from the attributes of the second child of the first
                        ' child node. A response with fewer children raises an error, and the
                        ' handler then ends the function without a value.
                        For Each objAttrib In objResults.FirstChild.ChildNodes(1).Attributes
                            If objAttrib.Name = "ows_ID" Then
                                strStatus = objAttrib.Value
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            Return strStatus

        End If
        objResults = Nothing
        objAttrib = Nothing

        Exit Function
ErrorHandler:
        ' The batch text is added to the error message, so the failing request can be seen.
        Call subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & strXML, Err.Number, Erl, "modSharePoint.LoadLookUpSharePointField")
        Exit Function
    End Function

    ''' <summary>
    ''' Validates and stores the mapping in a fixed order: the prefix, then building mappings from
    ''' the grid, then shared targets, then missing mandatory fields, then prefix uniqueness. The
    ''' first failure writes lblWarning and leaves the form open. Only when every check passes is
    ''' the entry placed in CommonConfiguredLists, saved to the team settings and pushed to
    ''' SharePoint choice fields, and the change announced before the form closes.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim lngRowCnt As Long
        Dim objMap As cMapping
        Dim objSpreadSheetFields As Object
        Dim objSpreadSheetMappings As Object
        Dim strDuplicateFields, strUnMappedFields As String

        On Error GoTo ErrorHandler

        ' A blank or all-space prefix stops the save before any mapping is built.
        If Trim(txtPrefix.Text) = "" Then
            lblWarning.Text = "The prefix code is a mandatory field, for tracking purposes. Please provide a unique code of 5 or less characters."
            Exit Sub

        End If


        'generate the mapping information
        objMappings = New cMappings

        ' Only rows with a SharePoint caption in column 3 become mappings. The caption is turned
        ' back into an internal name through objListFields. The trimmed Outlook name is the key,
        ' so a second row with the same Outlook name is ignored.
        For lngRowCnt = 1 To FPS.DataRowCnt

            objSpreadSheetMappings = Nothing
            Call FPS.GetText(3, lngRowCnt, objSpreadSheetMappings)
            If Trim(objSpreadSheetMappings) <> "" Then
                objSpreadSheetFields = Nothing
                Call FPS.GetText(1, lngRowCnt, objSpreadSheetFields)

                objMap = New cMapping
                With objMap
                    .OutlookField = Trim(objSpreadSheetFields)
                    .SharePointField = objListFields.GetSharePointFieldName(Trim(objSpreadSheetMappings))
                End With

                If objMappings.dicList.ContainsKey(objMap.OutlookField) = False Then
                    objMappings.dicList.Add(objMap.OutlookField, objMap)
                End If
            End If
        Next lngRowCnt
        'Check for duplicate fields from the spreadsheet
        '(e.g. Type and Subject cannot map to the same field)
        strDuplicateFields = DuplicateFields(objMappings)


        ' A shared-target message takes precedence over the mandatory-field check, so only one
        ' problem is reported per click.
        If strDuplicateFields <> "" Then
            lblWarning.Text = strDuplicateFields
        Else


            'check if all mandatory fields have been mapped
            strUnMappedFields = UnMappedFields(objMappings)
            If strUnMappedFields <> "" Then
                ' A comma means more than one name came back. Example: missing Subject and
                ' Resolved gives the heading line followed by Subject, Resolved, while missing
                ' only Due Date gives Due Date field is mandatory for mapping.
                If InStr(strUnMappedFields, ",") > 0 Then
                    strUnMappedFields = "The following fields are mandatory for mapping:" & vbCrLf & strUnMappedFields
                Else
                    strUnMappedFields = strUnMappedFields & " field is mandatory for mapping."
                End If
                lblWarning.Text = strUnMappedFields

            Else

                ' The entry's list identity, prefix and mappings are set before the uniqueness
                ' check. A rejected prefix still leaves these values in ConfigureListSetting,
                ' though nothing is added to CommonConfiguredLists or saved.
                With ConfigureListSetting
                    'be sure this setting is set to nothing
                    .strFolderPath = ""
                    .ListSiteURL = tCaseListSiteURL
                    .ListName = tCaseListName
                    .ListGUID = tCaseListGUID
                    .PrefixCode = Trim(txtPrefix.Text)
                    .Mappings = objMappings
                    ' SelectedKey is built from the site URL and list name, the same key that
                    ' LoadCommonMappingDialog and SelectSiteList look up, so saving the same list
                    ' again replaces its entry instead of adding one.
                    SelectedKey = GetKeyName(tCaseListSiteURL, tCaseListName)
                    If CommonConfiguredLists.IsUniquePrefixCode(.PrefixCode, SelectedKey) = False Then
                        lblWarning.Text = "This prefix code '" & Trim(txtPrefix.Text) & "' has already been defined for another configured SharePoint List!" & vbCrLf & vbCrLf & _
                            "Please specify a unique prefix code to continue."
                        Exit Sub
                    End If


                    If CommonConfiguredLists.DicList.ContainsKey(SelectedKey) = False Then
                        CommonConfiguredLists.DicList.Add(SelectedKey, ConfigureListSetting)
                    Else
                        CommonConfiguredLists.DicList.Item(SelectedKey) = ConfigureListSetting
                    End If

                    ' The saved entry also becomes objSelectedConfigureList before the whole
                    ' CommonConfiguredLists collection is written to the team settings and the
                    ' choice fields are updated on SharePoint.
                    objSelectedConfigureList = ConfigureListSetting
                    Call SaveConfiguredListsToSharePointSettings(DefaultFolderMode, CommonConfiguredLists)
                    Call AddUpdateChoiceItems()

                    Call subSendMessage(enMessagingMode.MappingFieldsSaved) 'fire event to let client code knows the folder has been setup

                End With

                ' Errors while disposing are skipped and cleared; by then the form is closed and
                ' the mapping saved.
                Close()
                On Error Resume Next
                Me.Dispose()

                Err.Clear()

            End If

        End If

        Exit Sub

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.cmdSave.Click")
        Exit Sub

    End Sub
    ''' <summary>
    ''' Lists the mandatory Outlook fields that have no mapping, in a fixed order and comma
    ''' separated, or returns an empty string when all are mapped. The keys checked are the same
    ''' thirteen names IsMandatoryFields treats as mandatory. The returned text uses display names:
    ''' for example, ProblemCategory is reported as Problem Category and SenderCompanyName as Sender
    ''' Company.
    ''' </summary>
    Public Function UnMappedFields(ByVal objMappings As cMappings) As String
        Dim objMap As cMapping
        Dim strMissingFields As String

        On Error GoTo ErrorHandler
        strMissingFields = ""
        If objMappings.dicList.ContainsKey("Subject") = False Then
            strMissingFields = "Subject"
        End If

        If objMappings.dicList.ContainsKey("ProblemCategory") = False Then
            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Problem Category"
            Else
                strMissingFields = "Problem Category"

            End If
        End If

        If objMappings.dicList.ContainsKey("ProblemType") = False Then
            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Problem Type"
            Else
                strMissingFields = "Problem Type"

            End If
        End If

        If objMappings.dicList.ContainsKey("ProblemStatus") = False Then
            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Problem Status"
            Else
                strMissingFields = "Problem Status"

            End If
        End If


        If objMappings.dicList.ContainsKey("DueDate") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Due Date"
            Else
                strMissingFields = "Due Date"

            End If
        End If

        If objMappings.dicList.ContainsKey("SenderName") = False Then
            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Sender Name"
            Else
                strMissingFields = "Sender Name"

            End If
        End If

        If objMappings.dicList.ContainsKey("SenderEmailAddress") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Sender Email Address"
            Else
                strMissingFields = "Sender Email Address"

            End If
        End If

        If objMappings.dicList.ContainsKey("SenderContactNumber") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Sender Contact Number"
            Else
                strMissingFields = "Sender Contact Number"

            End If
        End If


        If objMappings.dicList.ContainsKey("SenderCompanyName") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Sender Company"
            Else
                strMissingFields = "Sender Company"

            End If
        End If


        If objMappings.dicList.ContainsKey("AssignTo") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Assign To"
            Else
                strMissingFields = "Assign To"

            End If
        End If

        If objMappings.dicList.ContainsKey("HTMLBody") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", HTMLBody"
            Else
                strMissingFields = "HTMLBody"

            End If
        End If


        If objMappings.dicList.ContainsKey("Resolved") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Resolved"
            Else
                strMissingFields = "Resolved"

            End If
        End If


        If objMappings.dicList.ContainsKey("ResolvedDate") = False Then

            If strMissingFields <> "" Then
                strMissingFields = strMissingFields & ", Resolved Date"
            Else
                strMissingFields = "Resolved Date"

            End If
        End If


        Return strMissingFields
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.UnMappedFields")
        Exit Function
    End Function

    ''' <summary>
    ''' Serialises every configured list with ToStringValues and stores the text through
    ''' objTeamSettings under the setting name strTPS1.
    ''' </summary>
    Public Sub SaveConfiguredListsToSharePointSettings(ByVal intFolderMode As enDefaultFolderMode, ByVal CommonConfiguredLists As cConfiguredLists)
        On Error GoTo ErrorHandler
        objTeamSettings.SaveConfiguredList("strTPS1", CommonConfiguredLists.ToStringValues)

        Exit Sub

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.SaveConfiguredListsToSharePointSettings")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the same serialised text as SaveConfiguredListsToSharePointSettings, but to the
    ''' registry value ConfiguredListsMail.
    ''' </summary>
    Public Sub SaveConfiguredListsToRegistry(ByVal strSiteAndListPath As String, ByVal intFolderMode As enDefaultFolderMode, ByVal CommonConfiguredLists As cConfiguredLists)
        On Error GoTo ErrorHandler
        Call WriteSettingToRegistry("", "ConfiguredListsMail", CommonConfiguredLists.ToStringValues)

        Exit Sub

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.SaveConfiguredListsToRegistry")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs after the settings are saved and updates SharePoint field definitions for the mapped
    ''' rows. For a Choice row, the choice values that GetChoiceList returns for the Outlook field
    ''' are sent to the mapped choice field. For the HTMLBody row of Note type, the field schema is
    ''' updated, but only when intRetainImagesInSharePoint is non-zero. Rows without a SharePoint
    ''' caption are skipped, and the data type is compared as column 2 text.
    ''' </summary>
    Private Sub AddUpdateChoiceItems()

        Dim lngRowCnt As Long
        Dim objOutlookFieldsName As Object
        Dim objSharePointField As Object
        Dim objOutlookDataType As Object
        Dim objChoiceValues As Object
        Dim strSharePointChoiceField As String

        On Error GoTo ErrorHandler

        For lngRowCnt = 1 To FPS.DataRowCnt
            objSharePointField = Nothing
            Call FPS.GetText(3, lngRowCnt, objSharePointField)
            objOutlookDataType = Nothing
            Call FPS.GetText(2, lngRowCnt, objOutlookDataType)
            If Trim(objSharePointField) <> "" Then

                objOutlookFieldsName = Nothing
                Call FPS.GetText(1, lngRowCnt, objOutlookFieldsName)
                If CStr(objOutlookDataType) = "Choice" Then


                    ' The cell holds the caption, so the internal name is looked up for the field
                    ' reference while the caption itself is passed as the display name.
                    strSharePointChoiceField = objListFields.GetSharePointFieldName(Trim(objSharePointField))
                    objChoiceValues = GetChoiceList(objOutlookFieldsName)
                    populateFieldsToChoiceFieldSP(tCaseListSiteURL, tCaseListName, tCaseListGUID, strSharePointChoiceField, objSharePointField, objChoiceValues)
                ElseIf CStr(objOutlookDataType) = "Note" And CStr(objOutlookFieldsName) = "HTMLBody" Then
                    If objTeamSettings.intRetainImagesInSharePoint Then
                        strSharePointChoiceField = objListFields.GetSharePointFieldName(Trim(objSharePointField))
                        Call UpdateSharePointCaseFieldSchemaSP(strSharePointChoiceField, objSharePointField, objOutlookDataType)

                    End If
                End If

            End If

        Next

        Exit Sub

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.AddUpdateChoiceItems")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Reuses the shared objSharePoint when one exists; otherwise it first connects to the form's
    ''' current list and returns False if that fails. An error also yields False.
    ''' </summary>
    Public Function UpdateSharePointCaseFieldSchemaSP(ByVal strChoiceSPField As String, ByVal strChoiceDisplayName As String, ByVal strDataType As String) As Boolean
        Dim blnReturn As Boolean
        Dim blnTestConnect As Boolean

        On Error GoTo ErrorHandler
        blnTestConnect = True

        If objSharePoint Is Nothing Then
            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = tCaseListSiteURL
                .ListName = tCaseListName
                .ListGUID = tCaseListGUID
            End With

            blnTestConnect = objSharePoint.ConnectLists(False)
            If blnTestConnect = False Then
                blnReturn = False
                Exit Function
            End If
        End If

        On Error GoTo ErrorHandler
        If objSharePoint Is Nothing = False Then
            blnReturn = objSharePoint.UpdateSharePointCaseFieldSchema(strChoiceSPField, strChoiceDisplayName, strDataType)

        End If

        Return blnReturn

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.UpdateSharePointCaseFieldSchemaSP")
        Exit Function

    End Function

    ''' <summary>
    ''' Returns a message for the first pair of different Outlook fields mapped to one SharePoint
    ''' field for which GetDataType returns False, or an empty string. Several Outlook fields may
    ''' share a field for which GetDataType returns True. Every mapping is compared with every
    ''' other, and a mapping paired with itself passes because its Outlook fields are equal.
    ''' Example: Subject and ProblemType both mapped to a field giving False produce the message
    ''' with the outer loop's field named first.
    ''' </summary>
    Private Function DuplicateFields(ByVal objMappings As cMappings) As String
        Dim blnTextField As Boolean
        Dim strMessage As String
        Dim objMapOutlook As cMapping
        Dim objMapSharePoint As cMapping

        On Error GoTo ErrorHandler
        strMessage = ""

        'Check if the mapped field is a singled text field.
        'or otherwise
        '1= more than 1 outlook field cannot be mapped to a singled SharePoint unless it is a note field,
        '2= if user is mapping a singled SharePoint field that has been used
        blnTextField = False
        For Each objMapSharePoint In objMappings.dicList.Values
            blnTextField = objListFields.GetDataType(objMapSharePoint.SharePointField)

            For Each objMapOutlook In objMappings.dicList.Values

                If blnTextField = False And objMapSharePoint.SharePointField = objMapOutlook.SharePointField Then
                    If objMapOutlook.OutlookField <> objMapSharePoint.OutlookField Then
                        strMessage = "'" & objMapSharePoint.OutlookField & "' and '" & objMapOutlook.OutlookField & "' cannot be mapped to the same SharePoint field." & vbCrLf & _
                            "You can map multiple Outlook fields to a single SharePoint field having a note data type (eg. description field) only!"

                        ' Leaves both loops at the first conflict, so only one pair is reported.
                        GoTo ExitProc
                    End If

                End If
            Next
        Next
ExitProc:
        Return strMessage
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.DuplicateFields")
        Exit Function

    End Function
    ''' <summary>
    ''' Handles a pick in the grid's drop-downs, and only the [NEW LIST FIELD] entry triggers any
    ''' action. The user is asked for a name, and a field of the SharePoint type matching the row's
    ''' Outlook data type is created. The list is then reloaded with blnReload True, so other rows
    ''' keep their picks and gain the new field in their lists, and the cell shows the new name. An
    ''' empty name, which InputBox also returns on Cancel, blanks the cell; when creation fails the
    ''' cell is left as it is.
    ''' </summary>
    Private Sub FPS_ComboSelChange(ByVal sender As System.Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_ComboSelChangeEvent) Handles FPS.ComboSelChange
        'Add successive field to the table
        On Error GoTo ErrorHandler

        Dim objFieldName As Object
        Dim strNewFieldNameAdded As String
        Dim objDataType As Object
        Dim strXMLDataType As String

        objFieldName = Nothing
        Call FPS.GetText(e.col, e.row, objFieldName)
        objDataType = Nothing
        Call FPS.GetText(2, e.row, objDataType)


        strXMLDataType = GetEquivalentSharePointDataType(objDataType)

        If CStr(objFieldName) = "[NEW LIST FIELD]" Then

            ' TopMost is turned off while the InputBox is shown, so the prompt can appear above
            ' this form, and is turned back on afterwards.
            Me.TopMost = False
            strNewFieldNameAdded = InputBox("Specify a unique name for the new field!", "Field Name")
            objFieldName = ""
            Me.TopMost = True

            If strNewFieldNameAdded <> "" Then
                objFieldName = strNewFieldNameAdded
                If AddNewFieldToSharePointList(strNewFieldNameAdded, strXMLDataType) Then
                    Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, True)
                    Call FPS.SetText(e.col, e.row, objFieldName)
                End If
            Else
                Call FPS.SetText(e.col, e.row, objFieldName)
            End If

        End If
ExitProc:

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.FPS_ComboSelChange")
        ' Resume clears the error state and leaves through ExitProc.
        Resume ExitProc
    End Sub

    ''' <summary>
    ''' Adds one field of strDataType to the current list through the shared connection, creating
    ''' and connecting one first if none exists. It returns False when connecting fails or an error
    ''' occurs, and otherwise whatever AddSingleField returns.
    ''' </summary>
    Public Function AddNewFieldToSharePointList(ByVal strFieldName As String, ByVal strDataType As String) As Boolean
        Dim blnReturn As Boolean
        Dim blnTestConnect As Boolean
        On Error GoTo ErrorHandler

        blnTestConnect = True

        If objSharePoint Is Nothing Then
            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = tCaseListSiteURL
                .ListName = tCaseListName
                .ListGUID = tCaseListGUID

            End With

            blnTestConnect = objSharePoint.ConnectLists(False)
            If blnTestConnect = False Then
                blnReturn = False
                Exit Function
            End If
        End If

        On Error GoTo ErrorHandler

        If objSharePoint Is Nothing = False Then
            blnReturn = objSharePoint.AddSingleField(strFieldName, strDataType)
        End If

        Return blnReturn

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.AddNewFieldToSharePointList")
        Exit Function
    End Function
    ''' <summary>
    ''' Opens the mapping for a list given by the caller, as SelectSiteList does for a picked one,
    ''' and does nothing unless both URL and name are non-empty. The entry edited becomes the saved
    ''' one for the key built from URL and name when that exists; otherwise it is
    ''' ConfigureListSetting with empty mappings. Column 3 is cleared before LoadSPList runs with
    ''' blnReload False, so the saved captions go into a blank column; the form then grows to 580
    ''' high and is centred vertically.
    ''' </summary>
    Public Sub LoadCommonMappingDialog(ByVal strListURL As String, ByVal strListName As String, ByVal strListGUID As String)

        On Error GoTo ErrorHandler
        If strListURL <> "" And strListName <> "" Then
            tCaseListSiteURL = strListURL
            tCaseListName = strListName
            tCaseListGUID = strListGUID

            ' The text box shows the site URL after fncClearEndSlash, then /Lists/, then the list
            ' name; ResizeEnd treats a non-empty path here as a chosen list.
            txtSharePointListURL.Text = fncClearEndSlash(strListURL) & "/Lists/" & strListName
            lblWarning.Text = "Now configure fields mapping between Outlook and SharePoint"

            FPS.Visible = True
            showProgressDialog()

            If ConfigureListSetting Is Nothing Then
                ConfigureListSetting = New cConfiguredList
            End If
            ConfigureListSetting.Mappings = New cMappings

            Dim strKey As String
            strKey = GetKeyName(tCaseListSiteURL, tCaseListName)
            If CommonConfiguredLists.DicList.ContainsKey(strKey) = True Then
                ConfigureListSetting = CommonConfiguredLists.DicList(strKey)
            End If
            ResetGrids()

            Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)

            EndProgressDialog()

            cmdSave.Enabled = True
            MaximizeBox = True

            Me.Height = 580

            On Error Resume Next
            ' Errors while positioning are skipped and cleared. Example: a working area 1040 high
            ' and a form 580 high give Top = (1040 - 580) / 2 = 230.
            Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

            Err.Clear()
        End If
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.LoadCommonMappingDialog")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the list chooser modally and, when a site and list come back, makes that list current.
    ''' The grid is reloaded only when the new path differs from the old one, ignoring case, so
    ''' picking the same list again keeps the user's unsaved picks. It returns True when a list was
    ''' chosen. If this form is hidden at that point, it is then shown modally, and the function
    ''' returns only after the form closes.
    ''' </summary>
    Public Function SelectSiteList() As Boolean
        Dim blnReturn As Boolean
        On Error GoTo ErrorHandler

        Dim strListNameExisting As String
        Dim strListURLExisting As String
        Dim strListGUIDExisting As String
        Dim strPreviousListPath As String

        strPreviousListPath = ""
        If Trim(txtSharePointListURL.Text) <> "" Then
            strPreviousListPath = Trim(txtSharePointListURL.Text)
        End If

        Me.TopMost = False

        fChooseList = New fChooseSharePointList
        ' With an empty path, the chooser is told not to load saved list settings.
        If Trim(txtSharePointListURL.Text) = "" Then
            fChooseList.blnLoadSavedListSettings = False
        End If
        fChooseList.ShowDialog()

        Me.TopMost = True
        ' From here on, any error is skipped and the next statement runs.
        On Error Resume Next

        If fChooseList Is Nothing = False Then
            strListURLExisting = fChooseList.SelectedSiteURL
            strListNameExisting = fChooseList.SelectedListName
            strListGUIDExisting = fChooseList.SelectedListGUID
            If strListURLExisting <> "" And strListNameExisting <> "" Then
                blnReturn = True

                tCaseListSiteURL = strListURLExisting
                tCaseListName = strListNameExisting
                tCaseListGUID = strListGUIDExisting

                txtSharePointListURL.Text = fncClearEndSlash(strListURLExisting) & "/Lists/" & strListNameExisting
                lblWarning.Text = "Now configure fields mapping between Outlook and SharePoint"

                FPS.Visible = True
                If LCase(strPreviousListPath) <> LCase(txtSharePointListURL.Text) Then
                    showProgressDialog()

                    ' A new entry starts empty, so the entry of the list shown before is left as it
                    ' was; it is replaced by the saved entry when the picked list is configured.
                    ConfigureListSetting = New cConfiguredList
                    ConfigureListSetting.Mappings = New cMappings

                    Dim strKey As String
                    strKey = GetKeyName(tCaseListSiteURL, tCaseListName)
                    If CommonConfiguredLists.DicList.ContainsKey(strKey) = True Then
                        ConfigureListSetting = CommonConfiguredLists.DicList(strKey)
                    End If
                    ResetGrids()

                    Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)

                    EndProgressDialog()

                    cmdSave.Enabled = True
                    MaximizeBox = True

                    Me.Height = 580

                    On Error Resume Next
                    Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

                    Err.Clear()
                End If
            Else
                blnReturn = False
            End If
            fChooseList.Close()
        End If

        On Error Resume Next

        ' The chooser reference is dropped whether or not a list was picked.
        fChooseList = Nothing
        Err.Clear()
        If Me.Visible = False And blnReturn = True Then
            Me.ShowDialog()
        End If


        Return blnReturn

ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSharePointMapping.SelectSiteList")
        Exit Function
    End Function

    Private Sub cmdSharePointListURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSharePointListURL.Click
        Call SelectSiteList()
    End Sub

    ''' <summary>
    ''' After a Yes answer, forgets the current list and its mappings and collapses the form to 285
    ''' high with Save disabled. Because the path text is then empty, ResizeEnd no longer enforces
    ''' the 500 minimum height.
    ''' </summary>
    Private Sub cmdClearApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearApp.Click
        Dim mbrAnswer As MsgBoxResult
        On Error GoTo ErrorHandler

        If txtSharePointListURL.Text <> "" Then
            mbrAnswer = MsgBox("Are you sure you want to reset the SharePoint list and the mapping information?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Team Issue Tracker Helper")


            If mbrAnswer = MsgBoxResult.Yes Then
                txtSharePointListURL.Text = ""
                tCaseListSiteURL = ""
                tCaseListName = ""
                tCaseListGUID = ""
                objMappings = New cMappings
                lblWarning.Text = ""
                cmdSave.Enabled = False
                MaximizeBox = False
                Me.Height = 285
            End If

        End If

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSharePointMapping.cmdSharePointListURL_Click")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Enforces a minimum width of 660 at all times and a minimum height of 500 only while a list
    ''' path is shown, so the collapsed 285-high form is allowed when no list is chosen.
    ''' </summary>
    Private Sub fCommonMappings_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        On Error Resume Next
        'trap minimum width/height
        If Me.Width < 660 Then
            Me.Width = 660
        End If

        If txtSharePointListURL.Text <> "" Then
            If Me.Height < 500 Then
                Me.Height = 500
            End If
        End If
        Err.Clear()
    End Sub


    ''' <summary>
    ''' Maps DefaultFolderMode to the matching default folder of the current Outlook namespace. Any
    ''' other mode gives Nothing, and LoadForm then loads no fields.
    ''' </summary>
    Private Function GetDefaultOutlookFolder() As Outlook.MAPIFolder
        Select Case DefaultFolderMode
            Case enDefaultFolderMode.MailFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)

            Case enDefaultFolderMode.AppointmentFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar)

            Case enDefaultFolderMode.TaskFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks)

            Case enDefaultFolderMode.JournalFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderJournal)

            Case enDefaultFolderMode.ContactFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        End Select
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the fixed text Mail Items whatever the folder mode.
    ''' </summary>
    Private Function GetFolderTypeName() As String
        Return "Mail Items"

    End Function

    ''' <summary>
    ''' Loads the form once ConfigureListSetting is assigned, and its order matters. The grid is set
    ''' up, the list identity is copied from the entry, and Outlook fields fill columns 1 and 2;
    ''' only then does LoadSPList fill column 3, because it works over the rows already loaded. With
    ''' no saved list, the form stays collapsed at 285 high with Save disabled. GridResize runs
    ''' last.
    ''' </summary>
    Public Sub LoadForm()
        On Error GoTo ErrorHandler

        Dim strSiteAndListPathExistConfig As String

        Call subSetupGrid()

        tCaseListSiteURL = ConfigureListSetting.ListSiteURL
        tCaseListName = ConfigureListSetting.ListName
        tCaseListGUID = ConfigureListSetting.ListGUID

        strSiteAndListPathExistConfig = Trim(ConfigureListSetting.ListSiteURL)

        If strSiteAndListPathExistConfig <> "" Then
            ' Uses the same path format that is shown after a list is chosen.
            strSiteAndListPathExistConfig = fncClearEndSlash(strSiteAndListPathExistConfig) & "/Lists/" & Trim(ConfigureListSetting.ListName)

        End If

        Call subSetupGrid()

        objFolder = GetDefaultOutlookFolder()

        On Error GoTo ErrorHandler
        If objFolder Is Nothing = False Then

            LoadFields()

            txtSharePointListURL.Text = strSiteAndListPathExistConfig
            txtPrefix.Text = ConfigureListSetting.PrefixCode
            If Trim(txtSharePointListURL.Text) <> "" Then
                ' The optional blnReload is left at False, so the saved mappings are applied.
                LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID)
            Else
                cmdSave.Enabled = False
                MaximizeBox = False
                Me.Height = 285
            End If
            EndProgressDialog()

        End If

        GridResize()
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LoadForm")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets column widths from the grid width: columns 1 and 3 get a sixth of it and column 2 a
    ''' twelfth, each multiplied by the screen's bits per pixel. Example: a width of 600 at 32 bits
    ''' per pixel gives 600 / 6 * 32 = 3200 for columns 1 and 3, and 1600 for column 2. Errors are
    ''' skipped.
    ''' </summary>
    Public Sub GridResize()
        'To dynamically size the spreadsheet to the size of the dialogbox
        On Error Resume Next
        With FPS
            .set_ColWidth(1, FPS.Width / 6 * Screen.PrimaryScreen.BitsPerPixel)
            .set_ColWidth(2, FPS.Width / 12 * Screen.PrimaryScreen.BitsPerPixel)
            .set_ColWidth(3, FPS.Width / 6 * Screen.PrimaryScreen.BitsPerPixel)
        End With
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Fills columns 1 and 2 with the Outlook fields that can be mapped. The fields are read from a
    ''' temporary mail item's ItemProperties, filtered by IsUnwantedFields and typed, and
    ''' AddBodyFields then adds the fixed fields. The result is written to the grid, sorted by name,
    ''' coloured and locked, and the temporary item is deleted at the end. HTMLBody is offered only
    ''' when the default folder holds mail or post items.
    ''' </summary>
    Public Sub LoadFields()
        Dim blnHTMLBody As Boolean
        Dim intItem As Integer
        Dim objCurrentItem As Object
        Dim objItemProperties As Outlook.ItemProperties
        Dim objItemProperty As Outlook.ItemProperty
        Dim objOutlookField As cOutlookField
        Dim objOutlookFields As cOutlookFields

        objCurrentItem = Nothing

        On Error GoTo ErrorHandler
        blnHTMLBody = False

        intItem = 0

        On Error GoTo ErrorHandler
        If Me.objFolder Is Nothing = False Then


            If Me.objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olMailItem Or _
                Me.objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olPostItem Then
                blnHTMLBody = True
            End If

            ' A mail item is created whatever the folder type; it serves only as a source of
            ' property names and types.
            objCurrentItem = oua.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)



            On Error GoTo ErrorHandler
            If objCurrentItem Is Nothing = False Then
                objItemProperties = objCurrentItem.ItemProperties
                If objItemProperties Is Nothing = False Then
                    If objItemProperties.Count > 0 Then

                        objOutlookFields = New cOutlookFields

                        For intItem = 0 To objItemProperties.Count - 1
                            Dim blnIsDateValue As Boolean
                            blnIsDateValue = False

                            objItemProperty = objItemProperties.Item(intItem)

                            If objItemProperty Is Nothing = False Then


                                If IsUnwantedFields(objItemProperty) = False Then
                                    objOutlookField = New cOutlookField
                                    With objOutlookField
                                        .FieldName = objItemProperty.Name
                                        ' Internal properties are kept only when
                                        ' IsDateFieldOutlookInternal accepts the name, and then
                                        ' always as olDateTime; other internal properties set
                                        ' blnIsDateValue and are skipped below. Non-internal
                                        ' properties keep their own type, except names
                                        ' IsChoiceDataType accepts, which become CHOICE_TYPE.
                                        If objItemProperty.Type = Outlook.OlUserPropertyType.olOutlookInternal Then
                                            If IsDateFieldOutlookInternal(objItemProperty.Name) Then
                                                .FieldType = Outlook.OlUserPropertyType.olDateTime
                                            Else
                                                blnIsDateValue = True
                                                .FieldType = objItemProperty.Type
                                            End If
                                        Else
                                            If IsChoiceDataType(objItemProperty.Name) Then
                                                ' Choice properties get the same CHOICE_TYPE that
                                                ' AddBodyFields gives ProblemCategory, ProblemType,
                                                ' ProblemStatus and the CL_ rows.
                                                .FieldType = CHOICE_TYPE
                                            Else
                                                .FieldType = objItemProperty.Type
                                            End If
                                        End If
                                        .SharePointField = ""
                                    End With

                                    If blnIsDateValue = False Then
                                        ' The first property of a given name is kept.
                                        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
                                            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
                                        End If
                                    End If
                                End If

                            End If

                        Next intItem

                        ' AddBodyFields runs after the item's properties have been read. Its fixed
                        ' entries are added only when the name is not already present, except
                        ' SenderName, which it always replaces.
                        Call AddBodyFields(objOutlookFields, blnHTMLBody)
                        If objOutlookFields.dicList.Count > 0 Then
                            ' ToArray fills the grid from row 1, column 1, and MaxRows is set to
                            ' the field count so no blank rows remain below.
                            FPS.SetArray(1, 1, objOutlookFields.ToArray)

                            FPS.MaxRows = objOutlookFields.dicList.Count
                        End If
                        ' Rows are sorted by column 1 before colouring and locking, and both of
                        ' those walk the rows in grid order.
                        Call SortCol(1)
                        FPS.BackColorStyle = BackColorStyleConstants.BackColorStyleOverVertGridOnly
                        With FPS
                            .Row = 1
                            .Row2 = objOutlookFields.dicList.Count
                            .Col = 1
                            .Col2 = 2
                            .BlockMode = True
                            .BlockMode = False

                        End With
                        Call LoadBackColorForGrid()

                        Call LockCells(1, 2, 1, FPS.MaxRows, True)

                    End If

                End If

                objOutlookFields = Nothing
                objItemProperties = Nothing
                ' Deletes the temporary mail item once its properties have been read.
                objCurrentItem.Delete()
                objCurrentItem = Nothing
            End If
        End If

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.Form_Load")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Colours columns 1 and 2 of each row by its Outlook name: MistyRose for mandatory names,
    ''' LightGreen for names starting with CL_, and Beige for all others. The mandatory test comes
    ''' first.
    ''' </summary>
    Private Sub LoadBackColorForGrid()
        'Set colour scheme to allow easier viewing
        'Mandatory fields= Red
        'Optional fields = Yellow

        Dim lngCount As Long
        Dim objField As Object
        On Error GoTo ErrorHandler

        For lngCount = 1 To FPS.DataRowCnt
            objField = Nothing
            If FPS.GetText(1, lngCount, objField) = True Then
                If CStr(objField) <> "" Then
                    With FPS
                        .Row = lngCount
                        .Col = 1
                        .Col2 = 2
                        .BlockMode = True
                        If IsMandatoryFields(objField) Then
                            .BackColor = Color.MistyRose

                        ElseIf IsCustomListFields(objField) Then
                            .BackColor = Color.LightGreen

                        Else
                            .BackColor = Color.Beige

                        End If

                        .BlockMode = False
                    End With
                End If
            End If
        Next
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LoadBackColorForGrid")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Case-insensitive test for the thirteen Outlook names that must be mapped; UnMappedFields
    ''' requires the same names.
    ''' </summary>
    Public Function IsMandatoryFields(ByVal strOutlookFieldName As String) As Boolean
        Dim strCheck As String


        strCheck = LCase(strOutlookFieldName)

        Select Case strCheck
            Case "problemcategory", "problemtype", "problemstatus", "subject", "htmlbody", "sendername", "senderemailaddress", _
                 "duedate", "assignto", "sendercontactnumber", "sendercompanyname", "resolved", "resolveddate"
                Return True

            Case Else
                Return False

        End Select


    End Function
    ''' <summary>
    ''' True when the name starts with CL_ in any case, as the custom-list rows added by
    ''' AddBodyFields do; for example, cl_Priority gives True. Names shorter than three characters
    ''' give False.
    ''' </summary>
    Public Function IsCustomListFields(ByVal strOutlookFieldName As String) As Boolean

        If Strings.Left(UCase(strOutlookFieldName), 3) = "CL_" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Case-insensitive test for the Outlook property names treated as choices; any other name
    ''' returns the function's default, False.
    ''' </summary>
    Public Function IsChoiceDataType(ByVal strOutlookProperty As String) As Boolean
        Dim strCheck As String

        strCheck = LCase(strOutlookProperty)

        Select Case strCheck
            Case "importance", "flagstatus", "flagicon", "sensitivity", "bodyformat", "busystatus", "downloadstate", "status" _
                , "meetingstatus", "netmeetingtype", "gender", "selectedmailingaddress", "delegationstate", "ownership", _
                "responsestatus", "recurrencestate"

                Return True

        End Select

    End Function
    ''' <summary>
    ''' Sorts all data rows across every column, so each row stays together, using column Col as the
    ''' key.
    ''' </summary>
    Public Sub SortCol(ByVal Col As Long)
        On Error GoTo ErrorHandler
        With FPS
            .Sort(1, 1, FPS.MaxCols, FPS.DataRowCnt, SortByConstants.SortByRow, Col, 1)

        End With

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.SortCol")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Adds the issue-tracking fields that a plain mail item lacks, with their grid types. Most are
    ''' added only when absent. SenderName is removed and added again, so its type always follows
    ''' intSharePointDataTypeForCaller: USER_TYPE for 0 and olText otherwise. Each custom list in
    ''' objTeamSettings.objCustomLists becomes a CL_ row of CHOICE_TYPE; for example, a list named
    ''' Priority gives CL_Priority. Body is always added as NOTE_TYPE, and HTMLBody only when
    ''' blnHTMLBody is True.
    ''' </summary>
    Private Sub AddBodyFields(ByRef objOutlookFields As cOutlookFields, Optional ByVal blnHTMLBody As Boolean = False)
        Dim objOutlookField As cOutlookField
        Dim objListSetting As cSingleList
        On Error GoTo ErrorHandler

        'Note: Mobile Phone and Senders Telephone Number fields removed as Telephone Number field is available.
        'Note: Company name field removed as Senders company name is available.
        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "SenderContactNumber"
            .FieldType = Outlook.OlUserPropertyType.olText
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "SenderCompanyName"
            .FieldType = Outlook.OlUserPropertyType.olText
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "ProblemCategory"
            .FieldType = CHOICE_TYPE
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "ProblemType"
            .FieldType = CHOICE_TYPE
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "ProblemStatus"
            .FieldType = CHOICE_TYPE
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        ' AssignTo gets USER_TYPE when intSharePointDataTypeForTechnician is 0, and olText
        ' otherwise.
        If objTeamSettings.intSharePointDataTypeForTechnician = 0 Then
            With objOutlookField
                .FieldName = "AssignTo"
                .FieldType = USER_TYPE
                .SharePointField = ""
            End With

        Else
            With objOutlookField
                .FieldName = "AssignTo"
                .FieldType = Outlook.OlUserPropertyType.olText
                .SharePointField = ""
            End With
        End If
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        If objTeamSettings.intSharePointDataTypeForCaller = 0 Then
            With objOutlookField
                .FieldName = "SenderName"
                .FieldType = USER_TYPE
                .SharePointField = ""
            End With

        Else
            With objOutlookField
                .FieldName = "SenderName"
                .FieldType = Outlook.OlUserPropertyType.olText
                .SharePointField = ""
            End With
        End If


        ' Replacing rather than skipping makes the type chosen from the setting take precedence
        ' over a SenderName read from the mail item.
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = True Then
            objOutlookFields.dicList.Remove(objOutlookField.FieldName)
        End If
        objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "DueDate"
            .FieldType = Outlook.OlUserPropertyType.olDateTime
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "Resolved"
            .FieldType = Outlook.OlUserPropertyType.olYesNo
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "ResolvedDate"
            .FieldType = Outlook.OlUserPropertyType.olDateTime
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        'add custom fields to the outlook fields
        For Each objListSetting In objTeamSettings.objCustomLists.DicList.Values
            objOutlookField = New cOutlookField
            With objOutlookField
                .FieldName = "CL_" & objListSetting.ListName
                .FieldType = CHOICE_TYPE
                .SharePointField = ""
            End With
            If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
                objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
            End If
        Next


        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "Body"
            .FieldType = NOTE_TYPE
            .SharePointField = ""
        End With
        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If


        If blnHTMLBody = True Then
            objOutlookField = New cOutlookField
            With objOutlookField
                .FieldName = "HTMLBody"
                .FieldType = NOTE_TYPE
                .SharePointField = ""
            End With
            If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
                objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
            End If
        End If


        objOutlookField = Nothing
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.AddBodyFields")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Decides whether an Outlook property is left out of the grid. The result starts as True, so a
    ''' property is excluded unless a rule keeps it, and an error before a match also leaves True.
    ''' Built-in properties are kept only when their lower-case name is a key of dicSupportFields;
    ''' user properties are kept unless they are of DateTime type.
    ''' </summary>
    Private Function IsUnwantedFields(ByVal objItemProperty As Outlook.ItemProperty) As Boolean
        On Error GoTo ErrorHandler
        IsUnwantedFields = True
        If objItemProperty.IsUserProperty = False Then
            If dicSupportFields.ContainsKey(LCase(objItemProperty.Name)) = True Then
                IsUnwantedFields = False
            End If
        Else
            If objItemProperty.Type <> Outlook.OlUserPropertyType.olDateTime Then
                IsUnwantedFields = False
            End If
        End If


        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.IsUnwantedFields")
        Exit Function
    End Function

    Private Sub txtPrefix_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrefix.KeyPress
        AllowOnlyAlphaNumericInTextBox(e.KeyChar)
    End Sub
End Class
