' Holds the add-in's settings in memory and converts them to and from the flat strings kept in the
' registry. cMappings pairs Outlook field names with SharePoint field names, cGlobalSettings
' carries the general options, lists and message templates, and cMessageTemplates stores named
' notification texts. Each collection's FromString discards its current contents, splits its input
' on ":" into records and on ";" into parts, and keeps the first record for a repeated key; the
' matching ToString method writes the same format back. cGlobalSettings.New fills the shared
' display-name array that cMessageTemplates uses to translate names, and ReadGeneralSettings must
' run before list lookups can return anything. Most methods report errors to subGlobalErrorHandler
' and then return whatever result was set before the error.
Option Strict Off
Option Explicit On

Imports System.Globalization

''' <summary>
''' One pairing of an Outlook field name with a SharePoint field name, stored by cMappings under the
''' Outlook name.
''' </summary>
Public Class cMapping
    Public OutlookField As String
    Public SharePointField As String
End Class
Public Class cMappings
    ''' <summary>
    ''' Keyed by OutlookField, so lookups from the Outlook side are direct while lookups from the
    ''' SharePoint side must scan the values.
    ''' </summary>
    Public dicList As New Dictionary(Of String, cMapping)

    ''' <summary>
    ''' Returns the SharePoint name mapped to an Outlook name; the key match uses the dictionary's
    ''' default comparer, which is case-sensitive.
    ''' </summary>
    Public Function GetSharePointField(ByVal strOutlookField As String) As String
        On Error GoTo ErrorHandler
        If dicList.ContainsKey(strOutlookField) Then
            With dicList.Item(strOutlookField)
                GetSharePointField = .SharePointField
            End With
        Else
            ' An unknown name gives an empty string rather than Nothing, so callers can compare
            ' the result with "" directly.
            GetSharePointField = ""
        End If
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cMappings.GetSharePointField")
    End Function
    ''' <summary>
    ''' Scans the values and returns the Outlook name of the first entry whose SharePointField
    ''' equals the argument. "ID" and "Created" come back as themselves as soon as one entry fails
    ''' to match, so they need no mapping of their own. With an empty dictionary, or no match for
    ''' any other name, the loop never assigns and the result is Nothing.
    ''' </summary>
    Public Function GetOutlookField(ByVal strSharePointField As String) As String
        Dim mData As cMapping
        On Error GoTo ErrorHandler
        For Each mData In Me.dicList.Values
            If mData.SharePointField = strSharePointField Then
                GetOutlookField = mData.OutlookField
                Exit For
            ElseIf strSharePointField = "ID" Then
                GetOutlookField = "ID"
                Exit For
            ElseIf strSharePointField = "Created" Then
                GetOutlookField = "Created"
                Exit For
            End If
       Next
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cMappings.GetOutlookField")
    End Function
    ''' <summary>
    ''' Writes each entry as "Outlook;SharePoint" and joins the entries with ":", in the order the
    ''' dictionary yields them. For example, Subject→Title and Body→Description give
    ''' "Subject;Title:Body;Description". An empty dictionary gives an empty string.
    ''' </summary>
    Public Function ToStringText() As String
        Dim mData As cMapping
        Dim strLocalData As String = ""
        Dim strData As String = ""
        On Error GoTo ErrorHandler
        If Me.dicList.Count > 0 Then
            For Each mData In Me.dicList.Values
                If Not mData Is Nothing Then
                    With mData
                        strLocalData = .OutlookField & ";"
                        strLocalData = strLocalData & .SharePointField
                    End With
                    ' The separator goes only between entries, so the result has no leading or
                    ' trailing ":".
                    If strData <> "" Then
                        strData = strData & ":" & strLocalData
                    Else
                        strData = strLocalData
                    End If
                End If
            Next
        End If
        ToStringText = strData
        mData = Nothing
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cMappings.ToStringText")
    End Function
    ''' <summary>
    ''' Rebuilds the dictionary from text in the ToStringText format. Blank or whitespace-only input
    ''' leaves it empty. When two pairs share an Outlook name, the first is kept and the later ones
    ''' are dropped.
    ''' </summary>
    Public Sub FromString(ByVal strFieldMappings As String)
        Dim arrTemp As Object
        Dim mData As Object
        Dim mDetail As cMapping
        Dim arrDetail As Object
        On Error GoTo ErrorHandler
        ' The dictionary is replaced before any parsing, so old entries never mix with new ones,
        ' even when the input is blank or the parse stops partway.
        Me.dicList = New Dictionary(Of String, cMapping)
        If Trim(strFieldMappings) = "" Then
            Exit Sub
        End If
        arrTemp = Split(strFieldMappings, ":")
        For Each mData In arrTemp
            ' A pair without ";" makes arrDetail(1) fail. The handler then ends the load, and
            ' pairs read so far are kept.
            arrDetail = Split(mData, ";")
            mDetail = New cMapping()
            With mDetail
                ' Any parts after the second, produced by extra ";" characters in a pair, are
                ' ignored.
                .OutlookField = arrDetail(0)
                .SharePointField = arrDetail(1)
            End With
            If Not Me.dicList.ContainsKey(mDetail.OutlookField) Then
                Me.dicList.Add(mDetail.OutlookField, mDetail)
            End If
        Next
        mDetail = Nothing
        Exit Sub
ErrorHandler:
        ' The raw input is appended to the message so the string that failed to parse can be seen.
        subGlobalErrorHandler(Err.Description & vbNewLine & "Count=" & strFieldMappings, Err.Number, Erl, "cMappings.FromString")
    End Sub
End Class
''' <summary>
''' The initializers of the int and colour fields match the defaults ReadGeneralSettings passes for
''' absent registry keys. Fields without an initializer stay 0 or Nothing until that method runs.
''' </summary>
Public Class cGlobalSettings
    Public intRetainAttachmentsInSharePoint As Integer = 0
    Public intRemoveAttachmentsFromOutlook As Integer = 0
    Public intUploadOutlookItemAsMSG As Integer = 0
    Public intRetainImagesInSharePoint As Integer = 0
    Public intAllowUntag As Integer = 1
    Public intAllowPreFillOnTicketFromMail As Integer = 1
    Public intOpenTicketInMode As Integer = 0
    Public intAllowMarkResolved As Integer = 1
    Public intAllowOwnProblemCategoryTypeValue As Integer = 0
    Public intAllowOwnProblemStatusValue As Integer = 0
    Public intSharePointDataTypeForTechnician As Integer = 0
    Public intSharePointDataTypeForCaller As Integer = 0
    Public strThreadColorFont As String = "#333333"
    Public strThreadColorBG As String = "#BBDDFF"
    Public intEmbedSharePointURLToOutlook As Integer = 0
    Public intAutoSyncSettingsAtOutlookStartup As Integer = 0
    Public intTrackIncomingMails As Integer = 1
    Public intTrackOutgoingMails As Integer = 1
    Public intRemoveTickerURLFromOutgoingMail As Integer = 0
    Public intAddTechnicianFieldToOutlookView As Integer = 0
    Public intAccountOutgoingMails As Integer = 0
    Public strCommonAccount As String = ""
    Public intUseCommonAccountOnMailReply As Integer = 0
    Public intNotifyTechnicianReplyReceived As Integer = 0
    Public intNotifyTechnicianWhenAssigned As Integer = 0
    Public intNotifyCallerNewTicket As Integer = 0
    Public intDisableNotificationToCallerIfNoTechnicianAssigned As Integer = 0
    Public intNotifyTheseUsersOnNewTicket As Integer = 0
    Public strNotifyTheseUsersOnNewTicket As String = ""
    ''' <summary>
    ''' Created here, but ReadGeneralSettings replaces it with a fresh object each time it runs.
    ''' </summary>
    Public objCustomLists As New cCustomLists()
    Public OpenPublishedItemInWebBrowser As Integer
    Public HideProgressBar As Integer
    Public intMoveProcessedEmailsTo As Integer
    Public strMoveProcessedEmailsToFolder As String
    Public intAssignSelf As Integer
    Public strDefaultProblemStatus As String
    Public strDefaultProblemCategory As String
    Public strDefaultProblemType As String
    Public DefaultRegistryKey As String
    Public strDateFormat As String
    Public strTimeFormat As String
    Public strDateTimeFormat As String
    ''' <summary>
    ''' Stays Nothing until ReadGeneralSettings runs; GetCommonConfigureListFromKey depends on it.
    ''' </summary>
    Public objConfiguredListsMail As cConfiguredLists
    Public ProblemCategories As String
    Public ProblemTypes As String
    Public ProblemStatuses As String
    Public MessageTemplates As cMessageTemplates

    ''' <summary>
    ''' Fills the shared display-name array with four entries (ReDim to upper bound 3), then builds
    ''' a template set and passes it to mNotifications.subLoadDefaultTemplates.
    ''' </summary>
    Public Sub New()
        On Error GoTo ErrorHandler
        ' The array lives in mNotifications, not in this instance, so every new cGlobalSettings
        ' overwrites it with the same names. The entry order matters because
        ' ConvertDisplayNameToDBName matches the entries by index.
        ReDim mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(3)
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(0) = "Notify Caller On New Ticket Allotment"
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(1) = "Notify Technician On Ticket Assignment"
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(2) = "Notify Technician On Reply Received"
        mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(3) = "Notify Admin Specified Users on New Ticket"
        Me.MessageTemplates = New cMessageTemplates()
        mNotifications.subLoadDefaultTemplates(Me.MessageTemplates)
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.New")
    End Sub

    ''' <summary>
    ''' Takes the current culture's short date and short time patterns, substitutes fixed patterns
    ''' if either is empty, and joins the two with a space. For en-US this gives "M/d/yyyy" and
    ''' "h:mm tt", so strDateTimeFormat becomes "M/d/yyyy h:mm tt".
    ''' </summary>
    Sub GetDateTimeFormat()
        On Error GoTo ErrorHandler
        strDateFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        If strDateFormat = "" Then
            strDateFormat = "M/d/yyyy"
        End If
        strTimeFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        If strTimeFormat = "" Then
            strTimeFormat = "h:mm:ss tt"
        End If
        strDateTimeFormat = strDateFormat & " " & strTimeFormat
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.GetDateTimeFormat")
    End Sub
    ''' <summary>
    ''' Reloads every setting from the registry. Each of the three list objects is replaced by an
    ''' empty instance and filled only when its stored string is non-empty. As a result, the default
    ''' templates loaded in New are dropped when no templates are stored.
    ''' </summary>
    Sub ReadGeneralSettings()
        Dim strTemp As String
        Dim strMessageTemplates As String
        GetDateTimeFormat()
        ' No error handling is active until the On Error below, so an exception raised while
        ' building these lists passes to the caller instead of the global handler.
        Me.objConfiguredListsMail = New cConfiguredLists()
        strTemp = ReadSettingFromRegistry("", "ConfiguredListsMail", "")
        If strTemp <> "" Then
            Me.objConfiguredListsMail.FromString(strTemp)
        End If
        objCustomLists = New cCustomLists()
        strTemp = ReadSettingFromRegistry("", "CustomLists", "")
        If strTemp <> "" Then
            objCustomLists.FromString(strTemp)
        End If
        Me.MessageTemplates = New cMessageTemplates()
        strMessageTemplates = ReadSettingFromRegistry("", "NotificationTemplates", "")
        If strMessageTemplates <> "" Then
            Me.MessageTemplates.FromString(strMessageTemplates)
        End If


        ' From here on, any failed read or conversion is skipped and the field keeps its previous
        ' value. Under Option Strict Off each result is converted to the field's type, so a
        ' non-numeric string stored for an int field leaves that field unchanged.
        On Error Resume Next
        intRetainAttachmentsInSharePoint = ReadSettingFromRegistry("", "intRetainAttachmentsInSharePoint", "0")
        intRemoveAttachmentsFromOutlook = ReadSettingFromRegistry("", "intRemoveAttachmentsFromOutlook", "0")
        intUploadOutlookItemAsMSG = ReadSettingFromRegistry("", "intUploadOutlookItemAsMSG", "0")
        intRetainImagesInSharePoint = ReadSettingFromRegistry("", "intRetainImagesInSharePoint", "0")
        intAllowUntag = ReadSettingFromRegistry("", "intAllowUntag", "1")
        intAllowPreFillOnTicketFromMail = ReadSettingFromRegistry("", "intAllowPreFillOnTicketFromMail", "1")
        intAllowMarkResolved = ReadSettingFromRegistry("", "intAllowMarkResolved", "1")
        intAllowOwnProblemCategoryTypeValue = ReadSettingFromRegistry("", "intAllowOwnProblemCategoryTypeValue", "0")
        intAllowOwnProblemStatusValue = ReadSettingFromRegistry("", "intAllowOwnProblemStatusValue", "0")
        intSharePointDataTypeForTechnician = ReadSettingFromRegistry("", "intSharePointDataTypeForTechnician", "0")
        intSharePointDataTypeForCaller = ReadSettingFromRegistry("", "intSharePointDataTypeForCaller", "0")
        intOpenTicketInMode = ReadSettingFromRegistry("", "intOpenTicketInMode", "0")
        strThreadColorFont = ReadSettingFromRegistry("", "strThreadColorFont", "#333333")
        strThreadColorBG = ReadSettingFromRegistry("", "strThreadColorBG", "#BBDDFF")
        intEmbedSharePointURLToOutlook = ReadSettingFromRegistry("", "intEmbedSharePointURLToOutlook", "0")
        intAutoSyncSettingsAtOutlookStartup = ReadSettingFromRegistry("", "intAutoSyncSettingsAtOutlookStartup", "0")
        intRemoveTickerURLFromOutgoingMail = ReadSettingFromRegistry("", "intRemoveTickerURLFromOutgoingMail", "0")
        intAddTechnicianFieldToOutlookView = ReadSettingFromRegistry("", "intAddTechnicianFieldToOutlookView", "0")
        intAccountOutgoingMails = ReadSettingFromRegistry("", "intAccountOutgoingMails", "0")
        strCommonAccount = ReadSettingFromRegistry("", "strCommonAccount", "")
        intUseCommonAccountOnMailReply = ReadSettingFromRegistry("", "intUseCommonAccountOnMailReply", "0")
        intTrackIncomingMails = ReadSettingFromRegistry("", "intTrackIncomingMails", "1")
        intTrackOutgoingMails = ReadSettingFromRegistry("", "intTrackOutgoingMails", "1")
        intNotifyTechnicianReplyReceived = ReadSettingFromRegistry("", "intNotifyTechnicianReplyReceived", "0")
        intNotifyTechnicianWhenAssigned = ReadSettingFromRegistry("", "intNotifyTechnicianWhenAssigned", "0")
        intNotifyCallerNewTicket = ReadSettingFromRegistry("", "intNotifyCallerNewTicket", "0")
        intDisableNotificationToCallerIfNoTechnicianAssigned = ReadSettingFromRegistry("", "intDisableNotificationToCallerIfNoTechnicianAssigned", "0")
        intNotifyTheseUsersOnNewTicket = ReadSettingFromRegistry("", "intNotifyTheseUsersOnNewTicket", "0")
        strNotifyTheseUsersOnNewTicket = ReadSettingFromRegistry("", "strNotifyTheseUsersOnNewTicket", "")

        OpenPublishedItemInWebBrowser = ReadSettingFromRegistry("", "OpenPublishedItemInWebBrowser", "0")
        ' The registry name carries an "int" prefix that the field lacks, so the two names must be
        ' kept in step by hand.
        HideProgressBar = ReadSettingFromRegistry("", "intHideProgressBar", "0")
        intMoveProcessedEmailsTo = ReadSettingFromRegistry("", "intMoveProcessedEmailsTo", "0")
        strMoveProcessedEmailsToFolder = ReadSettingFromRegistry("", "strMoveProcessedEmailsToFolder", "")
        strDefaultProblemStatus = ReadSettingFromRegistry("", "strDefaultProblemStatus", "")
        strDefaultProblemCategory = ReadSettingFromRegistry("", "strDefaultProblemCategory", "")
        strDefaultProblemType = ReadSettingFromRegistry("", "strDefaultProblemType", "")
        intAssignSelf = ReadSettingFromRegistry("", "intAssignSelf", "0")
        ProblemCategories = ReadSettingFromRegistry("", "ProblemCategories", "")
        ProblemTypes = ReadSettingFromRegistry("", "ProblemTypes", "")
        ProblemStatuses = ReadSettingFromRegistry("", "ProblemStatuses", "")
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadGeneralSettings")
    End Sub
    ''' <summary>
    ''' Returns the list stored under strKey, or Nothing when the key is absent. objLists must not
    ''' be Nothing; otherwise the ContainsKey call raises an error for the caller to handle.
    ''' </summary>
    Private Function GetConfigureObjectFromDictionary(ByVal strKey As String, ByVal objLists As cConfiguredLists) As cConfiguredList
        Dim objList As cConfiguredList = Nothing
        If objLists.DicList.ContainsKey(strKey) Then
            objList = objLists.DicList.Item(strKey)
        End If
        Return objList
    End Function
    ''' <summary>
    ''' Looks up a list among the mail lists read by ReadGeneralSettings. Before that method has
    ''' run, objConfiguredListsMail is Nothing, so the lookup fails, the handler reports the error,
    ''' and the result is Nothing.
    ''' </summary>
    Public Function GetCommonConfigureListFromKey(ByVal strKey As String) As cConfiguredList
        On Error GoTo ErrorHandler
        GetCommonConfigureListFromKey = GetConfigureObjectFromDictionary(strKey, Me.objConfiguredListsMail)
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ClientSettings.GetCommonConfigureListFromKey")
        Exit Function
    End Function
End Class
''' <summary>
''' Notification templates keyed by stored name. Callers may pass either a display name from the
''' shared array or a stored name, because both are translated to the stored name before use.
''' </summary>
Public Class cMessageTemplates
    Public dicList As New Dictionary(Of String, cMessageTemplate)

    ''' <summary>
    ''' Returns the template text for a display name or stored name. A missing name gives a single
    ''' space rather than an empty string, and an entry that is present but holds Nothing gives
    ''' Nothing.
    ''' </summary>
    Function GetValue(ByVal TemplateDisplayName As String) As Object
        Dim TemplateName As String
        Dim mChildData As cMessageTemplate
        TemplateName = ConvertDisplayNameToDBName(TemplateDisplayName)
        On Error GoTo ErrorHandler

        If Me.dicList.ContainsKey(TemplateName) Then
            ' The lookup is guarded on its own, so a failure here is cleared and treated like a
            ' Nothing entry instead of ending in the global handler.
            On Error Resume Next
            mChildData = Me.dicList.Item(TemplateName)
            Err.Clear()
            On Error GoTo ErrorHandler
            If Not mChildData Is Nothing Then
                GetValue = mChildData.NotificationValue
            End If
        Else
            GetValue = " "
        End If
        mChildData = Nothing
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MessageTemplates.GetValue")
    End Function
    ''' <summary>
    ''' Adds a template or overwrites the value of an existing one. The new object is stored only
    ''' when the name is absent. For an existing name only NotificationValue changes, so the object
    ''' already in the dictionary stays in place.
    ''' </summary>
    Sub SetValue(ByVal TemplateDisplayName As String, ByVal Value As String)
        Dim mChildData As cMessageTemplate
        Dim TemplateName As String
        On Error GoTo ErrorHandler
        TemplateName = ConvertDisplayNameToDBName(TemplateDisplayName)
        mChildData = New cMessageTemplate()
        mChildData.NotificationName = TemplateName
        mChildData.NotificationValue = Value
        If Me.dicList.ContainsKey(TemplateName) Then
            Me.dicList.Item(TemplateName).NotificationValue = Value
        Else
            Me.dicList.Add(TemplateName, mChildData)
        End If
        mChildData = Nothing
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MessageTemplates.SetValue")
    End Sub
    ''' <summary>
    ''' Maps each of the four display names to its stored constant by position in the shared array.
    ''' Any other text, including a name that is already stored, passes through unchanged.
    ''' </summary>
    Private Function ConvertDisplayNameToDBName(ByVal TemplateDisplayName As String) As String
        Dim TemplateName As String
        On Error GoTo ErrorHandler
        Select Case TemplateDisplayName
            Case mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(0)
                TemplateName = NOTIFY_CALLER_ON_NEW_TICKET
            Case mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(1)
                TemplateName = NOTIFY_TECHNICIAN_ON_TICKET_ASSIGNMENT
            Case mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(2)
                TemplateName = NOTIFY_TECHNICIAN_ON_REPLY_RECEIVED
            Case mNotifications.PRO_MESSAGETEMPLATE_DISPLAY(3)
                TemplateName = NOTIFY_USERS_ON_NEW_TICKET
            Case Else
                TemplateName = TemplateDisplayName
        End Select
        ConvertDisplayNameToDBName = TemplateName
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MessageTemplates.ConvertDisplayNameToDBName")
    End Function
    ''' <summary>
    ''' Rebuilds the dictionary from ":"-separated records, each parsed by
    ''' cMessageTemplate.FromString. Old entries are dropped first, blank input leaves the
    ''' dictionary empty, and the first record for a repeated name is kept. A record with no ";"
    ''' raises an error inside the record parser; that error ends the load here, and the records
    ''' read before it are kept.
    ''' </summary>
    Public Sub FromString(ByVal strData As String)
        On Error GoTo ErrorHandler
        Me.dicList = New Dictionary(Of String, cMessageTemplate)
        If Trim(strData) = "" Then
            Exit Sub
        End If
        Dim arrTemp As Object = Split(strData, ":")
        Dim mData As Object
        Dim mChildData As cMessageTemplate
        For Each mData In arrTemp
            mChildData = New cMessageTemplate()
            mChildData.FromString(mData)
            If Not Me.dicList.ContainsKey(mChildData.NotificationName) Then
                Me.dicList.Add(mChildData.NotificationName, mChildData)
            End If
        Next
        mChildData = Nothing
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MessageTemplates.FromString")
    End Sub

    ''' <summary>
    ''' Each template writes its own encoded record, and the records are joined with ":" in the form
    ''' FromString reads; an empty dictionary gives an empty string.
    ''' </summary>
    Public Function ToStringValues() As String
        On Error GoTo ErrorHandler
        Dim mData As cMessageTemplate
        Dim strTemp As String
        Dim strData As String = ""
        If Me.dicList.Count > 0 Then
            For Each mData In Me.dicList.Values
                If Not mData Is Nothing Then
                    strTemp = mData.ToStringValues()
                    If strData <> "" Then
                        strData = strData & ":" & strTemp
                    Else
                        strData = strTemp
                    End If
                End If
            Next
        End If
        ToStringValues = strData
        mData = Nothing
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MessageTemplates.ToStringValues")
    End Function
End Class
''' <summary>
''' One notification template. NotificationName is the stored name used as its key in
''' cMessageTemplates, and NotificationValue holds its text.
''' </summary>
Public Class cMessageTemplate
    Public NotificationName As String
    Public NotificationValue As Object

    ''' <summary>
    ''' The record is split on ";" before decoding, so it reads back correctly only when neither
    ''' encoded part contains ";" or ":". Any parts after the second are ignored. A missing second
    ''' part raises an error, which this method leaves to its caller.
    ''' </summary>
    Public Sub FromString(ByVal strRecord As String)
        Dim strValues As Object = Split(strRecord, ";")
        NotificationName = DecodeValue(strValues(0))
        NotificationValue = DecodeValue(strValues(1))
    End Sub

    ''' <summary>
    ''' Produces "name;value" with both parts passed through EncodeValue, the record form that
    ''' FromString reads back.
    ''' </summary>
    Public Function ToStringValues() As String
        On Error GoTo ErrorHandler
        Dim strData As String
        strData = EncodeValue(Me.NotificationName) & ";"
        strData = strData & EncodeValue(Me.NotificationValue)
        ToStringValues = strData
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cMessageTemplate.ToStringValues")
    End Function
End Class
