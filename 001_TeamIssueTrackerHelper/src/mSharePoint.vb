' Builds CAML batch and field-definition XML as text and sends create, update and delete requests
' for items of a SharePoint list through cSharePointConnection. It also moves an Outlook item's
' attachments onto list items by way of temporary files. Item reads and writes first point the
' shared objSharePoint at the list chosen in objSelectedConfigureList with
' AssignSharePointPathAndName and then call ConnectLists, so that object is replaced on each such
' operation. Field names come from that list's Outlook-to-SharePoint mappings through
' GetSharePointFieldName. Attachments flow from CopyAttachmentsToTicket, which saves files to a
' temp folder and fills a dictionary keyed by lower-case file name, to PerformSharePointOperation
' or UpdateCaseBodyInSharePoint, which read ows_ID from the response and only then call
' AttachFilesToSharePointItem to upload and delete those files. Most methods send errors, with
' their Erl line labels, to subGlobalErrorHandler.
Imports System.Web.Services.Protocols
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook

Public Module mSharePoint

    Public Const CONST_NEW_FIELD As String = "[NEW LIST FIELD]"
    Public Const CONST_CONTAINS As String = "Contains"

    ''' <summary>
    ''' Used by GetSharePointDate. T and Z are not .NET custom format specifiers, so both are
    ''' written as literal characters, while each colon is the culture's time separator.
    ''' </summary>
    Public Const SHAREPOINT_DATE_FORMAT As String = "yyyy-MM-ddTHH:mm:ssZ"

    Public Const TTS_SETTINGS_LIST As String = "TeamIssueTrackerSettings"

#Region "Values"

    ''' <summary>
    ''' Declared without As, so it returns an Object holding the formatted String. dtDate is turned
    ''' into text and parsed back by Date.Parse before formatting. No time zone conversion is done,
    ''' so the local clock time is written, followed by the literal Z.
    ''' </summary>
    Public Function GetSharePointDate(ByVal dtDate As Date)
        GetSharePointDate = Date.Parse(dtDate).ToString(SHAREPOINT_DATE_FORMAT)
    End Function


#End Region
    ''' <summary>
    ''' Returns a bare Field element with only Type and DisplayName, without the Method wrapper or
    ''' Name that NewFieldSP adds. For example, NewSharePointField("Owner", "Text") gives &lt;Field
    ''' Type="Text" DisplayName="Owner"/&gt;.
    ''' </summary>
    Public Function NewSharePointField(ByVal FieldName As String, ByVal DataType As String) As String

        Dim strString As String

        ' Asterisks stand in for double quotes while the string is built and are swapped in one
        ' Replace, so an asterisk inside FieldName or DataType also turns into a quote.
        strString = Replace("<Field Type=*" & DataType & "* DisplayName=*" & FieldName & "*/>", "*", """")

        NewSharePointField = strString

    End Function

#Region "Retrieve values from XML"

    ''' <summary>
    ''' Looks up the SharePoint field mapped to an Outlook field name in the shared
    ''' objSelectedConfigureList. When no list is selected it shows a message box and returns "",
    ''' which then matches no non-empty name in callers such as ChoicesValuesSP.
    ''' </summary>
    Public Function GetSharePointFieldName(ByVal strOutlookFieldName As String) As String
10:     Dim strCorrespondingSPName As String = ""

20:     On Error GoTo ErrorHandler
30:     If objSelectedConfigureList IsNot Nothing Then
40:         strCorrespondingSPName = objSelectedConfigureList.Mappings.GetSharePointField(strOutlookFieldName)
        Else
60:         MsgBox("objSelectedConfigureList is nothing")
        End If
70:     GetSharePointFieldName = strCorrespondingSPName
80:     Exit Function
' On a trapped error the result is never assigned, so the function returns Nothing after the
' global handler runs.
ErrorHandler:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetSharePointFieldName")
    End Function

#End Region

#Region "Actions in SharePoint"

    ''' <summary>
    ''' Cuts a list URL down to the part starting at its /lists/ segment, found without regard to
    ''' case, and always returns the result lower-cased.
    ''' </summary>
    Public Function GetListViewURLRelative(ByVal strRawUrl As String) As String

10:     On Error GoTo ErrorHandler
        Dim strString As String = ""
        Dim iStarted As Integer

        ' InStr is 1-based and the search runs on a lower-cased copy of the same length, so the
        ' position also fits the original string. For "/sites/Team/Lists/Issues/AllItems.aspx",
        ' iStarted is 12, Right keeps 38 - 11 = 27 characters, and the result is
        ' "/lists/issues/allitems.aspx".
        iStarted = InStr(LCase(strRawUrl), "/lists/")
        If iStarted > 0 Then
            strString = Right(strRawUrl, Len(strRawUrl) - (iStarted - 1))
        End If

        '/// Could not identify, return itself
        If strString = "" Then

            ' A URL with no /lists/ segment, or an empty one, comes back whole, still lower-cased
            ' below.
            strString = strRawUrl

        End If

        GetListViewURLRelative = LCase(strString)

        Exit Function
ErrorHandler:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.GetListViewURLRelative")
    End Function

    ''' <summary>
    ''' Maps an Outlook field type name to the SharePoint Type attribute used by the field builders
    ''' in this module. Any name not listed returns "".
    ''' </summary>
    Public Function GetEquivalentSharePointDataType(ByVal strOutlookDataType As String) As String
        Dim strString As String = ""

        '/// Used to be based on the Outlook field type
        Select Case strOutlookDataType
            Case "Yes/No"
                strString = "Boolean"

            Case "Text"
                strString = "Text"

            Case "Date/Time"
                strString = "DateTime"

            ' Numeric and Integer both give Number. Apart from these, only Yes/No and Date/Time
            ' are renamed, and every other listed name passes through unchanged.
            Case "Numeric", "Integer"
                strString = "Number"

            Case "Currency"
                strString = "Currency"

            Case "Note"
                strString = "Note"

            Case "Choice"
                strString = "Choice"

            Case "User"
                strString = "User"

            Case "LookupMulti"
                strString = "LookupMulti"

        End Select

        GetEquivalentSharePointDataType = strString

    End Function

    ''' <summary>
    ''' Builds a Method holding a Choice field. FillInChoice is TRUE only in two cases: the field is
    ''' mapped to ProblemCategory or ProblemType and intAllowOwnProblemCategoryTypeValue is set, or
    ''' it is mapped to ProblemStatus and intAllowOwnProblemStatusValue is set. Category and type
    ''' share one setting. VarList must be an array. An empty one, with UBound -1, gives no CHOICES
    ''' element, and Nothing raises an error that goes to the handler. Choice values are written
    ''' HTML-encoded, and any * in names or values becomes a double quote.
    ''' </summary>
    Public Function ChoicesValuesSP(ByVal strName As String, ByVal strDisplayName As String, ByVal VarList As Object) As String

10:     Dim strString As String
20:     Dim strFillInChoice As String
30:     Dim strChoice As String
40:     Dim blnAllowOwnValue As Boolean = False

50:     On Error GoTo ErrorHandler
60:     If GetSharePointFieldName("ProblemCategory") = strName Then
70:         If objTeamSettings.intAllowOwnProblemCategoryTypeValue Then
80:             blnAllowOwnValue = True
            End If
90:     ElseIf GetSharePointFieldName("ProblemType") = strName Then
100:        If objTeamSettings.intAllowOwnProblemCategoryTypeValue Then
110:            blnAllowOwnValue = True
            End If
120:    ElseIf GetSharePointFieldName("ProblemStatus") = strName Then
130:        If objTeamSettings.intAllowOwnProblemStatusValue Then
140:            blnAllowOwnValue = True
            End If
        End If

150:    If blnAllowOwnValue Then
160:        strFillInChoice = "FillInChoice=*TRUE*"
        Else
170:        strFillInChoice = "FillInChoice=*FALSE*"
        End If

180:    strString = "<Method ID=*1*>"
190:    strString = strString & "<Field Type=*Choice* Name=*" & strName & "* DisplayName=*" & strDisplayName & "* " & strFillInChoice & " Required=*FALSE* FromBaseType=*TRUE*>"

200:    If UBound(VarList) <> -1 Then

210:        strString = strString & "<CHOICES>"

220:        For Each strChoice In VarList

230:            strString = strString & "<CHOICE>" & fncHTMLEncode(strChoice) & "</CHOICE>"
            Next

250:        strString = strString & "</CHOICES>"

        End If

260:    strString = strString & "</Field></Method>"
270:    ChoicesValuesSP = Replace(strString, "*", """")

        ' Skips the handler on success. If an error reaches it, for example when VarList is not an
        ' array, ChoicesValuesSP returns Nothing.
        Exit Function
ErrorHandler:
290:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.ChoicesValuesSP")
    End Function

    ''' <summary>
    ''' Returns one Method with ID 1 that defines a rich-text Note field in full HTML mode showing
    ''' ten lines, with Name and DisplayName set separately. Unlike NewFieldSP with type Note, the
    ''' ID is fixed and NumLines is always given. Both names are inserted without encoding. For
    ''' example, ("Body", "Issue Body") gives a Field with Name="Body" and DisplayName="Issue Body".
    ''' </summary>
    Public Function NoteFieldRTF(ByVal strName As String, ByVal strDisplayName As String) As String

10:     Dim strBuilder As String

        On Error GoTo ErrorHandler

20:     strBuilder = "<Method ID=*1*>"
30:     strBuilder = strBuilder & "<Field Type=*Note* Name=*" & strName & "* DisplayName=*" & strDisplayName & "* RichText=*TRUE* RichTextMode=*FullHtml* NumLines=*10* Required=*FALSE* FromBaseType=*TRUE* />"
40:     strBuilder = strBuilder & "</Method>"

50:     NoteFieldRTF = Replace(strBuilder, "*", """")
        Exit Function
ErrorHandler:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.NoteFieldRTF")
    End Function

    ''' <summary>
    ''' Defines a multi-value lookup field on the same list (List="Self") whose ShowField is the
    ''' SharePoint field mapped to the Outlook "Subject" field. StaticName repeats strName. When no
    ''' mapping is found, ShowField is written empty.
    ''' </summary>
    Public Function LookUpFieldMultipleValues(ByVal strName As String, ByVal strDisplayName As String) As String

10:     Dim strString As String
20:     Dim strLookupField As String

        On Error GoTo ErrorHandler

30:     strString = "<Method ID=*1*>"
40:     strLookupField = GetSharePointFieldName("Subject")
50:     strString = strString & "<Field Type=*LookupMulti* Name=*" & strName & "* DisplayName=*" & strDisplayName & "* Required=*FALSE* Mult=*TRUE* List=*Self* ShowField=*" & strLookupField & "* StaticName=*" & strName & "* />"

60:     strString = strString & "</Method>"
70:     LookUpFieldMultipleValues = Replace(strString, "*", """")
        Exit Function
ErrorHandler:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.LookUpFieldMultipleValues")
    End Function

    ''' <summary>
    ''' Builds one Method, numbered by ID, that creates a field. Name is written only when
    ''' blnSameNameAndDisplayName is set, except for LookupMulti, which always sets Name and
    ''' StaticName to FieldName and shows the mapped Subject field of the same list. For Note,
    ''' blnPlainNote picks plain text over full-HTML rich text. Other types get only Type, the
    ''' optional Name and DisplayName. For example, NewFieldSP("Owner", "Text", 3, True) gives
    ''' &lt;Method ID="3"&gt;&lt;Field Type="Text" Name="Owner"
    ''' DisplayName="Owner"/&gt;&lt;/Method&gt;.
    ''' </summary>
    Public Function NewFieldSP(ByVal FieldName As String, ByVal DataType As String, Optional ByVal ID As Integer = 1, Optional ByVal blnSameNameAndDisplayName As Boolean = False, Optional ByVal blnPlainNote As Boolean = False) As String

        Dim strString As String
        Dim strNameTag As String = ""
        Dim strLookupField As String
        Dim strNoteType As String

10:     If blnSameNameAndDisplayName Then
20:         strNameTag = " Name=*" & FieldName & "*"
        End If


        ' The name tag above is built before the handler is set. From here on, an error goes to
        ' the global handler and the method returns Nothing.
        On Error GoTo ErrorHandler

30:     strString = "<Method ID=*" & ID & "*>"

40:     If DataType = "LookupMulti" Then

50:         strLookupField = GetSharePointFieldName("Subject")
60:         strString = strString & "<Field Type=*LookupMulti* DisplayName=*" & FieldName & "* Required=*FALSE* Mult=*TRUE* List=*Self* ShowField=*" & strLookupField & "* StaticName=*" & FieldName & "* Name=*" & FieldName & "* />"

70:     ElseIf DataType = "Note" Then

80:         If blnPlainNote = False Then
90:             strNoteType = "RichText=*TRUE* RichTextMode=*FullHtml*"
            Else
100:            strNoteType = "RichText=*FALSE*"
            End If

110:        strString = strString & "<Field Type=*Note* " & strNameTag & " DisplayName=*" & FieldName & "* " & strNoteType & " Required=*FALSE* FromBaseType=*TRUE* />"
        Else
120:        strString = strString & "<Field Type=*" & DataType & "*" & strNameTag & " DisplayName=*" & FieldName & "*/>"

        End If

130:    strString = strString & "</Method>"
140:    strString = Replace(strString, "*", """")

150:    NewFieldSP = strString
        Exit Function
ErrorHandler:
160:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.NewFieldSP")

    End Function

#End Region

#Region "Upload of items in Lists"

    ''' <summary>
    ''' Reads a whole file into a byte array in one ReadBytes call. On an error it shows a message
    ''' box and returns Nothing, and AttachFilesToSharePointItem passes that result straight into
    ''' AddAttachment under Resume Next.
    ''' </summary>
    Public Function FileToByte(ByVal fname As String) As Byte()

10:     On Error GoTo ErrorHandler
        Dim thefileinfo As System.IO.FileInfo = New System.IO.FileInfo(fname)
        ' The length is taken before the file is opened. ReadBytes asks for that many bytes and
        ' returns fewer if the stream ends sooner.
        Dim sizeofthefile As Long = thefileinfo.Length
        Dim thefile As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
        Dim reader As BinaryReader = New BinaryReader(thefile)

20:     FileToByte = reader.ReadBytes(sizeofthefile)

30:     reader.Close()
40:     thefile.Close()
        Exit Function
ErrorHandler:
60:     MsgBox("File error: " & Err.Description)
    End Function


    '****************************************
    '* Function:  fncHTMLEncode
    '* Purpose: Encode a string for HTML display
    '	strToEncode: String to be encoded
    '
    '*****************************************

    Public Function fncHTMLEncode(ByVal strToEncode As String) As String

10:     On Error Resume Next

        ' Convert special characters to HTML
        Dim strEncoded As String = strToEncode
        ' HTML character encoding.
        ' Ampersand MUST be replaced first or script will fail.

20:     strEncoded = Replace(strEncoded, "&", "&amp;")
30:     strEncoded = Replace(strEncoded, "<", "&lt;")
40:     strEncoded = Replace(strEncoded, ">", "&gt;")

        ' Return encoded string

50:     fncHTMLEncode = strEncoded

60:     Err.Clear()

    End Function

    ''' <summary>
    ''' Wraps one value as &lt;Field Name ="name"&gt;value&lt;/Field&gt; for a New or Update method.
    ''' Only the value goes through fncHTMLEncode, which escapes &amp;, &lt; and &gt; but not
    ''' quotes. The field name is inserted as is. For example, fncAddField("Title", "A &amp; B")
    ''' gives &lt;Field Name ="Title"&gt;A &amp;amp; B&lt;/Field&gt;.
    ''' </summary>
    Public Function fncAddField(ByVal strFieldName As String, ByVal strValue As String) As String

        'This function is internal for CAML. This format cannot be used to add CAML data.

        Dim strField As String

10:     strField = "<Field Name ="
20:     strField = strField & """" & strFieldName & """>"
30:     strField = strField & fncHTMLEncode(strValue)
40:     strField = strField & "</Field>"
50:     fncAddField = strField

    End Function


#Region "Variables, Tables and Files"
    '*****************************************************
    '* Variables, Tables and Files
    '*****************************************************

    Public UserName As String
    Public Password As String
    ''' <summary>
    ''' Every occurrence of this text in the body value is replaced by the item ID in
    ''' UpdateCaseBodyInSharePoint before the body is written.
    ''' </summary>
    Public Const CASE_ID_CID As String = "**X**"
    Public RememberCredential As Boolean = False

    Public Cancelled As Boolean = False
    Public blnNotEnoughCredential As Boolean = False

#End Region

#Region "Attachments"

    ''' <summary>
    ''' Copies the site URL, list name and list GUID of the selected list onto the connection.
    ''' Callers do this before ConnectLists, which receives no list details of its own.
    ''' </summary>
    Public Sub AssignSharePointPathAndName(ByVal objSharePoint As cSharePointConnection)
10:     On Error GoTo ErrorHandler

20:     With objSharePoint
30:         .ServerPath = objSelectedConfigureList.ListSiteURL
40:         .ListName = objSelectedConfigureList.ListName
50:         .ListGUID = objSelectedConfigureList.ListGUID
        End With
        Exit Sub
ErrorHandler:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Mappings.AssignSharePointPathAndName")
    End Sub

#End Region

#Region "Update values/items/fields of a Case/item"
    ''' <summary>
    ''' Writes the body field to the existing item strReportID, with every CASE_ID_CID placeholder
    ''' replaced by strReportID, plus the optional resolved and resolved-date fields. Returns the
    ''' ows_ID from the response, "" when there is none or the connection fails, and Nothing when
    ''' objBodyNamePair is Nothing. Attachments are uploaded only when the item came back, and in "Update" mode, so
    ''' files already on the item are skipped.
    ''' </summary>
    Public Function UpdateCaseBodyInSharePoint(ByVal strReportID As String, _
                                               ByVal objBodyNamePair As cNameValuePair, _
                                         Optional ByVal objResolvedNamePair As cNameValuePair = Nothing, _
                                         Optional ByVal dicAttachments As Dictionary(Of String, cNameValuePair) = Nothing, _
                                         Optional ByVal objResolvedDateNamePair As cNameValuePair = Nothing) As String

        On Error GoTo ErrorHandler

        If objBodyNamePair Is Nothing Then Exit Function

10:     Dim strString As String = ""
        Dim objResponse As Xml.XmlNode
        Dim aAttribute As System.Xml.XmlAttribute
        Dim strResultID As String

30:     strResultID = ""

        ' The list view handed to AttachFilesToSharePointItem is the list GUID when the connection
        ' has one, else the list name. That call uses the SOAP client of the objSharePoint created
        ' here.
        Dim bConnected As Boolean
40:     Dim strConnectedListName As String
50:     Dim strConnectedListGUID As String
60:     Dim strConnectedListView As String


72:     bConnected = True

73:     objSharePoint = New cSharePointConnection

74:     AssignSharePointPathAndName(objSharePoint)
75:     bConnected = objSharePoint.ConnectLists(False)

76:     If bConnected Then


            'List Name
77:         strConnectedListName = objSharePoint.ListName
            'List GUID
78:         strConnectedListGUID = objSharePoint.ListGUID

            'Define the List View
79:         If strConnectedListGUID <> "" Then

80:             strConnectedListView = strConnectedListGUID

            Else
81:             strConnectedListView = strConnectedListName
            End If

        Else
            UpdateCaseBodyInSharePoint = ""
82:         Exit Function
        End If



        ' The batch lists ID first, then the body, then the optional resolved and resolved-date
        ' fields. In the response, node 1 of the first child is read as the returned row. That is
        ' the node after the one DeleteItemFromSharePoint reads as the status code, and its ows_ID
        ' becomes the result.
        On Error GoTo ErrorHandler

100:    If Not (objSharePoint Is Nothing) Then

110:        strString = Replace("<Method ID='1' Cmd='Update'>", "'", """")

            'Add the ID
120:        strString = strString & "<Field Name='ID'>" & fncHTMLEncode(strReportID) & "</Field>"

130:        strString = strString & fncAddField(objBodyNamePair.FieldName, Replace(objBodyNamePair.FieldValue, CASE_ID_CID, strReportID))

            'add the resolve now subject
140:        If objResolvedNamePair IsNot Nothing Then
150:            strString = strString & fncAddField(objResolvedNamePair.FieldName, objResolvedNamePair.FieldValue)
            End If
            ' The value is written as supplied, with only HTML encoding; no date formatting
            ' happens here.
            If objResolvedDateNamePair IsNot Nothing Then
                strString = strString & fncAddField(objResolvedDateNamePair.FieldName, objResolvedDateNamePair.FieldValue)
            End If

160:        strString = strString & "</Method>"
170:        objResponse = objSharePoint.UpdateListItems(strString)

180:        If objResponse IsNot Nothing Then

190:            If objResponse.HasChildNodes Then
200:                If objResponse.FirstChild.HasChildNodes Then
                        'Pick up the header and description of the first result
210:                    For Each aAttribute In objResponse.FirstChild.ChildNodes(1).Attributes
220:                        If aAttribute.Name = "ows_ID" Then
230:                            strResultID = aAttribute.Value
240:                            Exit For
                            End If
                        Next
                    End If
                End If

                'Attach only when the item exists
260:            If strResultID <> "" Then
280:                If dicAttachments IsNot Nothing Then
290:                    AttachFilesToSharePointItem("Update", strConnectedListView, strReportID, dicAttachments)
                    End If
                End If

            End If

300:        UpdateCaseBodyInSharePoint = strResultID
        End If

310:    objResponse = Nothing
320:    aAttribute = Nothing
        Exit Function
ErrorHandler:
        ' The CAML text built so far is added to the message so the failing batch can be seen. The
        ' function then returns Nothing, since its result is assigned only after a response is
        ' parsed or a connect fails.
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & strString, Err.Number, Erl, "modSharePoint.UpdateCaseBodyInSharePoint")

    End Function
#End Region

#Region "Delete Items in SharePoint"

    ''' <summary>
    ''' Deletes one list item by ID and reports the outcome as a Boolean; strCaseID is ByRef but
    ''' only read. The status code text in the response decides the result. "0x00000000" and
    ''' "0x81020016" give True, while any other code, no response or a failed connection give False.
    ''' </summary>
    Public Function DeleteItemFromSharePoint(ByRef strCaseID As String) As Boolean

        Dim strString As String = ""
        Dim blnSuccess As Boolean
        Dim bConnected As Boolean

        Dim objResponse As System.Xml.XmlNode

        Dim strConnectedListName As String
        Dim strConnectedListGUID As String
        Dim strConnectedListView As String
        '//// Check first

        bConnected = True

        blnSuccess = False

        ' Replaces the shared connection, as the other item operations do.
        objSharePoint = New cSharePointConnection
        AssignSharePointPathAndName(objSharePoint)
        bConnected = objSharePoint.ConnectLists(False)

        If bConnected Then

            'List Name
            strConnectedListName = objSharePoint.ListName
            'List GUID
            strConnectedListGUID = objSharePoint.ListGUID

            'Define the List View
            If strConnectedListGUID <> "" Then

                strConnectedListView = strConnectedListGUID

            Else
                strConnectedListView = strConnectedListName
            End If

        Else
            DeleteItemFromSharePoint = False
            Exit Function
        End If

        ' Errors raised while connecting are not trapped by this method and reach the caller. The
        ' handler covers only the request and response steps, and a trapped error returns False
        ' because the Boolean result defaults to False.
        On Error GoTo ErrorHandler

        If objSharePoint IsNot Nothing Then

            strString = Replace("<Method ID='1' Cmd='Delete'>", "'", """")
            ' The ID is HTML-encoded like any other value, and no field values are sent for a
            ' delete.
            strString = strString & "<Field Name='ID'>" & fncHTMLEncode(strCaseID) & "</Field>"
            strString = strString & "</Method>"

            objResponse = objSharePoint.UpdateListItems(strString)

            If objResponse IsNot Nothing Then

                Dim strResult As String

                If objResponse.HasChildNodes Then

                    If objResponse.FirstChild.HasChildNodes Then

                        ' Node 0 of the first result holds the status code as text, compared below
                        ' as exact strings.
                        strResult = objResponse.FirstChild.ChildNodes(0).InnerText

                        If strResult = "0x00000000" Then
                            blnSuccess = True
                        ElseIf strResult = "0x81020016" Then
                            'Item was not found; it was already deleted
                            blnSuccess = True
                        Else
                            blnSuccess = False
                        End If
                    End If


                End If

            End If

        End If

        DeleteItemFromSharePoint = blnSuccess
10:     objResponse = Nothing
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & strString, Err.Number, Erl, "modSharePoint.DeleteItemFromSharePoint")

    End Function



#End Region

#Region "CREATE or UPDATE a SHAREPOINT ITEM"
    ''' <summary>
    ''' CREATE or UPDATE a SHAREPOINT ITEM
    ''' </summary>
    ''' <param name="strOperationMode">Describes which function needs to perform such as "New" or "Update"</param>
    ''' <param name="dicFieldsToUpdate">Table of values representing the field names and its values</param>
    ''' <param name="strReportID">The SharePoint "ID" value to be updated. This is only used on strOperationMode = "Update"</param>
    ''' <returns>Returns the result ID of the SharePoint function.</returns>
    Public Function PerformSharePointOperation(ByRef strOperationMode As String, _
                                               ByVal dicFieldsToUpdate As Dictionary(Of String, cNameValuePair), _
                                               ByRef dictAttachments As Dictionary(Of String, cNameValuePair), _
                                               Optional ByVal strReportID As String = "0") As String

10:     Dim strString As String = ""
        Dim objResponse As Xml.XmlNode
20:     Dim strResult As String = ""


        Dim bConnected As Boolean
30:     Dim strConnectedListName As String
40:     Dim strConnectedListGUID As String
50:     Dim strConnectedListView As String
        ' Starts at 0 and is raised only when an Update is resent as New. For example, if an
        ' update of item "42" finds no item, no ows_ID comes back. The loop then sends the same
        ' fields with Cmd New, and the new item's ows_ID, say "57", is returned and used for the
        ' attachments.
        Dim RetryCount As Integer
        Dim aNewField As cNameValuePair
        Dim aAttribute As System.Xml.XmlAttribute


62:     bConnected = True

63:     objSharePoint = New cSharePointConnection

64:     AssignSharePointPathAndName(objSharePoint)
65:     bConnected = objSharePoint.ConnectLists(False)

66:     If bConnected Then


            'List Name
67:         strConnectedListName = objSharePoint.ListName
            'List GUID
68:         strConnectedListGUID = objSharePoint.ListGUID

            'Define the List View
69:         If strConnectedListGUID <> "" Then

70:             strConnectedListView = strConnectedListGUID

            Else
71:             strConnectedListView = strConnectedListName
            End If

        Else
72:         PerformSharePointOperation = ""
            ' A failed connection returns "" with no request sent and strOperationMode unchanged.
            Exit Function
        End If

        On Error GoTo ErrorHandler

        ' For New, the returned row is read from node 2 of the first child; for Update, from node
        ' 1. If a New response lacks node 2, a message about changed mappings is shown and "" is
        ' returned without attachments. Delete mode turns the two accepted status codes into "-1".
        ' For any other code it shows the server's error text from node 1 and returns the code
        ' itself.
        If Not (objSharePoint Is Nothing) Then

            ' Runs at most twice. When an Update returns no ows_ID, the mode switches to "New" and
            ' the same fields are sent again as a new item, and RetryCount stops a second fall
            ' back. Because strOperationMode is ByRef, the caller sees "New" afterwards. Attachments
            ' are then uploaded without the Update check for files already on the item.
            Do
80:             If strOperationMode = "New" Then
90:                 strString = Replace("<Method ID='1' Cmd='New'>", "'", """")
100:            ElseIf strOperationMode = "Update" Then
110:                strString = Replace("<Method ID='1' Cmd='Update'>", "'", """")
                    'Add the ID
120:                strString = strString & "<Field Name='ID'>" & fncHTMLEncode(strReportID) & "</Field>"

                ElseIf strOperationMode = "Delete" Then
                    'For delete. This is created for future reference.
130:                strString = Replace("<Method ID='1' Cmd='Delete'>", "'", """")
140:                strString = strString & "<Field Name='ID'>" & fncHTMLEncode(strReportID) & "</Field>"
                End If

150:            If strOperationMode <> "Delete" Then
160:                For Each aNewField In dicFieldsToUpdate.Values
170:                    strString = strString & fncAddField(aNewField.FieldName, aNewField.FieldValue)
                    Next
                End If

190:            strString = strString & "</Method>"

200:            objResponse = objSharePoint.UpdateListItems(strString)

210:            If objResponse IsNot Nothing Then

220:                If objResponse.HasChildNodes Then
230:                    If objResponse.FirstChild.HasChildNodes Then
240:                        If strOperationMode = "New" Then
250:                            If objResponse.FirstChild.ChildNodes(2) Is Nothing Then
260:                                MsgBox("Recent changes in the 'Setting Options' have modified the existing Mappings between required fields." & vbNewLine & vbNewLine & "Update the mapping configurations of '" & objSharePoint.ListName & "' list and try again!", MsgBoxStyle.Critical, "Team Issue Tracker Helper")
270:                                PerformSharePointOperation = ""
                                    ' Leaves before the attachment step, so nothing here deletes
                                    ' the files already saved by CopyAttachmentsToTicket.
                                    Exit Function
                                End If
                                'Pick up the header and description of the first result
                                On Error GoTo ErrorHandler
280:                            For Each aAttribute In objResponse.FirstChild.ChildNodes(2).Attributes
290:                                If aAttribute.Name = "ows_ID" Then
300:                                    strResult = aAttribute.Value
310:                                    Exit For
                                    End If
                                Next
330:                        ElseIf strOperationMode = "Update" Then
                                'Pick up the header and description of the first result
340:                            For Each aAttribute In objResponse.FirstChild.ChildNodes(1).Attributes
350:                                If aAttribute.Name = "ows_ID" Then
360:                                    strResult = aAttribute.Value
370:                                    Exit For
                                    End If
                                Next
390:                        ElseIf strOperationMode = "Delete" Then
400:                            strResult = objResponse.FirstChild.ChildNodes(0).InnerText

410:                            If strResult = "0x00000000" Then
420:                                strResult = "-1"
430:                            ElseIf strResult = "0x81020016" Then
                                    'Item was not found. Please make sure the SharePoint item was not deleted by another user."
440:                                strResult = "-1"
                                Else
450:                                Dim strErrorDesc As String
460:                                strErrorDesc = objResponse.FirstChild.ChildNodes(1).InnerText

470:                                MsgBox(strErrorDesc & vbNewLine & "(Error Code: " & strResult & ")", MsgBoxStyle.Information, "Team Issue Tracker Helper")

                                End If
                            End If
                        End If
                    End If

                End If

                'When the item to update is not found, create it instead (once)
480:            If Not (strResult = "" And strOperationMode = "Update") Then Exit Do
490:            If RetryCount >= 1 Then Exit Do

510:            strOperationMode = "New"
520:            RetryCount = RetryCount + 1
            Loop

550:        PerformSharePointOperation = strResult
            ' The result is assigned before the upload, so the ID is still returned if the handler
            ' runs after this point.
            On Error GoTo ErrorHandler
560:        If strResult <> "" Then
570:            AttachFilesToSharePointItem(strOperationMode, strConnectedListView, strResult, dictAttachments)
            End If
        End If

580:    objResponse = Nothing
590:    aAttribute = Nothing
        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & strString, Err.Number, Erl, "modSharePoint.PerformSharePointOperation")

    End Function
#End Region

#Region "Attach files to SharePoint Item"

    ''' <summary>
    ''' Uploads each file listed in dictAttachments to item strID of list ListID through the shared
    ''' objSharePoint's SOAP client, so a connected objSharePoint must already exist. In Update
    ''' mode, files whose lower-cased names match an existing attachment are first deleted from disk
    ''' and dropped from the dictionary, which is the caller's own object. This keeps them from
    ''' being uploaded twice.
    ''' </summary>
    Public Sub AttachFilesToSharePointItem(ByVal strOperationMode As String, ByVal ListID As String, ByVal strID As String, ByVal dictAttachments As Dictionary(Of String, cNameValuePair))

        '* Parameters:
        '*         ListID - is the guid of the sharepoint list
        '*         strID - reference for the source
        '*

        On Error GoTo ErrorHandler

        ' Only "Update" runs this check; "New" and any other mode upload every listed file.
        If strOperationMode = "Update" Then


            '//// Check the attachments in Sharepoint and skip those already there

            Dim xResponse As Xml.XmlNode
10:         xResponse = objSharePoint.objSOAPLists.GetAttachmentCollection(ListID, strID)

            ' An existing attachment's name is its URL cut after the last slash and lower-cased,
            ' which matches the lower-case keys CopyAttachmentsToTicket writes. For example, an
            ' attachment ending in "/Attachments/42/Report.PDF" is matched against the key
            ' "report.pdf".
            If xResponse.HasChildNodes Then

                Dim xItem As Xml.XmlNode

20:             For Each xItem In xResponse.ChildNodes

                    Dim strFileName As String

30:                 strFileName = LCase(fncGetFileName(xItem.InnerText))

40:                 If dictAttachments.ContainsKey(strFileName) Then
50:                     On Error Resume Next

                        Dim aItem As cNameValuePair
60:                     aItem = dictAttachments(strFileName)
70:                     Err.Clear()
                        'Delete the local file...
80:                     If aItem IsNot Nothing Then
90:                         On Error Resume Next

100:                        My.Computer.FileSystem.DeleteFile(aItem.FieldValue)
110:                        Err.Clear()
                        End If

                        'Remove the item so it will not be added
120:                    dictAttachments.Remove(strFileName)
                    End If
                Next
            End If

        End If

        ' Restores the handler, since the Update block leaves Resume Next in effect after its
        ' first match.
        On Error GoTo ErrorHandler

140:    If dictAttachments.Count > 0 Then

            Dim aItem As cNameValuePair
            ' The upload name is the file's name on disk, not the dictionary key. A missing file
            ' is skipped but stays in the dictionary. Errors from AddAttachment and from the
            ' delete are ignored, and the local file is deleted whether or not the upload
            ' succeeded.
            Dim strName As String

150:        For Each aItem In dictAttachments.Values

                'If the file does not exists then do not attempt
160:            If My.Computer.FileSystem.FileExists(aItem.FieldValue) Then

170:                strName = My.Computer.FileSystem.GetName(aItem.FieldValue)

180:                On Error Resume Next
190:                objSharePoint.objSOAPLists.AddAttachment(ListID, strID, strName, FileToByte(aItem.FieldValue))

                    'Delete the file later
200:                On Error Resume Next
210:                My.Computer.FileSystem.DeleteFile(aItem.FieldValue)
220:                Err.Clear()
                End If

            Next

        End If

        Exit Sub
ErrorHandler:
270:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.AttachFilesToSharePointItem")

    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash or forward slash, scanning from the end. For
    ''' "a/b\c.txt" the scan stops at position 4 and returns "c.txt". With no separator the result
    ''' is never assigned, so the caller gets Nothing rather than the whole input. The parameter has
    ''' no type, so Len and Mid convert any value to text.
    ''' </summary>
    Public Function fncGetFileName(ByVal strLocation) As String

        '//// This function is used to get the file name from the template
        '//// so the SharePoint attachment will provide a clean file name

        On Error Resume Next

        Dim intChar As Object

        For intChar = Len(strLocation) To 1 Step -1
            'At this point just return the file name only

            If Mid(strLocation, intChar, 1) = "\" Or Mid(strLocation, intChar, 1) = "/" Then
                fncGetFileName = Mid(strLocation, intChar + 1)
                Exit For
            End If

        Next

        Err.Clear()

    End Function


    ''' <summary>
    ''' Saves the Outlook item's attachments, and optionally the item itself as .msg, into a new
    ''' temp folder. Each saved file is added to dictAttachments under its lower-cased cleaned name,
    ''' with FieldValue the full path, FieldName the cleaned name and CID the content ID. Returns
    ''' the folder path, or "" when ouiSource is Nothing or reading its Attachments fails. The
    ''' folder name is a fixed prefix plus a value from GetRandom, and an existing folder of that
    ''' name is removed with its contents first.
    ''' </summary>
    Public Function CopyAttachmentsToTicket(ByRef ouiSource As Object, ByRef dictAttachments As Dictionary(Of String, cNameValuePair)) As String

        Dim strTempCreatedDirectory As String
        Dim objOUIAttachmentsCollection As Object
        ' Each attachment is copied or skipped by one rule. Without a content ID, it is copied
        ' only when intRetainAttachmentsInSharePoint is non-zero. With a content ID, it is copied
        ' only when intRetainImagesInSharePoint is non-zero, whatever the attachment setting. So
        ' with attachments 0 and images 1, an inline image is copied and a plain file is not.
        Dim objEachItem As Object
        Dim aItem As cNameValuePair
        ' Each file is saved as the temp folder plus its cleaned name, and an older file at that
        ' path is deleted first. A save that fails under Resume Next is caught by the later
        ' existence check, which leaves that attachment out of the dictionary.
        Dim strOSFilePath As String

6:      Dim strFileName As String = ""
7:      Dim strCID As String = ""
8:      Dim blnCopyAttachment As Boolean = False
9:      Dim strOSFileName As String = ""

        'Temporarily dim new path
15:     Dim strTempFileLocation As String = ""

16:     On Error Resume Next

20:     If ouiSource Is Nothing Then
21:         CopyAttachmentsToTicket = ""
22:         Exit Function
        End If

25:     objOUIAttachmentsCollection = ouiSource.Attachments

30:     If Err.Number Then
35:         Err.Clear()
37:         CopyAttachmentsToTicket = ""
40:         Exit Function
        End If

45:     strTempCreatedDirectory = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.Temp) & "\" & "WELDAREL_" & GetRandom(999999, 111111)

        'Create directory
50:     On Error Resume Next
55:     If My.Computer.FileSystem.DirectoryExists(strTempCreatedDirectory) Then My.Computer.FileSystem.DeleteDirectory(strTempCreatedDirectory, FileIO.DeleteDirectoryOption.DeleteAllContents)
        'Try to create directory
60:     My.Computer.FileSystem.CreateDirectory(strTempCreatedDirectory)
65:     Err.Clear()

70:     On Error GoTo ErrorHandler
75:     If objOUIAttachmentsCollection.Count > 0 Then

80:         For Each objEachItem In objOUIAttachmentsCollection

85:             blnCopyAttachment = True
87:             strCID = ""

                ' PR_ATTACH_CONTENT_ID
90:             strCID = Trim(objEachItem.Fields(&H3712001E))

                'Check if Email-based and must retain attachments
                '///
95:             If objClientSettings.intRetainAttachmentsInSharePoint = 0 Then
100:                blnCopyAttachment = False

                End If

                'If CID is blank then these are regular attachments
                'The file should be transferred to the SharePoint ATTACHMENT
                'versus the EMBEDDED image to the list.
                'Therefore check if we retain images in sharepoint
                '///
105:            If strCID <> "" Then
110:                If objClientSettings.intRetainImagesInSharePoint = 0 Then
115:                    blnCopyAttachment = False
                    Else
120:                    blnCopyAttachment = True
                    End If

                End If

125:            If blnCopyAttachment Then

                    'Copy each file directly
130:                aItem = New cNameValuePair

                    'OUTLOOK fails to save file with the same name
                    'as that of the SUBJECT of the Report issue
135:                On Error Resume Next
140:                strFileName = getSharePointFriendlyFileName(objEachItem.FileName)
150:                strOSFilePath = strTempCreatedDirectory & "\" & strFileName

155:                If My.Computer.FileSystem.FileExists(strOSFilePath) Then My.Computer.FileSystem.DeleteFile(strOSFilePath)

160:                objEachItem.SaveAsFile(strOSFilePath)

165:                Err.Clear()
170:                On Error GoTo ErrorHandler

175:                If My.Computer.FileSystem.FileExists(strOSFilePath) Then

180:                    With aItem
185:                        .FieldValue = strOSFilePath
187:                        .FieldName = strFileName
190:                        .CID = strCID
                        End With

                        'When files are selected using "SELECT ALL"
                        'and the intent is to attach those files rather than embed
                        'there is duplication of keys which causes the error 457
195:                    On Error Resume Next
200:                    If Not dictAttachments.ContainsKey(LCase(aItem.FieldName)) Then
205:                        dictAttachments.Add(LCase(aItem.FieldName), aItem)
                        End If
210:                    Err.Clear()
                    End If
                End If
            Next

        End If

        'Save the Outlook item itself as a message file
215:    If objClientSettings.intUploadOutlookItemAsMSG Then
            'Export outlook
220:        strOSFileName = Format(ouiSource.ReceivedTime, objClientSettings.strDateTimeFormat) & " - " & ouiSource.Subject
230:        strOSFileName = getSharePointFriendlyFileName(strOSFileName) & ".msg"

235:        strTempFileLocation = fncClearEndSlash(strTempCreatedDirectory) & "\" & strOSFileName

240:        On Error Resume Next
            'When file is Renamed to an existing name, it renames filename + "_" + timestamp
245:        ouiSource.SaveAs(strTempFileLocation, OlSaveAsType.olMSG)
250:        Err.Clear()

255:        If My.Computer.FileSystem.FileExists(strTempFileLocation) Then

260:            On Error Resume Next

265:            aItem = New cNameValuePair

267:            With aItem
269:                .FieldValue = strTempFileLocation
271:                .FieldName = strOSFileName
                End With

275:            dictAttachments.Add(LCase(aItem.FieldName), aItem)

            End If

        End If
280:    Err.Clear()

285:    CopyAttachmentsToTicket = strTempCreatedDirectory
286:    objEachItem = Nothing
287:    objOUIAttachmentsCollection = Nothing

        ' The .msg name is the received time in the client's date format, a dash and the subject,
        ' cleaned by getSharePointFriendlyFileName. No CID is assigned for that entry, and a
        ' duplicate key is ignored under Resume Next. The folder itself is not removed here;
        ' AttachFilesToSharePointItem deletes the files one by one.
        Exit Function
ErrorHandler:
290:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CopyAttachmentsToTicket")

    End Function

    ''' <summary>
    ''' Strips or swaps characters in a file name before it is saved and uploaded as an attachment.
    ''' The characters ~ # % * | \ &lt; &gt; ? / are removed, &amp; and : become a dash, { and }
    ''' become ( and ), and a double quote becomes an apostrophe. For example, "Q3: Costs &amp;
    ''' {draft}?" becomes "Q3- Costs - (draft)". An empty result is returned as is.
    ''' </summary>
    Public Function getSharePointFriendlyFileName(ByVal strRawFileName As String) As String

        Dim strBuilder As String
        strBuilder = strRawFileName

        strBuilder = Replace(strBuilder, "~", "")
        strBuilder = Replace(strBuilder, "#", "")
        strBuilder = Replace(strBuilder, "%", "")
        strBuilder = Replace(strBuilder, "&", "-")
        strBuilder = Replace(strBuilder, "*", "")
        strBuilder = Replace(strBuilder, "{", "(")
        strBuilder = Replace(strBuilder, "}", ")")
        strBuilder = Replace(strBuilder, "|", "")
        strBuilder = Replace(strBuilder, "\", "")
        strBuilder = Replace(strBuilder, ":", "-")
        strBuilder = Replace(strBuilder, """", "'")
        strBuilder = Replace(strBuilder, "<", "")
        strBuilder = Replace(strBuilder, ">", "")
        strBuilder = Replace(strBuilder, "?", "")
        strBuilder = Replace(strBuilder, "/", "")

        getSharePointFriendlyFileName = strBuilder

    End Function

#End Region

#Region "Create New Attachment for item"

    ''' <summary>
    ''' Gives the same result as GetValidWindowsFileName, except that an error goes to the global
    ''' handler and the function then returns Nothing.
    ''' </summary>
    Public Function TransformToValidFileName(ByVal strRawName As String) As String
10:     On Error GoTo ErrorHandler

20:     TransformToValidFileName = GetValidWindowsFileName(strRawName)
        Exit Function
ErrorHandler:
30:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TransformToValidFileName")
    End Function

    ''' <summary>
    ''' Makes text usable as a Windows file name. A colon becomes a dash, and ? / \ * &lt; &gt; |
    ''' and double quotes are removed; unlike getSharePointFriendlyFileName, it keeps ~ # % &amp; {
    ''' and }. For example, "Re: what?" becomes "Re- what". When nothing is left, the value of
    ''' GetRandom(100000, 999999) is returned as text instead.
    ''' </summary>
    Public Function GetValidWindowsFileName(ByVal strRawFileName As String) As String
        Dim strBuilder As String

10:     strBuilder = Replace(strRawFileName, ":", "-")
20:     strBuilder = Replace(strBuilder, "?", "")
30:     strBuilder = Replace(strBuilder, "/", "")
40:     strBuilder = Replace(strBuilder, "\", "")
50:     strBuilder = Replace(strBuilder, "*", "")
60:     strBuilder = Replace(strBuilder, "<", "")
70:     strBuilder = Replace(strBuilder, ">", "")
80:     strBuilder = Replace(strBuilder, "|", "")
90:     strBuilder = Replace(strBuilder, """", "")
100:    strBuilder = Replace(strBuilder, """", "")

110:    If strBuilder = "" Then
120:        strBuilder = GetRandom(100000, 999999)
        End If

130:    GetValidWindowsFileName = strBuilder

    End Function

#Region "Create Image Attachments for Email-based Ticket"
    ''' <summary>
    ''' Returns True as soon as any entry has a non-empty CID, which CopyAttachmentsToTicket copies
    ''' from the attachment's content ID. With no such entry, or an empty dictionary, the Boolean
    ''' result keeps its default False. A Nothing dictionary raises an error that goes to the
    ''' handler and also yields False.
    ''' </summary>
    Public Function ContainsEmbeddedImage(ByVal dicAttachments As Dictionary(Of String, cNameValuePair)) As Boolean
        'Determine if outlook item contains EMBEDDED IMAGE or not
        '//// See if attachment has content ID. If it has then it is EMBEDDED (since OL 2007)
10:     On Error GoTo ErrorHandler

        Dim eItem As cNameValuePair

20:     For Each eItem In dicAttachments.Values

30:         If eItem.CID <> "" Then
40:             ContainsEmbeddedImage = True
50:             Exit For
            End If
        Next

        Exit Function
ErrorHandler:
70:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseData.ContainsEmbeddedImage")
    End Function

#End Region

#End Region

#End Region

#Region "Get values from SharePoint Item in XML format"

    ''' <summary>
    ''' Returns a ViewFields reference such as &lt;FieldRef Name="Title"/&gt; for list queries; the
    ''' name is not encoded.
    ''' </summary>
    Public Function GetSharePointFieldXML(ByVal strField As String) As String
10:     GetSharePointFieldXML = Replace("<FieldRef Name=*" & strField & "*/>", "*", """")
    End Function


    ''' <summary>
    ''' Reads the HTML body of one list item. It queries with ViewFields for ID and for the
    ''' SharePoint field mapped to "HTMLBody", and with a Where clause matching ID as a Counter
    ''' value. Returns "" when the connection fails, and "NIL" when no row carries that field, which
    ''' includes an empty ServerPath. Like the other item operations, it replaces the shared
    ''' objSharePoint.
    ''' </summary>
    Public Function GetIssueBodyFromSharepointItem(ByVal strID As String) As String

10:     On Error GoTo ErrorHandler

50:     objSharePoint = New cSharePointConnection

        Dim bConnected As Boolean
        Dim strWhere As String
        Dim strViewFields As String
        Dim strHTMLBody As String = ""

60:     Dim blnFoundLookupField As Boolean = False

70:     AssignSharePointPathAndName(objSharePoint)
80:     bConnected = objSharePoint.ConnectLists(False)

90:     If Not bConnected Then
150:        GetIssueBodyFromSharepointItem = ""
            Exit Function
        End If

160:    strViewFields = "<FieldRef Name=*ID*></FieldRef>"
170:    strViewFields = strViewFields & "<FieldRef Name=*" & GetSharePointFieldName("HTMLBody") & "*></FieldRef>"
180:    strViewFields = Replace(strViewFields, "*", """")

190:    strWhere = "<Where><Eq>"
200:    strWhere = strWhere & "<FieldRef Name=""ID"" />"
210:    strWhere = strWhere & "<Value Type=""Counter"">" & fncHTMLEncode(strID) & "</Value>"
220:    strWhere = strWhere & "</Eq></Where>"

230:    If objSharePoint.ServerPath <> "" Then

240:        Dim resp As Xml.XmlNode

250:        resp = objSharePoint.GetListItems(strViewFields, strWhere)

            Dim aAttribute As System.Xml.XmlAttribute
            ' Rows are read from node 1 of the GetListItems response, and children that are not
            ' elements have no Attributes and are skipped. Each attribute name has "ows_" removed
            ' before it is compared with the mapped name. So if HTMLBody maps to IssueBody, the
            ' attribute ows_IssueBody matches and its value is returned.
            Dim aZRow As Xml.XmlNode

260:        For Each aZRow In resp.ChildNodes(1).ChildNodes
280:            If Not aZRow.Attributes Is Nothing Then
290:                For Each aAttribute In aZRow.Attributes

                        Dim strColumnName As String

300:                    strColumnName = Replace(aAttribute.Name, "ows_", "")

310:                    If strColumnName = GetSharePointFieldName("HTMLBody") Then
320:                        strHTMLBody = aAttribute.Value
330:                        blnFoundLookupField = True
340:                        Exit For
                        End If
                    Next
                End If

            Next

        End If

370:    If blnFoundLookupField = False Then
380:        strHTMLBody = "NIL"
        End If

390:    GetIssueBodyFromSharepointItem = strHTMLBody

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetIssueBodyFromSharepointItem")

    End Function

#End Region

#Region "Populate Sharepoint Choice fields"
    ''' <summary>
    ''' Fills a Choice field's values through PopulateListValuesToChoiceField and returns its
    ''' result. A new connection is built from the three list arguments only when the shared
    ''' objSharePoint is Nothing. An existing connection is reused as is, and those arguments then
    ''' go unused. A failed connect returns False.
    ''' </summary>
    Public Function populateFieldsToChoiceFieldSP(ByVal tCaseListSiteURL As String, ByVal tCaseListName As String, ByVal tCaseListGUID As String, _
                                                  ByVal strChoiceSPField As String, ByVal strChoiceDisplayName As String, ByVal VarList As Object) As Boolean

10:     On Error GoTo ErrorHandler

20:     Dim bConnected As Boolean = True

21:     If objSharePoint Is Nothing Then

22:         objSharePoint = New cSharePointConnection

23:         With objSharePoint
24:             .ServerPath = tCaseListSiteURL
25:             .ListName = tCaseListName
26:             .ListGUID = tCaseListGUID
            End With

27:         bConnected = objSharePoint.ConnectLists(False)

28:         If bConnected = False Then
29:             populateFieldsToChoiceFieldSP = False
                Exit Function
            End If
        End If

31:     On Error GoTo ErrorHandler

40:     If Not (objSharePoint Is Nothing) Then

50:         populateFieldsToChoiceFieldSP = objSharePoint.PopulateListValuesToChoiceField(strChoiceSPField, strChoiceDisplayName, VarList)

        End If
64:     Exit Function
ErrorHandler:
65:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.populateFieldsToChoiceFieldSP")

    End Function

    ''' <summary>
    ''' Does the same with the caller's connection. The parameter hides the shared objSharePoint of
    ''' the same name, so the shared one is neither read nor changed. When the connection is Nothing
    ''' the result stays False.
    ''' </summary>
    Public Function populateFieldsToChoiceFieldSP(ByVal objSharePoint As cSharePointConnection, _
                                                  ByVal strChoiceSPField As String, ByVal strChoiceDisplayName As String, ByVal VarList As Object) As Boolean

10:     On Error GoTo ErrorHandler

31:     If objSharePoint IsNot Nothing Then

32:         On Error GoTo ErrorHandler

40:         If Not (objSharePoint Is Nothing) Then

50:             populateFieldsToChoiceFieldSP = objSharePoint.PopulateListValuesToChoiceField(strChoiceSPField, strChoiceDisplayName, VarList)

            End If
        End If

64:     Exit Function
ErrorHandler:
65:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.populateFieldsToChoiceFieldSP")

    End Function

#End Region


    ''' <summary>
    ''' Returns the value of the node's ID attribute. When the node is Nothing or has no such
    ''' attribute, the result is Nothing.
    ''' </summary>
    Public Function GetListGUID(ByVal objResponse As Xml.XmlNode) As String
10:     On Error GoTo ErrorHandler

        Dim aAttribute As System.Xml.XmlAttribute

15:     On Error GoTo ErrorHandler

20:     If Not objResponse Is Nothing Then
30:         For Each aAttribute In objResponse.Attributes
40:             If aAttribute.Name = "ID" Then
50:                 GetListGUID = aAttribute.Value
60:                 Exit For
                End If
            Next
        End If

90:     aAttribute = Nothing

        Exit Function
ErrorHandler:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetListGUID")
    End Function


End Module
