''' <summary>
''' Picks a SharePoint site and one of its lists. The caller reads SelectedSiteURL,
''' SelectedListName and SelectedListGUID after the dialog closes; all three are "" when it was
''' cancelled. With blnSelectSettingsList or blnManagerMode only the site is picked, the list being
''' the team settings list.
''' </summary>
Public Class fChooseSharePointList

    ''' <summary>
    ''' When set, the dialog opens on the site and list that the mapping dialog shows.
    ''' </summary>
    Public blnLoadSavedListSettings As Boolean = True
    Public blnSelectSettingsList As Boolean = False
    Public blnManagerMode As Boolean = False

    Public SelectedSiteURL As String = ""
    Public SelectedListName As String = ""
    Public SelectedListGUID As String = ""

    ''' <summary>
    ''' The site whose lists lvLists shows, and the list to select there.
    ''' </summary>
    Private strListsSiteURL As String = ""
    Private strSavedListName As String = ""

    Private Sub fChooseSharePointList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        txtSiteURL.Text = SelectedSiteURL
        If blnSelectSettingsList Or blnManagerMode Then
            Me.Text = "Team Settings : SharePoint Site"
            lblLists.Visible = False
            lvLists.Visible = False
            cmdConnect.Visible = False
            Me.Height = Me.Height - lvLists.Height
            lblWarning.Text = "Specify the SharePoint site where the Team Settings list is located, or is to be created, and click 'OK'."
        Else
            If blnLoadSavedListSettings And Not fCommonMappingDialog Is Nothing Then
                txtSiteURL.Text = fCommonMappingDialog.tCaseListSiteURL
                strSavedListName = fCommonMappingDialog.tCaseListName
            End If
            lblWarning.Text = "Specify the SharePoint site and click 'Connect' to list its lists."
        End If

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseSharePointList.Load")
    End Sub

    ''' <summary>
    ''' A site already given is connected to as soon as the dialog shows.
    ''' </summary>
    Private Sub fChooseSharePointList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If lvLists.Visible And Trim(txtSiteURL.Text) <> "" Then LoadLists()
    End Sub

    Private Sub cmdConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConnect.Click
        LoadLists()
    End Sub

    ''' <summary>
    ''' A connection to the site in txtSiteURL once the site answers; Nothing, with the reason shown,
    ''' when no URL is given or the site does not answer.
    ''' </summary>
    Private Function fncConnectedSite() As cSharePointConnection
        Dim objSP As New cSharePointConnection

        objSP.ServerPath = fncClearEndSlash(Trim(txtSiteURL.Text))
        If objSP.ServerPath = "" Then
            lblWarning.Text = "Please specify the URL of a SharePoint site."
            Return Nothing
        End If

        lblWarning.Text = "Please wait... connecting to site!"
        lblWarning.Refresh()
        If objSP.ConnectWebs(False) = False Then
            lblWarning.Text = "Could not connect to the SharePoint site '" & objSP.ServerPath & "'. Check the URL and try again."
            Return Nothing
        End If
        Return objSP
    End Function

    ''' <summary>
    ''' Connects to the site in txtSiteURL and shows its visible lists, each row's Tag holding the
    ''' list's GUID.
    ''' </summary>
    Private Sub LoadLists()
        Dim objSP As cSharePointConnection
        Dim objLists As XmlNode
        Dim objList As XmlNode
        Dim lvItem As ListViewItem

        On Error GoTo ErrorHandler

        lvLists.Items.Clear()
        strListsSiteURL = ""

        Me.Cursor = Cursors.WaitCursor
        objSP = fncConnectedSite()
        If objSP Is Nothing Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If objSP.ConnectLists(False) = False Then
            Me.Cursor = Cursors.Default
            lblWarning.Text = "Could not connect to the SharePoint site '" & objSP.ServerPath & "'. Check the URL and try again."
            Exit Sub
        End If

        objLists = objSP.objSOAPLists.GetListCollection()
        For Each objList In objLists.ChildNodes
            If objList.LocalName = "List" Then
                If UCase(objList.Attributes("Hidden")?.Value) <> "TRUE" Then
                    lvItem = lvLists.Items.Add(objList.Attributes("Title").Value)
                    lvItem.Tag = objList.Attributes("ID").Value
                    If LCase(lvItem.Text) = LCase(strSavedListName) Then lvItem.Selected = True
                End If
            End If
        Next
        strListsSiteURL = objSP.ServerPath

        Me.Cursor = Cursors.Default
        lblWarning.Text = "Select a list and click 'OK'."

        Exit Sub
ErrorHandler:
        Me.Cursor = Cursors.Default
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseSharePointList.LoadLists")
    End Sub

    ''' <summary>
    ''' Takes the chosen list, or in site-only mode the site once it answers, and closes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim objSP As cSharePointConnection

        On Error GoTo ErrorHandler

        If blnSelectSettingsList Or blnManagerMode Then
            objSP = fncConnectedSite()
            If objSP Is Nothing Then Exit Sub
            SelectedSiteURL = objSP.ServerPath
            SelectedListName = TTS_SETTINGS_LIST
            SelectedListGUID = ""
        Else
            If lvLists.SelectedItems.Count = 0 Then
                lblWarning.Text = "Please select a list of the site."
                Exit Sub
            End If
            SelectedSiteURL = strListsSiteURL
            SelectedListName = lvLists.SelectedItems(0).Text
            SelectedListGUID = CStr(lvLists.SelectedItems(0).Tag)
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseSharePointList.cmdOK_Click")
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing any way but OK leaves no selection.
    ''' </summary>
    Private Sub fChooseSharePointList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            SelectedSiteURL = ""
            SelectedListName = ""
            SelectedListGUID = ""
        End If
    End Sub

End Class
