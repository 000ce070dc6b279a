' Starts the admin tool from its command-line argument, and goes straight to subEnd when there is
' none. Otherwise it finds the Outlook root folder, loads personal and team settings and shows a
' progress dialog. A number opens the matching eAdminSections form through subLoadSection. A
' MappingMode argument runs a loop of list-chooser and mapping dialogs that share state through
' SelectedKey and objSelectedConfigureList. Errors in either procedure go to
' subGlobalErrorHandler.
Imports Microsoft.Office.Interop
Imports TeamIssueTrackerHelper

Public Module modMain

    ''' <summary>
    ''' Holds the section last passed to subLoadSection.
    ''' </summary>
    Public iAdminSections As eAdminSections
    Public Const TOOLBARNAME As String = "Team Issue Tracker Admin Process"


    Public Sub Main()

        On Error GoTo ErrorHandler

        Dim iParams As Integer
        Dim blnFirstRun As Boolean
        Dim strCommand As String = ""

        Application.EnableVisualStyles()

        strCommand = Command()
        If strCommand <> "" Then

            subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
            objMySettings = New cMySettings
            objTeamSettings = New cTeamSettings

            objMySettings.ReadSettings()

            showProgressDialog()

            ' With no site URL the progress dialog is closed and only the SharePoint settings form
            ' is shown, and Main returns without reaching subEnd.
            If Trim(objMySettings.SharePointSettingsSiteURL) = "" Then

                blnFirstRun = True
                EndProgressDialog()
                subLoadSection(eAdminSections.SharePointSettingsList)
                Exit Sub

            End If

            If IsNumeric(strCommand) Then

                ' The number is cast straight to eAdminSections, so an argument of 4 opens
                ' frmListManager through the ProblemsList case.
                iParams = CInt(strCommand)

                If objTeamSettings.ReadSettingsData Then
                    objUISettings = New cUISettings
                    If blnFirstRun And iParams = 0 Then
                        'Keep thread flowing thru initialization
                    Else
                        EndProgressDialog()
                        subLoadSection(CType(iParams, eAdminSections))
                    End If
                End If

                ' Closes the progress dialog on every numeric path, including when
                ' ReadSettingsData returns False and no section opens.
                EndProgressDialog()

            Else

                'show common list form
                'get item from selection 
                'show list questions
                'show list mapping form

                Dim listSetting As New cConfiguredList
                ' Expected form is "MappingMode|path|storeID|entryID". Field 0 is ignored, and
                ' fewer than four fields raise an error that goes to ErrorHandler.
                If InStr(strCommand, "MappingMode") > 0 Then
                    Dim strArr As Object

                    strArr = Split(strCommand, "|")
                    strRootFolderPath = strArr(1)
                    RootFolderStoreID = strArr(2)
                    RootFolderEntryID = strArr(3)
                    LoadSupportFields()
                    objTeamSettings.ReadSettingsData()
' Each pass recreates the chooser and the configured-list objects, so nothing from the previous
' pass carries over.
dialogshow:
                    objSelectedConfigureList = New cConfiguredList
                    listSetting = New cConfiguredList
                    fCommonList = New fChooseCommonLists
                    EndProgressDialog()
                    fCommonList.ShowDialog()
                    ' An empty SelectedKey after the chooser closes ends the loop. NEW starts from
                    ' a blank cConfiguredList, and any other key loads the stored list.
                    If SelectedKey <> "" Then
                        fChooseList = New fChooseSharePointList

                        showProgressDialog()
                        If SelectedKey <> "NEW" Then
                            listSetting = objTeamSettings.GetCommonConfigureListFromKey(SelectedKey)
                            objSelectedConfigureList = listSetting
                        End If
                        fCommonMappingDialog = New fCommonMappings
                        fCommonMappingDialog.ConfigureListSetting = listSetting
                        fCommonMappingDialog.LoadForm()
                        EndProgressDialog()

                        If SelectedKey = "NEW" Then
                            ' For a new list the site and list are picked first. If SelectSiteList
                            ' returns False, the mapping dialog is hidden and released instead of
                            ' being shown.
                            If fCommonMappingDialog.SelectSiteList() = False Then
                                fCommonMappingDialog.Visible = False
                                fCommonMappingDialog = Nothing
                            End If
                        Else
                            fCommonMappingDialog.ShowDialog()
                        End If

                    End If

                    fCommonList = Nothing
                    ' SelectedKey is cleared before jumping back so that the next chooser pass
                    ' starts empty.
                    If SelectedKey <> "" Then
                        SelectedKey = ""
                        GoTo dialogshow
                    End If
                End If

            End If

        End If

        subEnd()

        Exit Sub

ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Admin.Main")

    End Sub

    ''' <summary>
    ''' Values match the numeric command-line argument. Numbers with no member, such as 2 or 3,
    ''' match no Case below and open no form.
    ''' </summary>
    Public Enum eAdminSections
        SharePointSettingsList = 0
        AdvancedSettings = 1
        ProblemsList = 4
        StausesList = 5
        CustomLists = 6
        TemplatesManager = 7
    End Enum

    Public Sub subLoadSection(ByVal iLocalAdminSections As eAdminSections)

        On Error GoTo ErrorHandler

        ' Stored before the form opens, so it holds the requested section while that form is
        ' showing.
        iAdminSections = iLocalAdminSections

        Select Case iLocalAdminSections
            Case eAdminSections.SharePointSettingsList
                frmManagerSettings.ShowDialog()

            Case eAdminSections.ProblemsList
                frmListManager.ShowDialog()

            Case eAdminSections.StausesList
                frmListStatuses.ShowDialog()

            Case eAdminSections.AdvancedSettings
                frmSettings.ShowDialog()

            Case eAdminSections.CustomLists
                frmCustomLists.ShowDialog()

            Case eAdminSections.TemplatesManager
                frmTemplates.ShowDialog()

        End Select

        Exit Sub

ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.subLoadSection")

    End Sub


End Module
