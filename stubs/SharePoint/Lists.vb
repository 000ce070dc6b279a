' Stands in for SharePoint's Lists web service: the lists of a site with their fields, items and attachments, and the CAML Where that selects items.
Imports System.Globalization

''' <summary>
''' Keeps a site's lists in memory and answers Lists web service operations on them.
''' fncListsOperation picks the operation by its element's local name and hands it to cStandInList.
''' cStandInList keeps its field definitions as XML elements and its items keyed by ID. Failures are
''' raised as cFault, and UpdateListItems turns each one into the error of its own Result.
''' </summary>
Module mLists

    Public Const LIST_DATE_FORMAT As String = "yyyyMMdd HH:mm:ss"
    Public Const ROW_DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"
    Public Const ERR_NO_ITEM As String = "0x81020016"
    Public Const ERR_NO_FIELD As String = "0x81020014"

    ''' <summary>
    ''' Runs one Lists.asmx operation on the lists of a site and returns the content of its Result element.
    ''' </summary>
    Public Function fncListsOperation(ByVal objOp As XmlElement, ByVal colLists As List(Of cStandInList), ByVal strSite As String, ByVal strSiteUrl As String) As String
        Dim strListName As String = fncParam(objOp, "listName")
        Dim strResult As String = ""

        Select Case objOp.LocalName
            Case "GetListCollection"
                For Each objList As cStandInList In colLists
                    strResult = strResult & objList.fncListXml(strSite, False)
                Next
                Return "<Lists>" & strResult & "</Lists>"

            Case "GetList"
                Return fncFindList(colLists, strListName).fncListXml(strSite, True)

            Case "AddList"
                For Each objList As cStandInList In colLists
                    If String.Equals(objList.strTitle, strListName, StringComparison.OrdinalIgnoreCase) Then Throw New cFault("A list, survey, discussion board, or document library with the specified title already exists in this Web site.  Please choose another title.", "0x80004005")
                Next
                Dim objNewList As New cStandInList(strListName, fncParam(objOp, "description"), fncParam(objOp, "templateID"))
                colLists.Add(objNewList)
                Return objNewList.fncListXml(strSite, True)

            Case "UpdateList"
                Return fncFindList(colLists, strListName).fncUpdateList(objOp, strSite)

            Case "GetListItems"
                Return fncFindList(colLists, strListName).fncGetListItems(objOp)

            Case "UpdateListItems"
                Dim objList As cStandInList = fncFindList(colLists, strListName)
                For Each objMethod As XmlElement In fncElements(fncParamXml(objOp, "updates"))
                    strResult = strResult & "<Result ID=""" & fncXml(objMethod.GetAttribute("ID") & "," & objMethod.GetAttribute("Cmd")) & """>"
                    Try
                        strResult = strResult & objList.fncRunMethod(objMethod)
                    Catch ex As cFault
                        strResult = strResult & fncErrorXml(ex)
                    End Try
                    strResult = strResult & "</Result>"
                Next
                Return "<Results>" & strResult & "</Results>"

            Case "GetAttachmentCollection"
                Dim objList As cStandInList = fncFindList(colLists, strListName)
                For Each strFile As String In objList.fncItem(fncParam(objOp, "listItemID")).dicFiles.Keys
                    strResult = strResult & "<Attachment>" & fncXml(objList.fncAttachmentUrl(strSiteUrl, fncParam(objOp, "listItemID"), strFile)) & "</Attachment>"
                Next
                Return "<Attachments>" & strResult & "</Attachments>"

            Case "AddAttachment"
                Dim objList As cStandInList = fncFindList(colLists, strListName)
                Dim objItem As cStandInItem = objList.fncItem(fncParam(objOp, "listItemID"))
                Dim strFile As String = fncParam(objOp, "fileName")
                If objItem.dicFiles.ContainsKey(strFile) Then Throw New cFault("The specified name is already in use.", "0x80070050")
                objItem.dicFiles.Add(strFile, Convert.FromBase64String(fncParam(objOp, "attachment")))
                Return fncXml(objList.fncAttachmentUrl(strSiteUrl, objItem.intID, strFile))
        End Select

        ' An operation not handled above gives Nothing, where SharePoint's service answers an
        ' unknown operation with an error.
        Return Nothing
    End Function

    ''' <summary>
    ''' A list by title or by GUID (with or without braces), without regard to case.
    ''' </summary>
    Public Function fncFindList(ByVal colLists As List(Of cStandInList), ByVal strName As String) As cStandInList
        For Each objList As cStandInList In colLists
            If String.Equals(objList.strTitle, strName, StringComparison.OrdinalIgnoreCase) Or String.Equals(objList.strID, "{" & strName.Trim("{"c, "}"c) & "}", StringComparison.OrdinalIgnoreCase) Then Return objList
        Next
        Throw New cFault("List does not exist.", "0x82000006")
    End Function

End Module

''' <summary>
''' One list item: its ID and dates, its field values by internal name, its attachments by file name.
''' </summary>
Public Class cStandInItem
    Public intID As Integer
    Public dtCreated As Date = Now
    Public dtModified As Date = Now
    Public dicValues As New Dictionary(Of String, String)
    Public dicFiles As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
End Class

''' <summary>
''' One list: its properties, its Field elements as SharePoint describes them, and its items.
''' </summary>
Public Class cStandInList

    Public strID As String = "{" & Guid.NewGuid().ToString().ToUpper() & "}"
    Public strTitle As String
    Public strDescription As String
    Public strTemplate As String
    Public dtCreated As Date = Now
    Public dtModified As Date = Now

    Private objFieldDoc As New XmlDocument
    Private colFields As New List(Of XmlElement)
    Private colItems As New SortedDictionary(Of Integer, cStandInItem)
    Private intLastID As Integer

    Public Sub New(ByVal strListTitle As String, ByVal strListDescription As String, ByVal strTemplateID As String)
        strTitle = strListTitle
        strDescription = strListDescription
        strTemplate = strTemplateID
        ' The fields every new list has: Name|DisplayName|Type|ReadOnly
        For Each strSpec As String In New String() {"ID|ID|Counter|TRUE", "Title|Title|Text|FALSE", "Created|Created|DateTime|TRUE", "Modified|Modified|DateTime|TRUE", "Attachments|Attachments|Attachments|TRUE", "ContentType|Content Type|Computed|TRUE"}
            Dim strParts() As String = Split(strSpec, "|")
            Dim objField As XmlElement = objFieldDoc.CreateElement("Field", NS_SOAP)
            objField.SetAttribute("ID", "{" & Guid.NewGuid().ToString() & "}")
            objField.SetAttribute("Name", strParts(0))
            objField.SetAttribute("StaticName", strParts(0))
            objField.SetAttribute("DisplayName", strParts(1))
            objField.SetAttribute("Type", strParts(2))
            objField.SetAttribute("Hidden", "FALSE")
            objField.SetAttribute("ReadOnly", strParts(3))
            colFields.Add(objField)
        Next
    End Sub

    ''' <summary>
    ''' The List element; with blnFields its Fields follow.
    ''' </summary>
    Public Function fncListXml(ByVal strSite As String, ByVal blnFields As Boolean) As String
        Dim strXml As String = "<List ID=""" & strID & """ Title=""" & fncXml(strTitle) & """ Description=""" & fncXml(strDescription) & _
            """ DefaultViewUrl=""" & fncXml(strSite & "/Lists/" & strTitle & "/AllItems.aspx") & """ ServerTemplate=""" & fncXml(strTemplate) & _
            """ Created=""" & dtCreated.ToString(LIST_DATE_FORMAT, CultureInfo.InvariantCulture) & """ Modified=""" & dtModified.ToString(LIST_DATE_FORMAT, CultureInfo.InvariantCulture) & _
            """ ItemCount=""" & colItems.Count & """"

        If Not blnFields Then Return strXml & " />"
        strXml = strXml & "><Fields>"
        For Each objField As XmlElement In colFields
            strXml = strXml & objField.OuterXml
        Next
        Return strXml & "</Fields></List>"
    End Function

    ' A field by internal name, without regard to case; with blnDisplayName also by display name. Nothing when absent.
    Private Function fncField(ByVal strName As String, Optional ByVal blnDisplayName As Boolean = False) As XmlElement
        For Each objField As XmlElement In colFields
            If String.Equals(objField.GetAttribute("Name"), strName, StringComparison.OrdinalIgnoreCase) Then Return objField
        Next
        For Each objField As XmlElement In colFields
            If blnDisplayName And String.Equals(objField.GetAttribute("DisplayName"), strName, StringComparison.OrdinalIgnoreCase) Then Return objField
        Next
        Return Nothing
    End Function

    Public Function fncItem(ByVal strID As String) As cStandInItem
        Dim objItem As cStandInItem = Nothing
        If Not colItems.TryGetValue(CInt(Val(strID)), objItem) Then Throw New cFault("Item does not exist. It may have been deleted by another user.", ERR_NO_ITEM)
        Return objItem
    End Function

    Public Function fncAttachmentUrl(ByVal strSiteUrl As String, ByVal strItemID As String, ByVal strFile As String) As String
        Return strSiteUrl & "/Lists/" & strTitle & "/Attachments/" & CInt(Val(strItemID)) & "/" & strFile
    End Function

    ' The bytes of an attachment, or Nothing
    Public Function fncAttachment(ByVal intItemID As Integer, ByVal strFile As String) As Byte()
        If Not colItems.ContainsKey(intItemID) Then Return Nothing
        If Not colItems(intItemID).dicFiles.ContainsKey(strFile) Then Return Nothing
        Return colItems(intItemID).dicFiles(strFile)
    End Function

#Region "Fields"

    ''' <summary>
    ''' Adds newFields and changes updateFields; each Method gets its ErrorCode and the field as it now is.
    ''' </summary>
    Public Function fncUpdateList(ByVal objOp As XmlElement, ByVal strSite As String) As String
        ' The listProperties and deleteFields parameters of SharePoint's UpdateList are not read
        ' here, so list properties never change this way and no field is ever removed.
        Dim strResult As String = "<Results><NewFields>"

        For Each objMethod As XmlElement In fncElements(fncParamXml(objOp, "newFields"))
            strResult = strResult & fncFieldMethod(objMethod, True)
        Next
        strResult = strResult & "</NewFields><UpdateFields>"
        For Each objMethod As XmlElement In fncElements(fncParamXml(objOp, "updateFields"))
            strResult = strResult & fncFieldMethod(objMethod, False)
        Next
        dtModified = Now

        Return strResult & "</UpdateFields>" & Replace(fncListXml(strSite, False), "<List ", "<ListProperties ") & "</Results>"
    End Function

    Private Function fncFieldMethod(ByVal objMethod As XmlElement, ByVal blnNew As Boolean) As String
        Dim objGiven As XmlElement = fncChild(objMethod, "Field")
        Dim objField As XmlElement
        Dim strResult As String = "<Method ID=""" & fncXml(objMethod.GetAttribute("ID")) & """>"

        Try
            If blnNew Then
                ' The internal name is the Name given, else the display name, with spaces as _x0020_
                Dim strName As String = objGiven.GetAttribute("Name")
                If strName = "" Then strName = objGiven.GetAttribute("DisplayName")
                strName = Replace(strName, " ", "_x0020_")
                If strName = "" Or fncField(strName) IsNot Nothing Then Throw New cFault("A duplicate field name """ & strName & """ was found.", "0x80004005")
                objField = objFieldDoc.ImportNode(objGiven, True)
                objField.SetAttribute("Name", strName)
                For Each strPair As String In New String() {"ID|{" & Guid.NewGuid().ToString() & "}", "StaticName|" & strName, "DisplayName|" & strName, "Hidden|FALSE", "ReadOnly|FALSE"}
                    If Not objField.HasAttribute(Split(strPair, "|")(0)) Then objField.SetAttribute(Split(strPair, "|")(0), Split(strPair, "|")(1))
                Next
                colFields.Add(objField)
            Else
                ' The attributes given replace the field's own, and the children given (CHOICES) replace its children
                objField = fncField(IIf(objGiven.HasAttribute("Name"), objGiven.GetAttribute("Name"), objGiven.GetAttribute("DisplayName")), True)
                If objField Is Nothing Then Throw New cFault("Field """ & objGiven.GetAttribute("Name") & objGiven.GetAttribute("DisplayName") & """ does not exist in this list.", ERR_NO_FIELD)
                For Each objAttribute As XmlAttribute In objGiven.Attributes
                    If objAttribute.Prefix <> "xmlns" And objAttribute.Name <> "xmlns" And objAttribute.Name <> "Name" And objAttribute.Name <> "ID" And objAttribute.Name <> "StaticName" Then objField.SetAttribute(objAttribute.Name, objAttribute.Value)
                Next
                While objField.HasChildNodes
                    objField.RemoveChild(objField.FirstChild)
                End While
                For Each objChild As XmlNode In objGiven.ChildNodes
                    objField.AppendChild(objFieldDoc.ImportNode(objChild, True))
                Next
            End If
            strResult = strResult & "<ErrorCode>0x00000000</ErrorCode>" & objField.OuterXml
        Catch ex As cFault
            strResult = strResult & fncErrorXml(ex)
        End Try

        Return strResult & "</Method>"
    End Function

#End Region

#Region "Items"

    ''' <summary>
    ''' Runs one batch Method (New, Update or Delete) and returns the children of its Result.
    ''' </summary>
    Public Function fncRunMethod(ByVal objMethod As XmlElement) As String
        Dim strCmd As String = objMethod.GetAttribute("Cmd")
        Dim dicNew As New Dictionary(Of String, String)
        Dim strID As String = ""
        Dim objItem As cStandInItem

        ' SharePoint batches also accept the Moderate command, which this stub rejects with a
        ' fault.
        If strCmd <> "New" And strCmd <> "Update" And strCmd <> "Delete" Then Throw New cFault("Invalid command """ & strCmd & """.", "0x80070057")

        ' Values by the field's internal name; read-only fields keep their own
        For Each objValue As XmlElement In fncElements(objMethod)
            Dim objField As XmlElement = fncField(objValue.GetAttribute("Name"))
            If objField Is Nothing Then Throw New cFault("One or more field types are not installed properly. Go to the list settings page to delete these fields.", ERR_NO_FIELD)
            If objField.GetAttribute("Name") = "ID" Then strID = objValue.InnerText
            If objField.GetAttribute("ReadOnly") <> "TRUE" Then dicNew(objField.GetAttribute("Name")) = fncStoredValue(objField.GetAttribute("Type"), objValue.InnerText)
        Next

        If strCmd = "New" Then
            intLastID = intLastID + 1
            objItem = New cStandInItem
            objItem.intID = intLastID
            colItems.Add(intLastID, objItem)
        Else
            objItem = fncItem(strID)
            If strCmd = "Delete" Then
                colItems.Remove(objItem.intID)
                dtModified = Now
                Return "<ErrorCode>0x00000000</ErrorCode>"
            End If
            objItem.dtModified = Now
        End If

        For Each objPair As KeyValuePair(Of String, String) In dicNew
            If objPair.Value = "" Then
                objItem.dicValues.Remove(objPair.Key)
            Else
                objItem.dicValues(objPair.Key) = objPair.Value
            End If
        Next
        dtModified = Now

        Return "<ErrorCode>0x00000000</ErrorCode>" & IIf(strCmd = "New", "<ID />", "") & Replace(fncRowXml(objItem, Nothing), "<z:row ", "<z:row xmlns:z=""#RowsetSchema"" ")
    End Function

    ' A value as the list keeps it: dates as yyyy-MM-dd HH:mm:ss (the clock time given), yes/no as 1/0, the rest as sent
    Private Function fncStoredValue(ByVal strType As String, ByVal strValue As String) As String
        Dim dtValue As Date
        If strValue = "" Then Return ""
        If strType = "DateTime" AndAlso Date.TryParse(strValue, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, dtValue) Then Return dtValue.ToString(ROW_DATE_FORMAT, CultureInfo.InvariantCulture)
        If strType = "Boolean" Then Return IIf(InStr("|1|true|yes|-1|", "|" & LCase(strValue) & "|") > 0, "1", "0")
        Return strValue
    End Function

    ' The value of a field of an item, "" when it has none
    Private Function fncValue(ByVal objItem As cStandInItem, ByVal strName As String) As String
        Select Case strName
            Case "ID" : Return CStr(objItem.intID)
            Case "Created" : Return objItem.dtCreated.ToString(ROW_DATE_FORMAT, CultureInfo.InvariantCulture)
            Case "Modified" : Return objItem.dtModified.ToString(ROW_DATE_FORMAT, CultureInfo.InvariantCulture)
            Case "Attachments" : Return IIf(objItem.dicFiles.Count > 0, "1", "0")
        End Select
        If objItem.dicValues.ContainsKey(strName) Then Return objItem.dicValues(strName)
        Return ""
    End Function

    ''' <summary>
    ''' A z:row with ID, Created, Modified, Attachments and the fields of colView (all when it is empty or Nothing) that have a value.
    ''' </summary>
    Private Function fncRowXml(ByVal objItem As cStandInItem, ByVal colView As List(Of String)) As String
        Dim strXml As String = "<z:row"

        For Each strName As String In New String() {"ID", "Created", "Modified", "Attachments"}
            strXml = strXml & " ows_" & strName & "=""" & fncValue(objItem, strName) & """"
        Next
        For Each objPair As KeyValuePair(Of String, String) In objItem.dicValues
            If colView Is Nothing OrElse colView.Count = 0 OrElse colView.Contains(LCase(objPair.Key)) Then strXml = strXml & " ows_" & objPair.Key & "=""" & fncXml(objPair.Value) & """"
        Next

        Return strXml & " />"
    End Function

    ''' <summary>
    ''' The items that the Where of the query selects (all without one), in ID order.
    ''' Whitespace text surrounds the rs:data element and each row, as SharePoint sends it.
    ''' </summary>
    Public Function fncGetListItems(ByVal objOp As XmlElement) As String
        ' OrderBy, rowLimit and queryOptions are not read, so rows always come in ID order and all
        ' at once. SharePoint sorts as asked, caps the rows at the row limit or the view's, and
        ' pages the rest.
        Dim colWhere As List(Of XmlElement) = fncElements(fncChild(fncParamXml(objOp, "query"), "Where"))
        Dim colView As New List(Of String)
        Dim intCount As Integer = 0
        Dim strRows As String = ""

        For Each objRef As XmlElement In fncElements(fncParamXml(objOp, "viewFields"))
            colView.Add(LCase(objRef.GetAttribute("Name")))
        Next

        For Each objItem As cStandInItem In colItems.Values
            If colWhere.Count = 0 OrElse fncMatch(objItem, colWhere(0)) Then
                strRows = strRows & vbLf & "   " & fncRowXml(objItem, colView)
                intCount = intCount + 1
            End If
        Next

        Return "<listitems xmlns:s=""uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882"" xmlns:dt=""uuid:C2F41010-65B3-11d1-A29F-00AA00C14882"" xmlns:rs=""urn:schemas-microsoft-com:rowset"" xmlns:z=""#RowsetSchema"">" & vbLf & _
            "<rs:data ItemCount=""" & intCount & """>" & strRows & vbLf & "</rs:data>" & vbLf & "</listitems>"
    End Function

    ''' <summary>
    ''' Whether an item meets the CAML condition that the code sends, an Eq on a FieldRef: Counter
    ''' values compare as numbers, the rest as text without regard to case.
    ''' </summary>
    Private Function fncMatch(ByVal objItem As cStandInItem, ByVal objCondition As XmlElement) As Boolean
        ' Only Eq is evaluated here. SharePoint's CAML also evaluates Neq, Gt, Lt, Contains, And,
        ' Or and others, which in this stub raise a fault.
        If objCondition.LocalName <> "Eq" Then Throw New cFault("Cannot complete this action. The query element " & objCondition.LocalName & " is not supported.", "0x80004005")
        Dim objField As XmlElement = fncField(fncChild(objCondition, "FieldRef").GetAttribute("Name"))
        If objField Is Nothing Then Throw New cFault("One or more field types are not installed properly. Go to the list settings page to delete these fields.", ERR_NO_FIELD)
        Dim strHave As String = fncValue(objItem, objField.GetAttribute("Name"))
        Dim objValue As XmlElement = fncChild(objCondition, "Value")
        If objValue.GetAttribute("Type") = "Counter" Then Return Val(strHave) = Val(objValue.InnerText)
        Return String.Equals(strHave, objValue.InnerText, StringComparison.OrdinalIgnoreCase)
    End Function

#End Region

End Class
