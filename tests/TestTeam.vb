Imports TeamIssueTrackerHelper

''' <summary>
''' What several test files need to set up a team, joined as the programs join it.
''' </summary>
Public Module TestTeam

#Region "Settings site and ticket lists"

    ''' <summary>
    ''' The columns of a ticket list made by fncNewTicketList: Outlook field, column display name,
    ''' SharePoint type. A display name with a space gets an internal name with _x0020_.
    ''' </summary>
    Public ReadOnly arrTicketColumns As String(,) = {
        {"Subject", "Title", ""},
        {"HTMLBody", "Description", "Note"},
        {"SenderName", "Caller", "Text"},
        {"SenderEmailAddress", "Caller Email", "Text"},
        {"SenderContactNumber", "Caller Phone", "Text"},
        {"SenderCompanyName", "Company", "Text"},
        {"ProblemCategory", "Category", "Choice"},
        {"ProblemType", "Problem Type", "Choice"},
        {"ProblemStatus", "Status", "Choice"},
        {"AssignTo", "Technician", "Text"},
        {"DueDate", "Due Date", "DateTime"},
        {"Resolved", "Resolved", "Boolean"},
        {"ResolvedDate", "Resolved Date", "DateTime"}}

    ''' <summary>
    ''' Saves strBaseURL &amp; strSite as the team's settings site, as the admin's data source screen
    ''' does, then syncs the team settings from it (the settings list and item are made on first
    ''' use) and reads the client settings from the registry cache, as the add-in does. The
    ''' stand-in keeps its sites for the whole run, so each test takes a site of its own.
    ''' </summary>
    Public Sub subUseSettingsSite(strBaseURL As String, strSite As String)
        objMySettings = New cMySettings
        objMySettings.SharePointSettingsSiteURL = strBaseURL & strSite
        objMySettings.SaveSettings()
        objTeamSettings = New cTeamSettings
        objSharePoint = Nothing
        SyncTeamSettingsFromSharePointList()
        objClientSettings = New cGlobalSettings
        objClientSettings.ReadGeneralSettings()
    End Sub

    ''' <summary>
    ''' Makes the ticket list strList on the site with the columns of arrTicketColumns, configures
    ''' it with every Outlook field mapped and the prefix code, saves the configured lists to the
    ''' settings item as the mapping dialog does, re-reads the client settings and selects the list.
    ''' Call subUseSettingsSite first. Returns the selected cConfiguredList.
    ''' </summary>
    Public Function fncNewTicketList(strBaseURL As String, strSite As String, strList As String, Optional strPrefix As String = "HD") As cConfiguredList
        Dim objSP As New cSharePointConnection
        Dim objList As New cConfiguredList
        Dim strFields As String = ""
        Dim strMappings As String = ""
        Dim intI As Integer

        objSP.ServerPath = strBaseURL & strSite
        objSP.ListName = strList
        objSP.ConnectLists(False)
        objSP.AddList("Tickets")
        For intI = 0 To arrTicketColumns.GetUpperBound(0)
            If arrTicketColumns(intI, 2) <> "" Then strFields &= NewFieldSP(arrTicketColumns(intI, 1), arrTicketColumns(intI, 2), intI)
            If strMappings <> "" Then strMappings &= ":"
            strMappings &= arrTicketColumns(intI, 0) & ";" & Replace(arrTicketColumns(intI, 1), " ", "_x0020_")
        Next
        objSP.AddNewFields(strFields)

        objList.ListSiteURL = objSP.ServerPath
        objList.ListName = strList
        objList.ListGUID = GetListGUID(objSP.GetListInfo("", strList, False))
        objList.PrefixCode = strPrefix
        objList.Mappings = New cMappings
        objList.Mappings.FromString(strMappings)
        objTeamSettings.objConfiguredListsMail.DicList.Add(GetKeyName(objList.ListSiteURL, strList), objList)
        objTeamSettings.SaveConfiguredList("strTPS1", objTeamSettings.objConfiguredListsMail.ToStringValues)

        objClientSettings = New cGlobalSettings
        objClientSettings.ReadGeneralSettings()
        objSelectedConfigureList = objClientSettings.GetCommonConfigureListFromKey(GetKeyName(objList.ListSiteURL, strList))
        objSharePoint = Nothing
        Return objSelectedConfigureList
    End Function

    ''' <summary>
    ''' The items of the selected ticket list, as rows of ows_ attributes.
    ''' </summary>
    Public Function fncTicketRows() As List(Of XmlNode)
        Dim objSP As New cSharePointConnection
        Dim lstRows As New List(Of XmlNode)
        AssignSharePointPathAndName(objSP)
        objSP.ConnectLists(False)
        For Each objRow As XmlNode In objSP.GetListItems("", "").ChildNodes(1).ChildNodes
            If TypeOf objRow Is XmlElement Then lstRows.Add(objRow)
        Next
        Return lstRows
    End Function

#End Region

#Region "Outlook"
    ''' <summary>
    ''' A mail received in the Inbox of this process's Outlook stand-in, from Carol Caller
    ''' (carol@example.com), with the HTML body and one file attached for each name given (its
    ''' content is its name).
    ''' </summary>
    Public Function fncOutlookMail(strSubject As String, strHTMLBody As String, ParamArray aryFiles() As String) As Microsoft.Office.Interop.Outlook.MailItem
        Dim ouiMail As Microsoft.Office.Interop.Outlook.MailItem
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "tit-mail-" & Guid.NewGuid().ToString("N"))
        subGetRootCurrent(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox)
        ouiMail = ounCurrNameSpace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox).Items.Add(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
        ouiMail.Subject = strSubject
        ouiMail.SenderName = "Carol Caller"
        ouiMail.SenderEmailAddress = "carol@example.com"
        ouiMail.HTMLBody = strHTMLBody
        ouiMail.ReceivedTime = Now
        IO.Directory.CreateDirectory(strFolder)
        For Each strFile As String In aryFiles
            IO.File.WriteAllText(IO.Path.Combine(strFolder, strFile), strFile)
            ouiMail.Attachments.Add(IO.Path.Combine(strFolder, strFile))
        Next
        ouiMail.Save()
        Return ouiMail
    End Function
#End Region

End Module
