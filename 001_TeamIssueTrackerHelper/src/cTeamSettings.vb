' Keeps the team-wide settings of the issue tracker in one item of a SharePoint list and caches
' them in the registry. ReadSettingsData first has SetupSettingsDataList make sure the list and
' its item exist, then fetches the item by Title and sends each strTPS field to a target: strTPS0
' fills the flat public fields through objGeneralSettings, and strTPS1 to strTPS6 fill the list
' and template objects. Saving goes the other way: values are serialised into their strTPS field,
' sent as an Update batch for item SettingsItemID, and then copied to the registry. The
' UpdateChoice methods push the problem and custom list values into the choice fields of every
' configured mail list. Most methods use shared module-level objects such as
' objSettingsDataSharePoint, objMySettings, objSharePoint and objSelectedConfigureList.
Imports System.Xml
Imports Microsoft.Office.Interop
Public Class cTeamSettings

#Region "Variables"
    ''' <summary>
    ''' The flags are Integers, not Booleans. InitializeSettingsListData sets many of them to -1, so
    ''' code that reads them should not expect only 0 and 1.
    ''' </summary>
    Public intRetainAttachmentsInSharePoint As Integer = 0
    Public intRemoveAttachmentsFromOutlook As Integer = 0
    Public intUploadOutlookItemAsMSG As Integer = 0
    Public intRetainImagesInSharePoint As Integer = 0
    Public intAllowUntag As Integer = 1
    Public intAllowPreFillOnTicketFromMail As Integer = 1
    Public intAllowMarkResolved As Integer = 1
    Public intAllowOwnProblemCategoryTypeValue As Integer = 0
    Public intAllowOwnProblemStatusValue As Integer = 0
    Public intSharePointDataTypeForTechnician As Integer = 1
    Public intSharePointDataTypeForCaller As Integer = 1
    Public intOpenTicketInMode As Integer = 0
    Public intProblemDropDownAutoUpdateChoiceFields As Integer = 0
    Public intCustomDropDownAutoUpdateChoiceFields As Integer = 0
    ''' <summary>
    ''' The two thread colours are HTML-style hex strings. They round-trip through strTPS0 and the
    ''' registry as plain text.
    ''' </summary>
    Public strThreadColorFont As String = "#333333"
    Public strThreadColorBG As String = "#BBDDFF"
    Public intEmbedSharePointURLToOutlook As Integer = 0
    Public intAutoSyncSettingsAtOutlookStartup As Integer = 0
    Public intRemoveTickerURLFromOutgoingMail As Integer = 0
    Public intAddTechnicianFieldToOutlookView As Integer = 0
    Public intAccountOutgoingMails As Integer = 0
    Public strCommonAccount As String = ""
    Public intUseCommonAccountOnMailReply As Integer = 0
    Public intTrackIncomingMails As Integer = 1
    Public intTrackOutgoingMails As Integer = 1
    Public intNotifyTechnicianReplyReceived As Integer = 0
    Public intNotifyTechnicianWhenAssigned As Integer = 0
    Public intNotifyCallerNewTicket As Integer = 0
    ''' <summary>
    ''' This field has no initialiser, so it starts at the Integer default of 0.
    ''' InitializeSettingsListData does not seed it.
    ''' </summary>
    Public intDisableNotificationToCallerIfNoTechnicianAssigned As Integer
    Public intNotifyTheseUsersOnNewTicket As Integer = 0
    Public strNotifyTheseUsersOnNewTicket As String = ""
    ''' <summary>
    ''' SetupSettingsDataList sets this only when the list and item are present. Otherwise it keeps
    ''' the default Date value.
    ''' </summary>
    Public dtSettingsListCreatedDate As Date
    ''' <summary>
    ''' This is the item ID sent in every Update batch. UpdateSettingsDataItem separately checks for
    ''' a returned ID of "1", so changing this value alone makes every save report failure.
    ''' </summary>
    Public SettingsItemID As Long = 1
    ''' <summary>
    ''' When True, SetupSettingsDataList only looks for an existing list and item and never creates
    ''' either one.
    ''' </summary>
    Public blnClientMode As Boolean = False


    ''' <summary>
    ''' These hold the raw strTPS2 to strTPS4 text as last read. The parsed copies are kept in the
    ''' dictionaries below.
    ''' </summary>
    Public ProblemCategories As String
    Public ProblemTypes As String
    Public ProblemStatuses As String

    ''' <summary>
    ''' ReadSettingsData calls FromString on these three instances in place. The general settings,
    ''' configured lists, custom lists and templates are instead replaced with new objects on each
    ''' read.
    ''' </summary>
    Public dicProblemCategories As New cSingleList
    Public dicProblemTypes As New cProblemTypes
    Public dicProblemStatuses As New cSingleList

    Public strNotificationTemplate1 As String

    Public objCustomLists As New cCustomLists
    ''' <summary>
    ''' The constructor creates this object and fills it with default templates. ReadSettingsData
    ''' replaces it with a fresh instance whenever strTPS6 is read, and loads it only when the field
    ''' text is not empty.
    ''' </summary>
    Public MessageTemplates As cMessageTemplates

    ''' <summary>
    ''' These are the SharePoint lists set up for mail tracking, keyed by string. The choice-update
    ''' methods loop over them, the getters look up keys in them, and they are stored in strTPS1.
    ''' </summary>
    Public objConfiguredListsMail As New cConfiguredLists
    Public strConfiguredListsMail As String

    Public objGeneralSettings As New cGeneralSettings


#End Region


#Region "Initialize Settings Data in memory"
    ''' <summary>
    ''' Sets seed values for a freshly created settings item. SetupSettingsDataList calls it only
    ''' when it has just created the item, and always follows it with SaveInitialSettings, which
    ''' writes these values to strTPS0 and to the registry.
    ''' </summary>
    Private Sub InitializeSettingsListData() 'Call on 1st config or registry clear
        On Error GoTo ErrorHandler
        intRetainAttachmentsInSharePoint = -1
        intRetainImagesInSharePoint = -1
        intEmbedSharePointURLToOutlook = -1
        intSharePointDataTypeForTechnician = 1
        intSharePointDataTypeForCaller = 1
        intAllowUntag = -1
        intAllowPreFillOnTicketFromMail = -1
        intAllowMarkResolved = -1
        intAutoSyncSettingsAtOutlookStartup = -1
        intRemoveTickerURLFromOutgoingMail = -1
        intAddTechnicianFieldToOutlookView = -1
        intTrackIncomingMails = -1
        intTrackOutgoingMails = -1
        intNotifyCallerNewTicket = -1
        intNotifyTechnicianWhenAssigned = -1
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.Initialize")
    End Sub
#End Region

#Region "In-Mem Getters"


#End Region

#Region "Read Settings from Settings DataList"
    ''' <summary>
    ''' Builds the field definitions used when the list is created: eleven Note fields, strTPS0 to
    ''' strTPS10. GetSettingsDataFieldsXML requests only strTPS0 to strTPS6, and ReadSettingsData
    ''' reads only those.
    ''' </summary>
    Function GetAddSettingsFieldsXML() As String
        Dim strXML As String

        strXML = mSharePoint.NewFieldSP("strTPS0", "Note", 11, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS1", "Note", 12, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS2", "Note", 13, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS3", "Note", 14, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS4", "Note", 15, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS5", "Note", 16, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS6", "Note", 17, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS7", "Note", 18, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS8", "Note", 19, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS9", "Note", 20, True, True)
        strXML = strXML & mSharePoint.NewFieldSP("strTPS10", "Note", 21, True, True)

        GetAddSettingsFieldsXML = strXML
    End Function

    ''' <summary>
    ''' Lists the fields that GetListItems returns. A new strTPS field that must be read needs an
    ''' entry here and a matching Case in ReadSettingsData.
    ''' </summary>
    Function GetSettingsDataFieldsXML() As String
        Dim strXML As String

        strXML = mSharePoint.GetSharePointFieldXML("strTPS0")
        strXML = strXML & mSharePoint.GetSharePointFieldXML("strTPS1")
        strXML = strXML & mSharePoint.GetSharePointFieldXML("strTPS2")
        strXML = strXML & mSharePoint.GetSharePointFieldXML("strTPS3")
        strXML = strXML & mSharePoint.GetSharePointFieldXML("strTPS4")
        strXML = strXML & mSharePoint.GetSharePointFieldXML("strTPS5")
        strXML = strXML & mSharePoint.GetSharePointFieldXML("strTPS6")

        GetSettingsDataFieldsXML = strXML
    End Function

    ''' <summary>
    ''' Returns True once the list is set up and the query has run, even if no matching row came
    ''' back. It returns False (the default) when setup fails or when an error goes through the
    ''' handler.
    ''' </summary>
    Function ReadSettingsData() As Boolean
        On Error GoTo ErrorHandler
        Dim objNode As Object
        Dim strFields As String, strQuery As String, strFieldValues As String, strFieldName As String
        If SetupSettingsDataList() = False Then Exit Function
        strFields = GetSettingsDataFieldsXML()
        strQuery = GetSettingsDataQueryXML()
        Dim objNodes As XmlNode = objSettingsDataSharePoint.GetListItems(strFields, strQuery)
        ' The second child of the response is taken as the row container. Whitespace nodes are
        ' counted among its children, so more than one child is required before any row is
        ' assumed.
        If objNodes.ChildNodes(1).ChildNodes.Count > 1 Then
            For Each objNode In objNodes.ChildNodes(1).ChildNodes
                ' DoEvents lets the host process pending messages during the remote read.
                Application.DoEvents()
                ' Whitespace text nodes between rows have no attributes and are skipped.
                If TypeOf (objNode) IsNot XmlWhitespace Then
                    If objNode.Attributes IsNot Nothing Then
                        For Each objItem As XmlAttribute In objNode.Attributes
                            Application.DoEvents()
                            ' GetListItems returns each column as an attribute prefixed with
                            ' "ows_". Stripping the prefix gives the internal name to match
                            ' against.
                            strFieldName = Replace(objItem.Name, "ows_", "")
                            Select Case strFieldName
                                Case "strTPS0"
                                    ' A new object is created first, so keys from an earlier read
                                    ' do not carry over. If strTPS0 is empty,
                                    ' ReadAllGeneralSettingsFromDictionary is not called and the
                                    ' flat fields keep their current values.
                                    objGeneralSettings = New cGeneralSettings
                                    strFieldValues = objItem.InnerText
                                    If strFieldValues <> "" Then
                                        objGeneralSettings.FromString(strFieldValues)
                                        ReadAllGeneralSettingsFromDictionary()
                                    End If
                                Case "strTPS1"
                                    strConfiguredListsMail = objItem.InnerText
                                    objConfiguredListsMail = New cConfiguredLists
                                    If strConfiguredListsMail <> "" Then
                                        Call objConfiguredListsMail.FromString(strConfiguredListsMail)
                                    End If
                                Case "strTPS2"
                                    ' Problem lists are parsed even when the text is empty. What
                                    ' an empty string does depends on FromString.
                                    ProblemCategories = objItem.InnerText
                                    dicProblemCategories.FromString(ProblemCategories)
                                Case "strTPS3"
                                    ProblemTypes = objItem.InnerText
                                    dicProblemTypes.FromString(ProblemTypes)
                                Case "strTPS4"
                                    ProblemStatuses = objItem.InnerText
                                    dicProblemStatuses.FromString(ProblemStatuses)
                                Case "strTPS5"
                                    strFieldValues = objItem.InnerText
                                    objCustomLists = New cCustomLists
                                    If strFieldValues <> "" Then
                                        objCustomLists.FromString(strFieldValues)
                                    End If
                                Case "strTPS6"
                                    strNotificationTemplate1 = objItem.InnerText
                                    MessageTemplates = New cMessageTemplates
                                    If strNotificationTemplate1 <> "" Then
                                        MessageTemplates.FromString(strNotificationTemplate1)
                                    End If
                            End Select
                        Next
                        ' Only the first row with attributes is processed. Any further items that
                        ' match the Title query are ignored.
                        Exit For
                    End If
                End If
            Next
        End If
        ReadSettingsData = True
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.ReadSettingsData")
    End Function
#End Region

#Region "Read All General Settings from Dictionary"
    ''' <summary>
    ''' Copies every general setting from objGeneralSettings into its public field. The key strings
    ''' must match those used in SaveAllGeneralSettingsFromDictionary exactly, or a value saved
    ''' under one key is never read back under the other.
    ''' </summary>
    Private Sub ReadAllGeneralSettingsFromDictionary()
        On Error GoTo ErrorHandler
        With objGeneralSettings
            intRetainAttachmentsInSharePoint = .GetValue("intRetainAttachmentsInSharePoint", VariantType.Integer)
            intRemoveAttachmentsFromOutlook = .GetValue("intRemoveAttachmentsFromOutlook", VariantType.Integer)
            intUploadOutlookItemAsMSG = .GetValue("intUploadOutlookItemAsMSG", VariantType.Integer)
            intRetainImagesInSharePoint = .GetValue("intRetainImagesInSharePoint", VariantType.Integer)
            intProblemDropDownAutoUpdateChoiceFields = .GetValue("intProblemDropDownAutoUpdateChoiceFields", VariantType.Integer)
            intCustomDropDownAutoUpdateChoiceFields = .GetValue("intCustomDropDownAutoUpdateChoiceFields", VariantType.Integer)
            intAllowUntag = .GetValue("intAllowUntag", VariantType.Integer)
            intAllowPreFillOnTicketFromMail = .GetValue("intAllowPreFillOnTicketFromMail", VariantType.Integer)
            intAllowMarkResolved = .GetValue("intAllowMarkResolved", VariantType.Integer)
            intAllowOwnProblemCategoryTypeValue = .GetValue("intAllowOwnProblemCategoryTypeValue", VariantType.Integer)
            intAllowOwnProblemStatusValue = .GetValue("intAllowOwnProblemStatusValue", VariantType.Integer)
            intSharePointDataTypeForTechnician = .GetValue("intSharePointDataTypeForTechnician", VariantType.Integer)
            intSharePointDataTypeForCaller = .GetValue("intSharePointDataTypeForCaller", VariantType.Integer)
            intOpenTicketInMode = .GetValue("intOpenTicketInMode", VariantType.Integer)
            strThreadColorFont = .GetValue("strThreadColorFont", VariantType.String)
            strThreadColorBG = .GetValue("strThreadColorBG", VariantType.String)
            intEmbedSharePointURLToOutlook = .GetValue("intEmbedSharePointURLToOutlook", VariantType.Integer)
            intAutoSyncSettingsAtOutlookStartup = .GetValue("intAutoSyncSettingsAtOutlookStartup", VariantType.Integer)
            intTrackIncomingMails = .GetValue("intTrackIncomingMails", VariantType.Integer)
            intTrackOutgoingMails = .GetValue("intTrackOutgoingMails", VariantType.Integer)
            intRemoveTickerURLFromOutgoingMail = .GetValue("intRemoveTickerURLFromOutgoingMail", VariantType.Integer)
            intAddTechnicianFieldToOutlookView = .GetValue("intAddTechnicianFieldToOutlookView", VariantType.Integer)
            intAccountOutgoingMails = .GetValue("intAccountOutgoingMails", VariantType.Integer)
            strCommonAccount = .GetValue("strCommonAccount", VariantType.String)
            intUseCommonAccountOnMailReply = .GetValue("intUseCommonAccountOnMailReply", VariantType.Integer)
            intNotifyTechnicianReplyReceived = .GetValue("intNotifyTechnicianReplyReceived", VariantType.Integer)
            intNotifyTechnicianWhenAssigned = .GetValue("intNotifyTechnicianWhenAssigned", VariantType.Integer)
            intNotifyCallerNewTicket = .GetValue("intNotifyCallerNewTicket", VariantType.Integer)
            intDisableNotificationToCallerIfNoTechnicianAssigned = .GetValue("intDisableNotificationToCallerIfNoTechnicianAssigned", VariantType.Integer)
            intNotifyTheseUsersOnNewTicket = .GetValue("intNotifyTheseUsersOnNewTicket", VariantType.Integer)
            strNotifyTheseUsersOnNewTicket = .GetValue("strNotifyTheseUsersOnNewTicket", VariantType.String)
        End With
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.ReadAllGeneralSettingsFromDictionary")
    End Sub
#End Region
#Region "Save All General Settings to Dictionary"
    ''' <summary>
    ''' Copies the public fields into objGeneralSettings under the same 31 keys that
    ''' ReadAllGeneralSettingsFromDictionary reads. A new setting needs a field, a GetValue line, a
    ''' SetValue line here and usually a registry write.
    ''' </summary>
    Private Sub SaveAllGeneralSettingsFromDictionary()
        On Error GoTo ErrorHandler
        With objGeneralSettings
            .SetValue("intRetainAttachmentsInSharePoint", intRetainAttachmentsInSharePoint)
            .SetValue("intRemoveAttachmentsFromOutlook", intRemoveAttachmentsFromOutlook)
            .SetValue("intUploadOutlookItemAsMSG", intUploadOutlookItemAsMSG)
            .SetValue("intRetainImagesInSharePoint", intRetainImagesInSharePoint)
            .SetValue("intEmbedSharePointURLToOutlook", intEmbedSharePointURLToOutlook)
            .SetValue("intAutoSyncSettingsAtOutlookStartup", intAutoSyncSettingsAtOutlookStartup)
            .SetValue("intAllowUntag", intAllowUntag)
            .SetValue("intAllowPreFillOnTicketFromMail", intAllowPreFillOnTicketFromMail)
            .SetValue("intOpenTicketInMode", intOpenTicketInMode)
            .SetValue("intProblemDropDownAutoUpdateChoiceFields", intProblemDropDownAutoUpdateChoiceFields)
            .SetValue("intCustomDropDownAutoUpdateChoiceFields", intCustomDropDownAutoUpdateChoiceFields)
            .SetValue("strThreadColorFont", strThreadColorFont)
            .SetValue("strThreadColorBG", strThreadColorBG)
            .SetValue("intAllowMarkResolved", intAllowMarkResolved)
            .SetValue("intAllowOwnProblemCategoryTypeValue", intAllowOwnProblemCategoryTypeValue)
            .SetValue("intAllowOwnProblemStatusValue", intAllowOwnProblemStatusValue)
            .SetValue("intSharePointDataTypeForTechnician", intSharePointDataTypeForTechnician)
            .SetValue("intSharePointDataTypeForCaller", intSharePointDataTypeForCaller)
            .SetValue("intNotifyTechnicianReplyReceived", intNotifyTechnicianReplyReceived)
            .SetValue("intNotifyTechnicianWhenAssigned", intNotifyTechnicianWhenAssigned)
            .SetValue("intNotifyCallerNewTicket", intNotifyCallerNewTicket)
            .SetValue("intDisableNotificationToCallerIfNoTechnicianAssigned", intDisableNotificationToCallerIfNoTechnicianAssigned)
            .SetValue("intNotifyTheseUsersOnNewTicket", intNotifyTheseUsersOnNewTicket)
            .SetValue("strNotifyTheseUsersOnNewTicket", strNotifyTheseUsersOnNewTicket)
            .SetValue("intTrackIncomingMails", intTrackIncomingMails)
            .SetValue("intTrackOutgoingMails", intTrackOutgoingMails)
            .SetValue("intRemoveTickerURLFromOutgoingMail", intRemoveTickerURLFromOutgoingMail)
            .SetValue("intAddTechnicianFieldToOutlookView", intAddTechnicianFieldToOutlookView)
            .SetValue("intAccountOutgoingMails", intAccountOutgoingMails)
            .SetValue("strCommonAccount", strCommonAccount)
            .SetValue("intUseCommonAccountOnMailReply", intUseCommonAccountOnMailReply)
        End With
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveAllGeneralSettingsFromDictionary")
    End Sub
#End Region

#Region "Save Settings to Registry"
    ''' <summary>
    ''' Caches the settings locally. The flat settings are always written. The serialised lists and
    ''' templates are written only when blnOnlyOtherSettings is False. The two
    ''' AutoUpdateChoiceFields flags are not among the values written here.
    ''' </summary>
    Sub SaveTeamSettingsToRegistry(Optional ByVal blnOnlyOtherSettings As Boolean = False)
        On Error GoTo ErrorHandler
        'Write to registry to cache
        WriteSettingToRegistry("", "intRetainAttachmentsInSharePoint", intRetainAttachmentsInSharePoint)
        WriteSettingToRegistry("", "intRemoveAttachmentsFromOutlook", intRemoveAttachmentsFromOutlook)
        WriteSettingToRegistry("", "intUploadOutlookItemAsMSG", intUploadOutlookItemAsMSG)
        WriteSettingToRegistry("", "intRetainImagesInSharePoint", intRetainImagesInSharePoint)
        WriteSettingToRegistry("", "intEmbedSharePointURLToOutlook", intEmbedSharePointURLToOutlook)
        WriteSettingToRegistry("", "intAutoSyncSettingsAtOutlookStartup", intAutoSyncSettingsAtOutlookStartup)
        WriteSettingToRegistry("", "intAllowUntag", intAllowUntag)
        WriteSettingToRegistry("", "intAllowPreFillOnTicketFromMail", intAllowPreFillOnTicketFromMail)
        WriteSettingToRegistry("", "intAllowMarkResolved", intAllowMarkResolved)
        WriteSettingToRegistry("", "intAllowOwnProblemCategoryTypeValue", intAllowOwnProblemCategoryTypeValue)
        WriteSettingToRegistry("", "intAllowOwnProblemStatusValue", intAllowOwnProblemStatusValue)
        WriteSettingToRegistry("", "intSharePointDataTypeForTechnician", intSharePointDataTypeForTechnician)
        WriteSettingToRegistry("", "intSharePointDataTypeForCaller", intSharePointDataTypeForCaller)
        WriteSettingToRegistry("", "intOpenTicketInMode", intOpenTicketInMode)
        WriteSettingToRegistry("", "strThreadColorFont", strThreadColorFont)
        WriteSettingToRegistry("", "strThreadColorBG", strThreadColorBG)
        WriteSettingToRegistry("", "intNotifyTechnicianReplyReceived", intNotifyTechnicianReplyReceived)
        WriteSettingToRegistry("", "intNotifyTechnicianWhenAssigned", intNotifyTechnicianWhenAssigned)
        WriteSettingToRegistry("", "intNotifyCallerNewTicket", intNotifyCallerNewTicket)
        WriteSettingToRegistry("", "intDisableNotificationToCallerIfNoTechnicianAssigned", intDisableNotificationToCallerIfNoTechnicianAssigned)
        WriteSettingToRegistry("", "intNotifyTheseUsersOnNewTicket", intNotifyTheseUsersOnNewTicket)
        WriteSettingToRegistry("", "strNotifyTheseUsersOnNewTicket", strNotifyTheseUsersOnNewTicket)
        WriteSettingToRegistry("", "intTrackIncomingMails", intTrackIncomingMails)
        WriteSettingToRegistry("", "intTrackOutgoingMails", intTrackOutgoingMails)
        WriteSettingToRegistry("", "intRemoveTickerURLFromOutgoingMail", intRemoveTickerURLFromOutgoingMail)
        WriteSettingToRegistry("", "intAddTechnicianFieldToOutlookView", intAddTechnicianFieldToOutlookView)
        WriteSettingToRegistry("", "intAccountOutgoingMails", intAccountOutgoingMails)
        WriteSettingToRegistry("", "strCommonAccount", strCommonAccount)
        WriteSettingToRegistry("", "intUseCommonAccountOnMailReply", intUseCommonAccountOnMailReply)
        ' The list text uses the same serialisers (ToStringText or ToStringValues) as
        ' SaveGlobalSettings, so the cache holds the same text as the matching strTPS fields.
        If blnOnlyOtherSettings = False Then
            WriteSettingToRegistry("", "ConfiguredListsMail", objConfiguredListsMail.ToStringValues)
            WriteSettingToRegistry("", "ProblemCategories", dicProblemCategories.ToStringText)
            WriteSettingToRegistry("", "ProblemTypes", dicProblemTypes.ToStringText)
            WriteSettingToRegistry("", "ProblemStatuses", dicProblemStatuses.ToStringText)
            WriteSettingToRegistry("", "CustomLists", objCustomLists.ToStringValues)
            WriteSettingToRegistry("", "NotificationTemplates", MessageTemplates.ToStringValues)
        End If
        ' Runs on both paths, after the registry writes have been attempted.
        subSendMessage(SaveSettings)
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveTeamSettingsToRegistry")
    End Sub
#End Region

#Region "Save Settings to SharePoint Data List"
    ''' <summary>
    ''' Order matters: fields go into the dictionary, the dictionary is serialised to strTPS0, the
    ''' item is updated, and then the flat settings go to the registry. The registry write runs
    ''' whether or not the SharePoint update succeeded. The function returns only the update result.
    ''' </summary>
    Function SaveOtherSettingsToSharePointItem()
        On Error GoTo ErrorHandler
        Dim strFieldsValue As String
        SaveAllGeneralSettingsFromDictionary()
        ' The field fragment built here goes inside the Method element that UpdateSettingsDataItem
        ' wraps around it.
        strFieldsValue = fncAddField("strTPS0", objGeneralSettings.ToStringText)
        SaveOtherSettingsToSharePointItem = UpdateSettingsDataItem(strFieldsValue)
        'Write to Registry 
        SaveTeamSettingsToRegistry(True)
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveOtherSettingsToSharePointItem")
    End Function
    ''' <summary>
    ''' Called right after defaults are seeded, so the first save writes strTPS0 from the values set
    ''' by InitializeSettingsListData.
    ''' </summary>
    Sub SaveInitialSettings()
        On Error GoTo ErrorHandler
        SaveOtherSettingsToSharePointItem()
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveInitialSettings")
    End Sub

    ''' <summary>
    ''' Maps a 0-based list type to its field. For example, 2 saves dicProblemStatuses into strTPS4,
    ''' and 4 saves the templates into strTPS6. Any other value does nothing. strTPS1 is saved
    ''' through SaveConfiguredList directly.
    ''' </summary>
    Sub SaveGlobalSettings(ByVal intListType As Integer)
        On Error GoTo ErrorHandler
        If intListType = 0 Then 'ProblemCat
            SaveConfiguredList("strTPS2", dicProblemCategories.ToStringText)
        ElseIf intListType = 1 Then 'ProblemTypes
            SaveConfiguredList("strTPS3", dicProblemTypes.ToStringText)
        ElseIf intListType = 2 Then 'ProblemSts
            SaveConfiguredList("strTPS4", dicProblemStatuses.ToStringText)
        ElseIf intListType = 3 Then 'CL
            SaveConfiguredList("strTPS5", objCustomLists.ToStringValues)
        ElseIf intListType = 4 Then 'Templates
            SaveConfiguredList("strTPS6", MessageTemplates.ToStringValues)
        End If
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveGlobalSettings")
    End Sub

    ''' <summary>
    ''' These values start at 1, unlike the 0-based intListType that SaveGlobalSettings takes.
    ''' </summary>
    Enum CHOICE_UPDATE
        ProblemCategory = 1
        ProblemType = 2
        ProblemStatus = 3
    End Enum

    ''' <summary>
    ''' For each configured mail list, the shared objSelectedConfigureList is pointed at that list
    ''' before its field name is resolved and its choice values are written.
    ''' </summary>
    Sub UpdateChoiceListsToSharePoint(ByVal intChoiceType As CHOICE_UPDATE)
        Dim objItem As cConfiguredList
        Dim arrValues As Object = Nothing
        Dim strFieldName As String = ""
        On Error GoTo ErrorHandler
        For Each objItem In objConfiguredListsMail.DicList.Values
            objSelectedConfigureList = objItem
            If intChoiceType = CHOICE_UPDATE.ProblemCategory Then
                strFieldName = mSharePoint.GetSharePointFieldName("ProblemCategory")
                arrValues = dicProblemCategories.ToArray()
            ElseIf intChoiceType = CHOICE_UPDATE.ProblemType Then
                strFieldName = mSharePoint.GetSharePointFieldName("ProblemType")
                ' Problem types are held in a cProblemTypes object, not a cSingleList, so they are
                ' flattened with ToSingleArray instead of ToArray.
                arrValues = dicProblemTypes.ToSingleArray
            ElseIf intChoiceType = CHOICE_UPDATE.ProblemStatus Then
                strFieldName = mSharePoint.GetSharePointFieldName("ProblemStatus")
                arrValues = dicProblemStatuses.ToArray
            Else
                ' strFieldName is not cleared on this path. An unknown choice type is instead
                ' stopped by arrValues being Nothing in the test below.
                arrValues = Nothing
            End If
            ' A list is skipped when the field name resolves to empty, so lists without the mapped
            ' field are left alone.
            If strFieldName <> "" And (arrValues Is Nothing) = False Then
                ' The shared objSharePoint is cleared before each populate call, so each list is
                ' handled with that reference reset.
                objSharePoint = Nothing
                populateFieldsToChoiceFieldSP(objItem.ListSiteURL, objItem.ListName, objItem.ListGUID, strFieldName, "", arrValues)
            End If
        Next
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.UpdateChoiceListsToSharePoint")
    End Sub

    ''' <summary>
    ''' Nested loop over every configured mail list and every custom list. A custom list named
    ''' Region is looked up as "CL_Region". Its values are written only if that list's mapping text
    ''' contains the resolved field name.
    ''' </summary>
    Sub UpdateCustomFieldsChoiceListsToSharePoint()
        Dim blnUpdated As Boolean
        Dim objItem As cConfiguredList
        Dim arrValues As Object = Nothing
        Dim objCL As cSingleList
        Dim strFieldName As String = ""
        blnUpdated = False
        On Error GoTo ErrorHandler
        If objConfiguredListsMail.DicList.Count > 0 Then
            For Each objItem In objConfiguredListsMail.DicList.Values
                objSelectedConfigureList = objItem
                If objCustomLists.DicList.Count > 0 Then
                    For Each objCL In objCustomLists.DicList.Values
                        strFieldName = ""
                        arrValues = Nothing
                        arrValues = objCL.ToArray()
                        strFieldName = mSharePoint.GetSharePointFieldName("CL_" & objCL.ListName)
                        ' InStr is a substring test, so a field name that forms part of a longer
                        ' mapped name also counts as a match.
                        If strFieldName <> "" And InStr(objItem.Mappings.ToStringText, strFieldName) > 0 Then
                            objSharePoint = Nothing
                            blnUpdated = populateFieldsToChoiceFieldSP(objItem.ListSiteURL, objItem.ListName, objItem.ListGUID, strFieldName, "", arrValues)
                        End If
                    Next
                End If
            Next
        End If
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.UpdateCustomFieldsChoiceListsToSharePoint")
    End Sub

    ''' <summary>
    ''' Writes one strTPS field to the settings item, then refreshes the whole registry cache
    ''' (blnOnlyOtherSettings False). It returns the result of the SharePoint update.
    ''' </summary>
    Function SaveConfiguredList(ByVal strFieldName As String, ByVal strFieldValue As String)
        'Adds CL/MapList/MailList/AccList data
        On Error GoTo ErrorHandler
        Dim strFieldsValue As String
        strFieldsValue = fncAddField(strFieldName, strFieldValue)
        SaveConfiguredList = UpdateSettingsDataItem(strFieldsValue)
        SaveTeamSettingsToRegistry()
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveConfiguredList")
    End Function

    Sub ReadConfiguredList()
    End Sub

    ''' <summary>
    ''' Replaces the shared objSettingsDataSharePoint with a new connection to the same site URL and
    ''' list name that SetupSettingsDataList uses. It returns True only if the response row reports
    ''' ID "1".
    ''' </summary>
    Function UpdateSettingsDataItem(ByVal strFieldsAndValueXML As String) As Boolean
        Dim objItem As XmlAttribute
        Dim objResponse As XmlNode
        Dim strID As String = ""
        Dim strBatch As String
        Dim blnConnected As Boolean = True

        objSettingsDataSharePoint = New cSharePointConnection

        objSettingsDataSharePoint.ServerPath = objMySettings.SharePointSettingsSiteURL
        objSettingsDataSharePoint.ListName = "TeamIssueTrackerSettings"
        blnConnected = objSettingsDataSharePoint.ConnectLists(False)

        ' ConnectLists returning False ends the update with False before any batch is sent.
        If Not blnConnected Then
            UpdateSettingsDataItem = False
            Exit Function
        End If

        On Error GoTo ErrorHandler
        ' Only this opening tag has its single quotes replaced with double quotes. The Field tag
        ' below keeps single quotes, which XML accepts just as well.
        strBatch = Replace("<Method ID='1' Cmd='Update'>", "'", Chr(34))
        ' With a fragment F from fncAddField, the batch becomes <Method ID="1" Cmd="Update"><Field
        ' Name='ID'>1</Field>F</Method>.
        strBatch = strBatch & "<Field Name='ID'>" & SettingsItemID & "</Field>"
        strBatch = strBatch & strFieldsAndValueXML
        strBatch = strBatch & "</Method>"

        objResponse = objSettingsDataSharePoint.UpdateListItems(strBatch)
        If Not objResponse Is Nothing Then
            ' The returned row is taken as the second child of the first result node, with
            ' whitespace counted as in ReadSettingsData. Only its ows_ID attribute is read.
            For Each objItem In objResponse.FirstChild.ChildNodes(1).Attributes
                If objItem.Name = "ows_ID" Then
                    strID = objItem.Value
                    Exit For
                End If
            Next
        End If
        ' Any other ID, a missing response or an error leaves the function returning False.
        If strID = "1" Then
            UpdateSettingsDataItem = True
        End If
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.UpdateSettingsDataItem")
    End Function

    ''' <summary>
    ''' Returns True only when the settings list and its item both exist after this call. With no
    ''' settings site URL it returns False without contacting SharePoint.
    ''' </summary>
    Function SetupSettingsDataList() As Boolean
        On Error GoTo ErrorHandler
        Dim blnExists As Boolean = False, objList As XmlNode
        Dim blnItemCreated As Boolean = False
        objSettingsDataSharePoint = New cSharePointConnection
        ' Settings are loaded lazily, because the site URL is needed before anything else can
        ' happen.
        If objMySettings Is Nothing Then
            objMySettings = New cMySettings
            objMySettings.ReadSettings()
        End If
        If objMySettings.SharePointSettingsSiteURL <> "" Then
            objSettingsDataSharePoint.ServerPath = objMySettings.SharePointSettingsSiteURL
            objSettingsDataSharePoint.ListName = "TeamIssueTrackerSettings"

            If objSettingsDataSharePoint.SettingsListExists = False Then
                'Create new list
                If blnClientMode = False Then
                    With objSettingsDataSharePoint
                        ' Each step runs only if the one before it succeeded: create the list, add
                        ' the strTPS fields, add the item. A failure at any step leaves blnExists
                        ' False.
                        If .AddList("Settings data for Team Issue Tracker for Outlook and SharePoint") Then
                            If .AddNewFields(GetAddSettingsFieldsXML()) Then
                                If .AddSettingItem Then
                                    blnItemCreated = True
                                    blnExists = True
                                Else
                                End If
                            End If
                        End If
                    End With
                End If
            Else
                blnExists = True
                ' The list exists but the Title query found no item. In client mode this counts as
                ' not set up. Otherwise the item is added and marked for seeding.
                If SettingsItemExists() = False Then
                    If blnClientMode = True Then
                        blnExists = False
                    Else
                        If objSettingsDataSharePoint.AddSettingItem = False Then
                            blnExists = False
                        Else
                            blnItemCreated = True
                        End If
                    End If
                End If
            End If
            If blnExists = True Then
                'Get list creation date
                objList = objSettingsDataSharePoint.GetListInfo("", "TeamIssueTrackerSettings", False)
                dtSettingsListCreatedDate = GetListCreationDate(objList)

            End If
            ' blnItemCreated True means the defaults get seeded. It is set after a new list, its fields
            ' and the item are all created, and also after a missing item is added. Either way
            ' InitializeSettingsListData runs before SaveInitialSettings, so the first save writes
            ' those values.
            If blnItemCreated Then
                InitializeSettingsListData()
                SaveInitialSettings()
            End If
        End If
        SetupSettingsDataList = blnExists
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SetupSettingsDataList")
    End Function

    ''' <summary>
    ''' Uses the same Title query as ReadSettingsData but requests only the Title field. A failing
    ''' GetListItems call is silenced, which leaves objItems Nothing and the result False.
    ''' </summary>
    Function SettingsItemExists() As Boolean
        Dim objItems As XmlNode
        Dim strFields As String = ""
        Dim strQuery As String = ""
        strFields = mSharePoint.GetSharePointFieldXML("Title")
        strQuery = GetSettingsDataQueryXML()

        On Error Resume Next
        objItems = objSettingsDataSharePoint.GetListItems(strFields, strQuery)
        Err.Clear()
        On Error GoTo ErrorHandler
        If objItems Is Nothing = False Then
            ' The same rule as ReadSettingsData applies: more than one child node is needed,
            ' because whitespace nodes are counted.
            If objItems.ChildNodes(1).ChildNodes.Count > 1 Then
                SettingsItemExists = True
            End If
        End If
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SettingsItemExists")
    End Function


    ''' <summary>
    ''' Builds a CAML filter that matches the item whose Title is the fixed marker text. Asterisks
    ''' stand in for double quotes and are swapped at the end. Reads find the item by this Title,
    ''' while updates target it by ID, so both must refer to the same item.
    ''' </summary>
    Function GetSettingsDataQueryXML() As String
        Dim strXML As String
        strXML = "<Where><Eq>"
        strXML = strXML & "<FieldRef Name=*Title*/>"
        strXML = strXML & "<Value Type =*Text*>TeamIssueTrackerSettingsItem</Value>"
        strXML = strXML & "</Eq></Where>"
        strXML = Replace(strXML, "*", Chr(34))
        GetSettingsDataQueryXML = strXML
    End Function

    ''' <summary>
    ''' Returns the default Date when there is no response or no Created attribute.
    ''' </summary>
    Function GetListCreationDate(ByVal objResponse As XmlNode) As Date
        On Error GoTo ErrorHandler
        Dim objAttribute As XmlAttribute
        On Error GoTo ErrorHandler
        If Not objResponse Is Nothing Then
            For Each objAttribute In objResponse.Attributes
                If objAttribute.Name = "Created" Then
                    ' FormatDateTime returns a String, which is converted back to Date on return.
                    ' This drops any time part, and the conversion uses the current culture's
                    ' short date format.
                    GetListCreationDate = FormatDateTime(GetFormattedDateFromListCreatedDate(objAttribute.Value), DateFormat.ShortDate)
                    Exit For
                End If
            Next
        End If

        objResponse = Nothing
        objAttribute = Nothing
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetListCreationDate")
    End Function

    ''' <summary>
    ''' Reads the first eight characters as year, month and day in that order: characters 1 to 4
    ''' give the year, 5 to 6 the month and 7 to 8 the day. DateSerial converts these strings to
    ''' Integers implicitly, so the value must begin with eight digits and no separators.
    ''' </summary>
    Function GetFormattedDateFromListCreatedDate(ByVal strDate As String) As Date
        On Error GoTo ErrorHandler
        Dim strYear As String, strMonthDay As String
        Dim strYearMonthDay As String
        strYearMonthDay = Left(strDate, 8)
        strMonthDay = Right(strYearMonthDay, 4)
        strYear = Left(strYearMonthDay, 4)
        GetFormattedDateFromListCreatedDate = DateSerial(strYear, Left(strMonthDay, 2), Right(strMonthDay, 2))
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetFormattedDateFromListCreatedDate")
    End Function
#End Region

#Region "Getter REquested"

    ''' <summary>
    ''' Returns Nothing when the key is not among the configured mail lists.
    ''' </summary>
    Function GetCommonConfigureListFromKey(ByVal strKey As String) As cConfiguredList
        Dim objItem As cConfiguredList = Nothing
        On Error GoTo ErrorHandler
        objItem = GetConfigureObjectFromDictionary(strKey, objConfiguredListsMail)
        GetCommonConfigureListFromKey = objItem
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetCommonConfigureListFromKey")
    End Function

    Private Function GetConfigureObjectFromDictionary(ByVal strKey As String, ByVal objLists As cConfiguredLists) As cConfiguredList
        Dim objItem As cConfiguredList = Nothing
        On Error GoTo ErrorHandler
        ' The key is checked first, because looking up a missing key in the dictionary would raise
        ' an error.
        If objLists.DicList.ContainsKey(strKey) Then
            objItem = objLists.DicList.Item(strKey)
        End If
        GetConfigureObjectFromDictionary = objItem
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetConfigureObjectFromDictionary")
    End Function

#End Region


#Region "Class Methods"
    ''' <summary>
    ''' Resizes the shared display-name array to four entries (indices 0 to 3) every time an
    ''' instance is created. It also gives MessageTemplates its defaults, so the registry and
    ''' SaveGlobalSettings(4) have an object to serialise before any read.
    ''' </summary>
    Sub New()
        On Error GoTo ErrorHandler
        ReDim mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(3)
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(0) = "Notify Caller On New Ticket Allotment"
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(1) = "Notify Technician On Ticket Assignment"
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(2) = "Notify Technician On Reply Received"
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(3) = "Notify Admin Specified Users on New Ticket"
        MessageTemplates = New cMessageTemplates
        subLoadDefaultTemplates(MessageTemplates)
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.New")
    End Sub

    ''' <summary>
    ''' Returns False when the key is absent. Otherwise it removes the list, saves strTPS1 through
    ''' SaveConfiguredList (SharePoint, then the full registry cache) and returns True whatever that
    ''' save returns.
    ''' </summary>
    Function RemoveCommonlyConfiguredListFromSharePoint(ByVal strKey As String) As Boolean
        Dim blnReturn As Boolean = False
        'Will get list from dictionary, removes, call save, save returns to a variable.
        On Error GoTo ErrorHandler
        If objConfiguredListsMail.DicList.ContainsKey(strKey) Then
            objConfiguredListsMail.DicList.Remove(strKey)
            SaveConfiguredList("strTPS1", objConfiguredListsMail.ToStringValues)
            blnReturn = True
        End If
        RemoveCommonlyConfiguredListFromSharePoint = blnReturn
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.RemoveCommonlyConfiguredListFromSharePoint")
    End Function

#End Region

End Class
