' Shared state for an Outlook add-in: constants, public globals, enums and two helpers that build
' lowercase lookup keys, all reachable from any code in the project. Settings objects, SharePoint
' connection objects, form references and the caller and problem fields live here as module-level
' variables, so any code that reads them sees whatever another caller last assigned. The helpers
' only concatenate and lowercase strings, so equal inputs that differ just in letter case produce
' the same key.
Option Explicit On
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop.Outlook
Public Module mVariables

    'Module Const's
#Region "Constants"

    Public Const TEAM_SETTINGS As String = "Team Settings"

#Region "Token signifiers for new, updated, resolved SharePoint Items"
    Public Const strNewItemToken As String = "1000"
    Public Const strUpdatedItemToken As String = "2000"
    Public Const strResolvedItemToken As String = "3000"
#End Region

#Region "Published workflow related variables/constants"
    Public Const PUBLISHED_SITE As String = "TicketSite"
    Public Const PUBLISHED_LIST As String = "TicketList"
    Public Const PUBLISHED_ID As String = "TicketID"
#End Region

#End Region

    Public Function GetKeyName(ByVal strSiteURL As String, ByVal strListName As String)
        Return LCase(fncClearEndSlash(strSiteURL) & "/" & strListName)
    End Function

    Public Function GetKeyNameFolder(ByVal EntryID As String, ByVal SiteURL As String, ByVal Listname As String)
        Return LCase(EntryID & "-" & SiteURL & "-" & Listname)
    End Function

    'Global variables
    Public SelectedKey As String
    Public CommonConfiguredLists As cConfiguredLists
    Public objSelectedConfigureList As cConfiguredList
    Public objSharePoint As cSharePointConnection
    Public objMySettings As cMySettings
    Public objTeamSettings As cTeamSettings
    Public objSettingsDataSharePoint As cSharePointConnection

#Region "Client variable changes out of sink with version"
    Public Const APP_CODE As String = "TIT"
    Public objClientSettings As cGlobalSettings
#End Region

#Region "Automated Notification variables"
    Public strAutomatedNotificationSnippetEntry As String
#End Region

#Region "Values for delimiters used in the cConfiguredLists object's toString and fromString methods"
    Public Const RECORD_SEPARATOR As String = "#SEP#"
    Public Const CONFIGURED_LIST_SEPARATOR As String = "|"
    Public Const COLUMN_SEPARATOR As String = ";"
    Public Const ROW_SEPARATOR As String = ":"
    ''' <summary>
    ''' These spell out the same characters that COLUMN_SEPARATOR and ROW_SEPARATOR use.
    ''' </summary>
    Public Const SEMI_COLON_ENCODE = "&semicolon"
    Public Const COLON_ENCODE = "&colon"
#End Region

#Region "Outlook Item Message Class Definitions used in the Ribbon objects"
    Public Const OUT_OF_OFFICE_MESSAGE_CLASS As String = "IPM.Note.Rules.OofTemplate.Microsoft"
    Public Const TOOLBARNAME As String = "Team Issue Tracker Helper"
#End Region

#Region "variables"

    Public blnDisconnectedNetworkMessageDisplayed As Boolean

#Region "Forms"

    Public fChooseList As fChooseSharePointList
    Public fCommonList As fChooseCommonLists
    Public fCommonMappingDialog As fCommonMappings

#End Region

    Public objUISettings As cUISettings
#End Region

#Region "Property Types"
    Public Const NOTE_TYPE As Long = 1000000
    Public Const CHOICE_TYPE As Long = 2000000
    Public Const USER_TYPE As Long = 3000000
#End Region

#Region "Form variables"
    Public strCallerName As String = ""
    Public strCallerEmail As String = ""
    Public strCallerContactNumber As String = ""
    Public strCallerCompanyName As String = ""
    Public strProblemCategory As String = ""
    Public strProblemType As String = ""
    Public strProblemStatus As String = ""
    Public strAssignedTo As String = ""
    Public strAssignedToEmail As String = ""
    Public strDueDate As String = ""
    ''' <summary>
    ''' The New initializer builds one dictionary when the module is initialized, so every caller
    ''' adds to and reads from that single instance; its default comparer makes the keys
    ''' case-sensitive.
    ''' </summary>
    Public dicCustomFieldValues As New Dictionary(Of String, cNameValuePair)
#End Region

#Region "Progress Message Dialog"
    ''' <summary>
    ''' Built once by the module initializer, so every caller shows, updates and hides the same
    ''' dialog instance rather than a fresh one.
    ''' </summary>
    Public fProgressDialog As New frmProgressDialog
#End Region

    Public Enum enActionMode
        NewItem = 0
        UpdateItem = 1
        ResolvedItem = 2
        WholeFolder = 3
        AddToTicket = 4
        EmptyTicket = 5
    End Enum

    Public Enum enMessagingMode
        MappingFieldsSaved = 0
        AutomationSaved = 1
    End Enum

    ''' <summary>
    ''' con_INSERTORUPDATE is the list type with which cTeamSettings.SaveGlobalSettings saves the
    ''' templates (strTPS6).
    ''' </summary>
    Public Enum DBAction
        con_INSERTORUPDATE = 4
    End Enum

#Region "Flag for skipping batch processing counter"
    Public blnSkipBatchProcessing As Boolean = False
#End Region

    Public strRootFolderPath As String = ""
    Public strRootFolderName As String = ""
    Public RootFolderStoreID As String = ""

#Region "Default folder mode"
    Public RootFolderEntryID As String = ""
    Public Enum enDefaultFolderMode
        MailFolder = 0
        AppointmentFolder = 1
        TaskFolder = 2
        JournalFolder = 3
        ContactFolder = 4
    End Enum
    ''' <summary>
    ''' Starts as MailFolder because that member is 0, the default value of an unassigned enum
    ''' field.
    ''' </summary>
    Public DefaultFolderMode As enDefaultFolderMode
#End Region
End Module
