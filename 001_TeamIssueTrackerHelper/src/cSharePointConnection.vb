Imports System.Net

''' <summary>
''' One connection to a SharePoint site (ServerPath) and one of its lists (ListGUID when set, else
''' ListName) through the site's web services. The site's stored credentials are used when there
''' are any, else those of the signed-in user. Connect first: ConnectLists sets up objSOAPLists,
''' which the other list members use.
''' </summary>
Public Class cSharePointConnection

    Public ServerPath As String = ""
    Public ListName As String = ""
    Public ListGUID As String = ""
    Public objSOAPLists As ListService.Lists

    Private Const SETTINGS_ITEM_TITLE As String = "TeamIssueTrackerSettingsItem"
    Private Const CUSTOM_LIST_TEMPLATE As Integer = 100

    ''' <summary>
    ''' The list reference the Lists service takes: the GUID when known, else the name.
    ''' </summary>
    Private Function fncListRef() As String
        If ListGUID <> "" Then
            fncListRef = ListGUID
        Else
            fncListRef = ListName
        End If
    End Function

    ''' <summary>
    ''' URL of a web service of the site, e.g. "Lists.asmx".
    ''' </summary>
    Private Function fncServiceURL(ByVal strService As String) As String
        fncServiceURL = fncClearEndSlash(ServerPath) & "/_vti_bin/" & strService
    End Function

    ''' <summary>
    ''' The user name and password stored for the site (ReadCredential); a "DOMAIN\user" name is
    ''' split into domain and user. Without a stored name, the signed-in user's credentials.
    ''' </summary>
    Private Function fncCredentials() As ICredentials
        Dim intSlash As Integer

        ReadCredential(ServerPath)
        If UserName = "" Then Return CredentialCache.DefaultCredentials

        intSlash = InStr(UserName, "\")
        If intSlash > 0 Then
            Return New NetworkCredential(Mid(UserName, intSlash + 1), Password, Left(UserName, intSlash - 1))
        End If
        Return New NetworkCredential(UserName, Password)
    End Function

    ''' <summary>
    ''' An XmlNode named strName holding the XML text strInnerXML, to pass to a service.
    ''' </summary>
    Private Function fncWrapXML(ByVal strName As String, ByVal strInnerXML As String) As XmlNode
        Dim objElement As XmlElement = New XmlDocument().CreateElement(strName)
        objElement.InnerXml = strInnerXML
        fncWrapXML = objElement
    End Function

    ''' <summary>
    ''' True unless an UpdateList result reports an error code for one of its fields.
    ''' </summary>
    Private Function fncUpdateListSucceeded(ByVal objResult As XmlNode) As Boolean
        Dim objCode As XmlNode

        For Each objCode In objResult.SelectNodes(".//*[local-name()='ErrorCode']")
            If objCode.InnerText <> "0x00000000" Then Return False
        Next
        fncUpdateListSucceeded = True
    End Function

    ''' <summary>
    ''' Sets up objSOAPLists for ServerPath and checks that the site answers. False when it does
    ''' not; the failure is reported only when blnShowError is set.
    ''' </summary>
    Public Function ConnectLists(ByVal blnShowError As Boolean) As Boolean
10:     On Error GoTo ErrorHandler

20:     objSOAPLists = New ListService.Lists
30:     objSOAPLists.Url = fncServiceURL("Lists.asmx")
40:     objSOAPLists.Credentials = fncCredentials()
50:     objSOAPLists.GetListCollection()
60:     ConnectLists = True
        Exit Function
ErrorHandler:
70:     If blnShowError Then subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.ConnectLists")
    End Function

    ''' <summary>
    ''' Checks through the Webs service that ServerPath is a site that answers. False when it is
    ''' not; the failure is reported only when blnShowError is set.
    ''' </summary>
    Public Function ConnectWebs(ByVal blnShowError As Boolean) As Boolean
10:     On Error GoTo ErrorHandler
        Dim objSOAPWebs As New WebService.Webs

20:     objSOAPWebs.Url = fncServiceURL("Webs.asmx")
30:     objSOAPWebs.Credentials = fncCredentials()
40:     objSOAPWebs.GetWeb(fncClearEndSlash(ServerPath))
50:     ConnectWebs = True
        Exit Function
ErrorHandler:
60:     If blnShowError Then subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.ConnectWebs")
    End Function

    ''' <summary>
    ''' The display name of the site user with the e-mail address strEmail; "" when the site does
    ''' not know the address or cannot be reached (reported only when blnShowError is set).
    ''' </summary>
    Public Function ConnectUser(ByVal strEmail As String, ByVal blnShowError As Boolean) As String
10:     On Error GoTo ErrorHandler
        Dim objSOAPUsers As New UsersService.UserGroup
        Dim objResult As XmlNode
        Dim objUser As XmlNode

20:     ConnectUser = ""
30:     objSOAPUsers.Url = fncServiceURL("UserGroup.asmx")
40:     objSOAPUsers.Credentials = fncCredentials()
50:     objResult = objSOAPUsers.GetUserLoginFromEmail(fncWrapXML("Users", "<User Email=""" & System.Security.SecurityElement.Escape(strEmail) & """/>"))

60:     For Each objUser In objResult.ChildNodes
70:         If objUser.LocalName = "User" Then
80:             ConnectUser = objUser.Attributes("DisplayName").Value
90:             Exit For
            End If
        Next
        Exit Function
ErrorHandler:
100:    If blnShowError Then subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.ConnectUser")
    End Function

    ''' <summary>
    ''' The list's items: strViewFields is a run of FieldRef elements ("" for every field) and
    ''' strQuery a CAML Where element ("" for every item). Returns the listitems node as the
    ''' service sends it, so ChildNodes(1) is the rs:data element with the z:row rows. Errors go
    ''' to the caller.
    ''' </summary>
    Public Function GetListItems(ByVal strViewFields As String, ByVal strQuery As String) As XmlNode
        GetListItems = objSOAPLists.GetListItems(fncListRef(), "", fncWrapXML("Query", strQuery), fncWrapXML("ViewFields", strViewFields), "", Nothing, "")
    End Function

    ''' <summary>
    ''' Runs one or more Method elements as a batch on the list and returns the Results node, one
    ''' Result per Method. Errors go to the caller.
    ''' </summary>
    Public Function UpdateListItems(ByVal strBatch As String) As XmlNode
        Dim objBatch As XmlNode = fncWrapXML("Batch", strBatch)

        CType(objBatch, XmlElement).SetAttribute("OnError", "Continue")
        UpdateListItems = objSOAPLists.UpdateListItems(fncListRef(), objBatch)
    End Function

    ''' <summary>
    ''' The List node of the list strListGUID, or strListName when no GUID is given; it carries
    ''' the list's attributes (ID, Title, Created...) and its Fields. Nothing when the list does
    ''' not exist or cannot be read (reported only when blnShowError is set).
    ''' </summary>
    Public Function GetListInfo(ByVal strListGUID As String, ByVal strListName As String, ByVal blnShowError As Boolean) As XmlNode
10:     On Error GoTo ErrorHandler

20:     If strListGUID <> "" Then strListName = strListGUID
30:     GetListInfo = objSOAPLists.GetList(strListName)
        Exit Function
ErrorHandler:
40:     If blnShowError Then subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.GetListInfo")
    End Function

    ''' <summary>
    ''' The Field nodes of list strListRef (a GUID or a name) keyed by their internal Name, the
    ''' first of a name kept; hidden fields only when blnIncludeHidden is set. Empty when the list
    ''' does not exist.
    ''' </summary>
    Public Function GetListFields(ByVal strListRef As String, ByVal blnIncludeHidden As Boolean) As Dictionary(Of String, XmlNode)
        Dim dicFields As New Dictionary(Of String, XmlNode)
        Dim objList As XmlNode
        Dim objFields As XmlNode
        Dim objField As XmlNode

        objList = GetListInfo("", strListRef, False)
        If objList IsNot Nothing Then
            For Each objFields In objList.ChildNodes
                If objFields.LocalName = "Fields" Then
                    For Each objField In objFields.ChildNodes
                        If objField.LocalName = "Field" AndAlso objField.Attributes("Name") IsNot Nothing Then
                            If (blnIncludeHidden Or UCase(objField.Attributes("Hidden")?.Value) <> "TRUE") And Not dicFields.ContainsKey(objField.Attributes("Name").Value) Then
                                dicFields.Add(objField.Attributes("Name").Value, objField)
                            End If
                        End If
                    Next
                End If
            Next
        End If
        GetListFields = dicFields
    End Function

    ''' <summary>
    ''' True when the list ListName exists on the site ServerPath; False as well when the site
    ''' cannot be reached.
    ''' </summary>
    Public Function SettingsListExists() As Boolean
        If ConnectLists(False) Then
            SettingsListExists = GetListInfo("", ListName, False) IsNot Nothing
        End If
    End Function

    ''' <summary>
    ''' Creates the custom list ListName with the description given.
    ''' </summary>
    Public Function AddList(ByVal strDescription As String) As Boolean
10:     On Error GoTo ErrorHandler

20:     objSOAPLists.AddList(ListName, strDescription, CUSTOM_LIST_TEMPLATE)
30:     AddList = True
        Exit Function
ErrorHandler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.AddList")
    End Function

    ''' <summary>
    ''' Adds to the list the fields of a run of Method elements, each holding one Field.
    ''' </summary>
    Public Function AddNewFields(ByVal strFieldsXML As String) As Boolean
10:     On Error GoTo ErrorHandler

20:     AddNewFields = fncUpdateListSucceeded(objSOAPLists.UpdateList(fncListRef(), Nothing, fncWrapXML("Fields", strFieldsXML), Nothing, Nothing, ""))
        Exit Function
ErrorHandler:
30:     subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & strFieldsXML, Err.Number, Erl, "cSharePointConnection.AddNewFields")
    End Function

    ''' <summary>
    ''' Changes existing fields of the list to those of a run of Method elements.
    ''' </summary>
    Private Function UpdateFields(ByVal strFieldsXML As String) As Boolean
        UpdateFields = fncUpdateListSucceeded(objSOAPLists.UpdateList(fncListRef(), Nothing, Nothing, fncWrapXML("Fields", strFieldsXML), Nothing, ""))
    End Function

    ''' <summary>
    ''' Creates the one settings item, found later by its Title.
    ''' </summary>
    Public Function AddSettingItem() As Boolean
10:     On Error GoTo ErrorHandler
        Dim objResult As XmlNode

20:     objResult = UpdateListItems("<Method ID=""1"" Cmd=""New"">" & fncAddField("Title", SETTINGS_ITEM_TITLE) & "</Method>")
30:     AddSettingItem = (objResult.FirstChild.ChildNodes(0).InnerText = "0x00000000")
        Exit Function
ErrorHandler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.AddSettingItem")
    End Function

    ''' <summary>
    ''' Makes strField a Choice field offering the values of the array VarList. With no display
    ''' name given the field keeps its present one.
    ''' </summary>
    Public Function PopulateListValuesToChoiceField(ByVal strField As String, ByVal strDisplayName As String, ByVal VarList As Object) As Boolean
10:     On Error GoTo ErrorHandler

20:     If strDisplayName = "" Then
30:         strDisplayName = GetListFields(fncListRef(), True).Item(strField).Attributes("DisplayName").Value
        End If
40:     PopulateListValuesToChoiceField = UpdateFields(ChoicesValuesSP(strField, strDisplayName, VarList))
        Exit Function
ErrorHandler:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.PopulateListValuesToChoiceField")
    End Function

    ''' <summary>
    ''' Turns the Note field strField into a rich text (full HTML) Note field, so that a body with
    ''' images is kept. Other data types have no schema to change and return False.
    ''' </summary>
    Public Function UpdateSharePointCaseFieldSchema(ByVal strField As String, ByVal strDisplayName As String, ByVal strDataType As String) As Boolean
10:     On Error GoTo ErrorHandler

20:     If strDataType = "Note" Then
30:         UpdateSharePointCaseFieldSchema = UpdateFields(NoteFieldRTF(strField, strDisplayName))
        End If
        Exit Function
ErrorHandler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointConnection.UpdateSharePointCaseFieldSchema")
    End Function

    ''' <summary>
    ''' Adds one field of SharePoint type strDataType, shown as strFieldName.
    ''' </summary>
    Public Function AddSingleField(ByVal strFieldName As String, ByVal strDataType As String) As Boolean
        AddSingleField = AddNewFields(NewFieldSP(strFieldName, strDataType))
    End Function

End Class
