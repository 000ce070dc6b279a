' Holds one ticket's field values, keyed by Outlook field name, and moves them between a
' SharePoint list item, values entered on the new-issue form, and notification mail text.
' cDataEmpty fills dicList in one of two ways: FromSharePointTicket reads a list item, and
' FromNewIssueForm copies the form values. ToSharePoint then turns each mapped field into a
' name/value pair and submits a "New" operation. ReplacePlaceHolderVariables replaces TIT_ tokens
' in mail text with the same values. Both directions rely on objSelectedConfigureList and its
' Mappings, which pair each SharePoint field with an Outlook field. cGeneralSettings keeps named
' settings and writes them to a single string: pairs are joined by ":", and each name is joined to
' its value by ";".
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Web
Imports Microsoft.Office.Interop.Outlook

Public Class cDataEmpty
    ''' <summary>
    ''' Keys are Outlook field names such as "SenderName", and values are stored as raw text.
    ''' FromSharePointTicket and FromNewIssueForm fill it, and GetOutlookFieldValue and
    ''' GetValidValue read it.
    ''' </summary>
    Public dicList As Dictionary(Of String, String)
    ''' <summary>
    ''' Keyed by SharePoint field name and built only through AddFieldValuePair. ToSharePoint hands
    ''' the whole dictionary to PerformSharePointOperation.
    ''' </summary>
    Public dicFieldsToUpdate As New Dictionary(Of String, cNameValuePair)
    ''' <summary>
    ''' Passed unchanged to PerformSharePointOperation. Nothing in this class adds entries to it.
    ''' </summary>
    Public dicAttachments As New Dictionary(Of String, cNameValuePair)

    Sub New()
        dicList = New Dictionary(Of String, String)()
    End Sub

    ''' <summary>
    ''' Returns False if no list is selected, if the list has no mappings, or if ConnectLists fails.
    ''' Otherwise it returns True, even when ServerPath is empty and nothing was loaded. If an error
    ''' reaches the handler, the function keeps its default result of False.
    ''' </summary>
    Public Function FromSharePointTicket(ByVal TicketID As String) As Boolean
        'Called after getcase - 20120404
        On Error GoTo ErrorHandler
        objSharePoint = New cSharePointConnection()
        Dim boolExecutionStatus As Boolean
        Dim mapFieldToAdd As cMapping

        'Service query object:
        Dim strViewFields As String
        Dim strQuery As String

        If objSelectedConfigureList Is Nothing Then Return False
        If objSelectedConfigureList.Mappings.dicList.Count = 0 Then Return False

        Call AssignSharePointPathAndName(objSharePoint)
        boolExecutionStatus = objSharePoint.ConnectLists(False)

        If boolExecutionStatus = False Then
            FromSharePointTicket = False
            Exit Function
        End If

        ' The view always asks for ID and for each mapped SharePoint field. Asterisks stand in for
        ' double quotes and are swapped at the Replace below, so a mapping to Title becomes
        ' <FieldRef Name="Title"></FieldRef>.
        strViewFields = "<FieldRef Name=*ID*></FieldRef>"
        For Each mapFieldToAdd In objSelectedConfigureList.Mappings.dicList.Values
            strViewFields = strViewFields & "<FieldRef Name=*" & mapFieldToAdd.SharePointField & "*></FieldRef>"
        Next
        strViewFields = Replace(strViewFields, "*", Chr(34))

        ' The CAML query matches items whose ID equals TicketID. Escaping TicketID keeps
        ' characters such as < or & from breaking the XML.
        strQuery = "<Where><Eq>"
        strQuery = strQuery & "<FieldRef Name=" & Chr(34) & _
            "ID" & Chr(34) & " />"
        strQuery = strQuery & "<Value Type=" & Chr(34) & _
            "Counter" & Chr(34) & ">" & System.Security.SecurityElement.Escape(TicketID) & "</Value>"
        strQuery = strQuery & "</Eq></Where>"

        If Not objSharePoint.ServerPath = "" Then
            Dim objList As XmlNode = objSharePoint.GetListItems(strViewFields, strQuery)

            'Parse the results of the query:
            Dim strSPName As String

            Dim objXmlNode As XmlNode
            Dim attLoop As XmlAttribute

            ' Rows are read from the child node at index 1 of the result. The returned XML must
            ' therefore have its row set in that position, or the loop below has nothing to read
            ' or fails.
            Dim RowSetNodes As XmlNode = objList.ChildNodes.Item(1)

            'Move each item's name and value into the dictionary
            For Each objXmlNode In RowSetNodes.ChildNodes
                If Not objXmlNode.Attributes Is Nothing Then

                    For Each attLoop In objXmlNode.Attributes
                        ' Each row attribute name carries an "ows_" prefix. Removing it turns
                        ' ows_Title into Title so it can be compared with SharePointField.
                        strSPName = Replace(attLoop.Name, "ows_", "")
                        For Each mapFieldToAdd In objSelectedConfigureList.Mappings.dicList.Values
                            If strSPName = mapFieldToAdd.SharePointField Then

                                ' Dictionary.Add raises an error on a duplicate key. If dicList
                                ' already holds this Outlook field, for example from an earlier
                                ' call or a second matching row, control jumps to the handler and
                                ' the remaining attributes are not read.
                                dicList.Add(mapFieldToAdd.OutlookField, attLoop.Value)
                                ' Stops at the first mapping whose SharePoint field matches. If
                                ' one SharePoint field is mapped to two Outlook fields, only the
                                ' first of them is filled.
                                Exit For
                            End If
                        Next
                    Next
                End If
            Next

        End If

        FromSharePointTicket = True

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetIssueBodyFromSharepointItem")
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the module-level form values into dicList, but only for Outlook fields the selected
    ''' list maps; unmapped fields get no entry. Empty form values are stored as "".
    ''' objSelectedConfigureList is not checked for Nothing here, so an unset list sends control to
    ''' the error handler.
    ''' </summary>
    Public Sub FromNewIssueForm()

        On Error GoTo ErrorHandler

        Dim mapFieldToAdd As cMapping
        Dim strTechName As String
        Dim strCallerFullName As String


        If objSelectedConfigureList.Mappings.dicList.Count > 0 Then
            For Each mapFieldToAdd In objSelectedConfigureList.Mappings.dicList.Values
                If Not mapFieldToAdd Is Nothing Then
                    Select Case mapFieldToAdd.OutlookField
                        Case "SenderContactNumber"
                            If Not strCallerContactNumber = "" Then
                                ' Add raises an error if the key is already in dicList. Only
                                ' SenderName and SenderEmailAddress below remove the old entry first.
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                    strCallerContactNumber)
                            Else
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                        "")
                            End If

                        Case "SenderCompanyName"
                            If Not strCallerCompanyName = "" Then
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                    strCallerCompanyName)
                            Else
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                        "")
                            End If
                        Case "ProblemCategory"
                            If Not strProblemCategory = "" Then
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                    strProblemCategory)
                            Else
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                        "")
                            End If
                        Case "ProblemType"
                            If Not strProblemType = "" Then
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                    strProblemType)
                            Else
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                        "")
                            End If

                        Case "ProblemStatus"
                            If Not strProblemStatus = "" Then
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                    strProblemStatus)
                            Else
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                        "")
                            End If

                        ' The technician value depends on the technician data type setting. When
                        ' it is 0 (person or group), the assignee's e-mail is resolved to a
                        ' display name through SharePoint. Otherwise the text in strAssignedTo is
                        ' used as it is.
                        Case "AssignTo"
                            'strTechFromEmailAddress is e-mail address.. need the full name
                            If objClientSettings.intSharePointDataTypeForTechnician = 0 Then
                                'if technician data type is person or group
                                If Not strAssignedToEmail = "" Then
                                    strTechName = GetSharePointUserName(strAssignedToEmail)
                                Else
                                    strTechName = ""
                                End If
                            Else
                                'if technician data type is text
                                strTechName = strAssignedTo
                            End If
                            ' This entry is added even when strTechName is empty, so AssignTo is
                            ' always present in dicList once mapped.
                            dicList.Add(mapFieldToAdd.OutlookField, _
                                strTechName)
                        Case "DueDate"
                            If strDueDate <> "" Then
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                    strDueDate)
                            Else
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                    "")
                            End If

                        Case "SenderName"
                            ' SenderName removes any earlier entry before adding, so a value
                            ' loaded earlier, for example by FromSharePointTicket, is overwritten.
                            ' Remove on a missing key simply returns False. In text mode an empty
                            ' strCallerName leaves the earlier value in place.
                            If objClientSettings.intSharePointDataTypeForCaller = 0 Then
                                'if caller data type is person or group
                                'the dictionary value is assigned by latest call to 'getcasevalue'

                                If Not strCallerEmail = "" Then
                                    strCallerFullName = GetSharePointUserName(strCallerEmail)
                                Else
                                    strCallerFullName = ""
                                End If
                                dicList.Remove(mapFieldToAdd.OutlookField)
                                dicList.Add(mapFieldToAdd.OutlookField, _
                                        strCallerFullName)

                            Else
                                'if caller data type is text
                                'the dictionary value is assigned by latest call to 'getcasevalue'
                                If Not strCallerName = "" Then
                                    dicList.Remove(mapFieldToAdd.OutlookField)
                                    dicList.Add(mapFieldToAdd.OutlookField, _
                                        strCallerName)
                                End If
                            End If

                        Case "SenderEmailAddress"

                            ' The e-mail entry is replaced only when strCallerEmail is non-empty.
                            ' Otherwise the earlier value stays, or the key stays absent.
                            If Not strCallerEmail = "" Then

                                dicList.Remove(mapFieldToAdd.OutlookField)
                                dicList.Add(mapFieldToAdd.OutlookField, strCallerEmail)
                            End If
                    End Select
                End If
            Next

            mapFieldToAdd = Nothing
        End If
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DataEmpty.FromNewIssueForm")
    End Sub

    ''' <summary>
    ''' Builds a fresh connection on every call and asks ConnectUser for the name that matches the
    ''' e-mail address. If an error occurs, the function returns its default String value.
    ''' </summary>
    Public Function GetSharePointUserName(ByVal strEmail As String) As String

        On Error GoTo ErrorHandler

        objSharePoint = New cSharePointConnection()
        Call AssignSharePointPathAndName(objSharePoint)
        GetSharePointUserName = objSharePoint.ConnectUser(strEmail, False)
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseData.GetSharePointUserName")
        Exit Function
    End Function

    ''' <summary>
    ''' Empty values are skipped, so SharePoint receives no entry for them. When two mappings share
    ''' a SharePoint field, the later value is appended after two HTML breaks, with its caption in
    ''' bold. For example, "Printer broken" plus "555-1234" with caption SenderContactNumber becomes
    ''' "Printer broken&lt;BR&gt;&lt;BR&gt;&lt;B&gt;SenderContactNumber:&lt;/B&gt; 555-1234".
    ''' </summary>
    Private Sub AddFieldValuePair(ByVal strFieldName As String, ByVal strFieldValue As String, ByVal strCaption As String)
        'assigned in form, displayed in get case
        'relevant fields get updated from form, insert, get..
        On Error GoTo ErrorHandler
        Dim nvpToUpdate As cNameValuePair
        If Not strFieldValue = "" Then

            If Me.dicFieldsToUpdate.ContainsKey(strFieldName) Then
                nvpToUpdate = Me.dicFieldsToUpdate.Item(strFieldName)

                If Not strCaption = "" Then
                    nvpToUpdate.FieldValue = nvpToUpdate.FieldValue & "<BR><BR><B>" & strCaption & ":</B> " & strFieldValue
                Else
                    nvpToUpdate.FieldValue = nvpToUpdate.FieldValue & "<BR><BR>" & strFieldValue
                End If

            Else
                nvpToUpdate = New cNameValuePair
                With nvpToUpdate
                    .FieldName = strFieldName
                    .FieldValue = strFieldValue
                End With
                Me.dicFieldsToUpdate.Add(strFieldName, nvpToUpdate)
            End If
        End If
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cTicketSP.AddFieldValuePair")
    End Sub

    ''' <summary>
    ''' Returns the result of PerformSharePointOperation for a "New" operation, or "" when the list
    ''' has no mappings. dicFieldsToUpdate is not cleared first, so a second call on the same object
    ''' appends every value again to the existing pairs.
    ''' </summary>
    Public Function ToSharePoint() As String
        'Called from create new case
        On Error GoTo ErrorHandler
        Dim mapFieldToAdd As cMapping



        If objSelectedConfigureList.Mappings.dicList.Count > 0 Then
            For Each mapFieldToAdd In objSelectedConfigureList.Mappings.dicList.Values
                If Not mapFieldToAdd Is Nothing Then
                    ' A field missing from dicList yields Nothing. Visual Basic treats Nothing as
                    ' equal to "", so AddFieldValuePair skips it. The Outlook field name is passed
                    ' as the caption, so any appended value is labelled with its Outlook field
                    ' name.
                    AddFieldValuePair(mapFieldToAdd.SharePointField, Me.GetOutlookFieldValue(mapFieldToAdd.OutlookField), mapFieldToAdd.OutlookField)
                End If
            Next

            ToSharePoint = PerformSharePointOperation("New", dicFieldsToUpdate, dicAttachments, "0")
        Else
            ToSharePoint = ""
        End If
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseData.ToSharePoint")
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the trimmed text, with non-numeric date strings converted by GetSharePointDate. The
    ''' numeric check runs first, so "42" stays as text while "4/5/2012" is converted. A missing key
    ''' returns Nothing.
    ''' </summary>
    Private Function GetOutlookFieldValue(ByVal strOutlookField As String) As Object
        'Called in UpdateSharePointEntry, IsCaseUpdated and ToSharePoint
        On Error GoTo ErrorHandler
        Dim ret As Object = Nothing
        If dicList.ContainsKey(strOutlookField) Then
            ret = Trim(dicList.Item(strOutlookField))

            If Not IsNumeric(ret) Then
                If IsDate(ret) Then
                    ret = GetSharePointDate(CType(ret, Date))
                End If
            End If
        End If
        GetOutlookFieldValue = ret
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cDataEmpty.GetOutlookFieldValue")
    End Function

    ''' <summary>
    ''' Returns "" for a missing key, so every placeholder is replaced with text even when the field
    ''' was never filled.
    ''' </summary>
    Private Function GetValidValue(ByVal strField As String) As String

        On Error GoTo ErrorHandler
        If dicList.ContainsKey(strField) Then
            GetValidValue = dicList.Item(strField)
        Else
            GetValidValue = ""
        End If

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cDataEmpty.GetValidValue")
    End Function

    Public Function ReplacePlaceHolderVariables(ByVal strContent As String, ByVal TicketID As String) As String
        On Error GoTo ErrorHandler
        Dim strTicketURL As String
        Dim strReplacedContent As String
        Dim strTicketID As String
        ' The ticket link is built from the ticket ID and the selected list's site URL and list
        ' name. It is then passed through GetTicketURLForNotificationEmail before being used in
        ' the text.
        strTicketURL = GetTicketURLToEmbedToMail(TicketID, objSelectedConfigureList.ListSiteURL, objSelectedConfigureList.ListName)
        strTicketURL = GetTicketURLForNotificationEmail(strTicketURL, TicketID)

        strReplacedContent = strContent

        ' The ID shown in mail carries the list's prefix code, while the raw TicketID is used only
        ' to build the URL.
        strTicketID = GetPrefixCodeAndID(TicketID, objSelectedConfigureList.PrefixCode, False)

        strReplacedContent = Replace(strReplacedContent, "TIT_TICKET_ID", strTicketID)
        strReplacedContent = Replace(strReplacedContent, "TIT_TICKET_URL", strTicketURL)
        strReplacedContent = Replace(strReplacedContent, "TIT_CALLER_NAME", Me.GetValidValue("SenderName"))
        strReplacedContent = Replace(strReplacedContent, "TIT_CALLER_EMAIL", Me.GetValidValue("SenderEmailAddress"))
        strReplacedContent = Replace(strReplacedContent, "TIT_CALLER_COMPANY", Me.GetValidValue("SenderCompanyName"))
        strReplacedContent = Replace(strReplacedContent, "TIT_CALLER_CONTACT_NUMBER", Me.GetValidValue("SenderContactNumber"))
        ' The technician token comes from the module-level strAssignedTo, not from dicList. It
        ' therefore shows the form's text value even when AssignTo holds a name resolved from
        ' SharePoint.
        strReplacedContent = Replace(strReplacedContent, "TIT_TECHNICIAN", strAssignedTo)
        strReplacedContent = Replace(strReplacedContent, "TIT_SUBJECT", Me.GetValidValue("Subject"))
        strReplacedContent = Replace(strReplacedContent, "TIT_BODY", Me.GetValidValue("HTMLBody"))

        strReplacedContent = Replace(strReplacedContent, "TIT_PROBLEM_CATEGORY", Me.GetValidValue("ProblemCategory"))
        strReplacedContent = Replace(strReplacedContent, "TIT_PROBLEM_TYPE", Me.GetValidValue("ProblemType"))
        strReplacedContent = Replace(strReplacedContent, "TIT_PROBLEM_STATUS", Me.GetValidValue("ProblemStatus"))
        strReplacedContent = Replace(strReplacedContent, "TIT_DUE_DATE", Me.GetValidValue("DueDate"))
        ' TIT_RESOLVED_DATE must be replaced before TIT_RESOLVED. In the other order the shorter
        ' token would match the start of the longer one and leave a stray "_DATE" after the
        ' Resolved value.
        strReplacedContent = Replace(strReplacedContent, "TIT_RESOLVED_DATE", Me.GetValidValue("ResolvedDate"))
        strReplacedContent = Replace(strReplacedContent, "TIT_RESOLVED", Me.GetValidValue("Resolved"))
        ' TIT_GENERATED_DATE is filled from the ReceivedTime field.
        strReplacedContent = Replace(strReplacedContent, "TIT_GENERATED_DATE", Me.GetValidValue("ReceivedTime"))

        ReplacePlaceHolderVariables = strReplacedContent

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cDataEmpty.ReplacePlaceHolderVariables")
        Exit Function
    End Function

End Class

Public Class cField
    Public sName As String
    Public sURL As String
    Public GUID As String
End Class

''' <summary>
''' One named setting. The value is typed Object, but SetValue and FromString store only strings in
''' it.
''' </summary>
Public Class cGeneralSetting
    Public strPropName As String
    Public strPropValue As Object
End Class

Public Class cGeneralSettings
    Public dicList As Dictionary(Of String, cGeneralSetting)

    Sub New()
        dicList = New Dictionary(Of String, cGeneralSetting)
    End Sub

    ''' <summary>
    ''' Updates the existing entry in place or adds a new one, and always stores the value as a
    ''' String. GetValue converts it back to the requested type.
    ''' </summary>
    Public Sub SetValue(ByVal PropName As String, ByVal strValue As String)
        Dim mySetting As cGeneralSetting
        On Error GoTo ErrorHandler
        If Me.dicList.ContainsKey(PropName) Then
            ' From here on, errors are skipped instead of reaching the handler. Err.Clear below
            ' discards any error raised on either branch.
            On Error Resume Next
            mySetting = Me.dicList.Item(PropName)
            mySetting.strPropValue = strValue
        Else
            mySetting = New cGeneralSetting()
            mySetting.strPropName = PropName
            mySetting.strPropValue = strValue
            Me.dicList.Add(PropName, mySetting)
        End If
        Err.Clear()
        mySetting = Nothing
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cGeneralSettings.SetValue")
    End Sub

    ''' <summary>
    ''' Converts the stored text to the requested VariantType. Non-numeric text gives 0 for Integer
    ''' and Long. A missing key gives the type's default: the default Date, "", False or 0. Any
    ''' other VariantType gives Nothing.
    ''' </summary>
    Public Function GetValue(ByVal PropName As String, Optional ByVal intDataType As Microsoft.VisualBasic.VariantType = VariantType.String) As Object
        Dim DefaultDateValue As Date
        Dim ReturnValue As Object
        On Error GoTo ErrorHandler
        Dim mySetting As cGeneralSetting
        If Me.dicList.ContainsKey(PropName) Then
            ' Errors are skipped from here on. A failed Date or String conversion therefore leaves
            ' ReturnValue as Nothing instead of reaching the handler.
            On Error Resume Next
            mySetting = Me.dicList.Item(PropName)
            Err.Clear()
            If Not mySetting Is Nothing Then
                Select Case intDataType
                    Case VariantType.String
                        ReturnValue = CType(mySetting.strPropValue, String)
                    Case VariantType.Boolean

                        On Error Resume Next
                        ' ReturnValue is set to False before the conversion. If CType fails and
                        ' the error is skipped, an unconvertible value such as "abc" still returns
                        ' False.
                        ReturnValue = False
                        ReturnValue = CType(mySetting.strPropValue, Boolean)
                        Err.Clear()

                    Case VariantType.Integer
                        If IsNumeric(mySetting.strPropValue) Then
                            ReturnValue = CType(mySetting.strPropValue, Integer)
                        Else
                            ReturnValue = 0
                        End If

                    Case VariantType.Long
                        If IsNumeric(mySetting.strPropValue) Then
                            ReturnValue = CType(mySetting.strPropValue, Long)
                        Else
                            ReturnValue = 0
                        End If

                    Case VariantType.Date
                        ReturnValue = CType(mySetting.strPropValue, Date)
                End Select
            End If
        Else
            Select Case intDataType
                Case VariantType.Date
                    ReturnValue = DefaultDateValue
                Case VariantType.String
                    ReturnValue = ""
                Case VariantType.Boolean
                    ReturnValue = False
                Case VariantType.Integer, VariantType.Long
                    ReturnValue = 0
            End Select
        End If
        mySetting = Nothing

        GetValue = ReturnValue

        Exit Function
ErrorHandler:
        ' Error -2147467259 is cleared and execution resumes at the next line. Any other error is
        ' reported, and the value gathered so far is returned.
        If Err.Number = -2147467259 Then
            Err.Clear()
            'no data type found
            Resume Next
        Else
            Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cGeneralSettings.GetValue")
        End If
        GetValue = ReturnValue
        Exit Function
    End Function

    ''' <summary>
    ''' An empty string leaves the current settings untouched. Any other input replaces dicList
    ''' completely. For example, "a;1:b;2" yields settings a and b after DecodeValue. When a name
    ''' appears twice, the first occurrence is kept.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
        Dim asSettingPair As Object
        Dim asEachSetting As Object
        Dim asValue As Object
        Dim mySetting As cGeneralSetting

        On Error GoTo ErrorHandler

        If StringToParse = "" Then Exit Sub
        asSettingPair = Split(StringToParse, ":")
        dicList = New Dictionary(Of String, cGeneralSetting)

        For Each asValue In asSettingPair

            ' A segment without ";" has no index 1, so reading the value raises an error. The
            ' handler then stops parsing, and dicList keeps only the settings read so far.
            asEachSetting = Split(CType(asValue, String), ";")
            mySetting = New cGeneralSetting()
            With mySetting
                .strPropName = DecodeValue(asEachSetting(0))
                .strPropValue = DecodeValue(asEachSetting(1))
            End With

            If Me.dicList.ContainsKey(mySetting.strPropName) = False Then
                Me.dicList.Add(mySetting.strPropName, mySetting)
            End If
        Next
        mySetting = Nothing
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cGeneralSettings.FromString")
    End Sub

    ''' <summary>
    ''' Writes settings in the layout FromString reads: each name and value pass through EncodeValue
    ''' and are joined by ";", and pairs are joined by ":". Two settings give
    ''' EncodeValue(a);EncodeValue(1):EncodeValue(b);EncodeValue(2), and an empty list gives "".
    ''' </summary>
    Public Function ToStringText() As String
        Dim mySetting As cGeneralSetting
        Dim strValue As String
        Dim strResult As String = ""
        On Error GoTo ErrorHandler
        If Me.dicList.Count > 0 Then
            For Each mySetting In Me.dicList.Values
                With mySetting
                    strValue = EncodeValue(.strPropName) & ";"
                    strValue = strValue & EncodeValue(.strPropValue)
                End With
                ' No separator goes before the first pair, so the result never starts with ":".
                If Not strResult = "" Then
                    strResult = strResult & ":" & strValue
                Else
                    strResult = strValue
                End If
            Next
        End If
        ToStringText = strResult

        mySetting = Nothing
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookSettings.ToString")
        Exit Function
    End Function

End Class
