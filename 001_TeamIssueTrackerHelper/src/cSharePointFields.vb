''' <summary>
''' One column of a SharePoint list, read from its schema &lt;Field&gt; node.
''' </summary>
Public Class cSharePointField

    Public Name As String = ""
    Public Caption As String = ""
    Public FieldType As String = ""
    Public Hidden As Boolean
    Public bReadOnly As Boolean

    ''' <summary>
    ''' Name is the internal name, Caption the DisplayName. A missing attribute reads as "", so
    ''' Hidden and ReadOnly are True only when the node says TRUE.
    ''' </summary>
    Public Sub FromXML(ByVal xFieldNode As XmlNode)
        On Error GoTo ErrorHandler

        Name = GetAttribute(xFieldNode, "Name")
        Caption = GetAttribute(xFieldNode, "DisplayName")
        FieldType = GetAttribute(xFieldNode, "Type")
        Hidden = (UCase(GetAttribute(xFieldNode, "Hidden")) = "TRUE")
        bReadOnly = (UCase(GetAttribute(xFieldNode, "ReadOnly")) = "TRUE")

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointField.FromXML")
    End Sub

    Private Function GetAttribute(ByVal xNode As XmlNode, ByVal strName As String) As String
        If xNode.Attributes(strName) Is Nothing Then
            GetAttribute = ""
        Else
            GetAttribute = xNode.Attributes(strName).Value
        End If
    End Function

End Class

''' <summary>
''' The columns of a SharePoint list that a mapping may use, keyed by internal name.
''' </summary>
Public Class cSharePointFields

    Public dicList As New Dictionary(Of String, cSharePointField)

    ''' <summary>
    ''' The captions of the fields whose type suits the Outlook data type (and the body fields,
    ''' which only a Note field can hold), tab-separated for a grid combo. "[NEW LIST FIELD]" ends
    ''' the list when the data type has a SharePoint equivalent that a new field can take.
    ''' </summary>
    Public Function ToDropDownList(ByVal objDataType As Object, ByVal objOutlookField As Object) As String
        Dim objField As cSharePointField
        Dim strTypes As String
        Dim strList As String = ""

        On Error GoTo ErrorHandler

        ' The SharePoint field types each Outlook data type may be written to, between ";".
        Select Case CStr(objDataType)
            Case "Note"
                strTypes = ";Note;"
            Case "Choice"
                strTypes = ";Choice;"
            Case "User"
                strTypes = ";User;UserMulti;"
            Case "Date/Time"
                strTypes = ";DateTime;Text;Note;"
            Case "Yes/No"
                strTypes = ";Boolean;Text;Note;"
            Case "Numeric", "Integer", "Percent", "Duration"
                strTypes = ";Number;Integer;Currency;Text;Note;"
            Case "Currency"
                strTypes = ";Currency;Number;Text;Note;"
            Case Else
                strTypes = ";Text;Note;"
        End Select
        Select Case LCase(CStr(objOutlookField))
            Case "body", "htmlbody"
                strTypes = ";Note;"
        End Select

        For Each objField In dicList.Values
            If InStr(strTypes, ";" & objField.FieldType & ";") > 0 Then
                If strList <> "" Then strList = strList & vbTab
                strList = strList & objField.Caption
            End If
        Next

        If GetEquivalentSharePointDataType(CStr(objDataType)) <> "" Then
            If strList <> "" Then strList = strList & vbTab
            strList = strList & CONST_NEW_FIELD
        End If

        ToDropDownList = strList

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointFields.ToDropDownList")
    End Function

    ''' <summary>
    ''' The internal name of the first field with this caption; "" when there is none.
    ''' </summary>
    Public Function GetSharePointFieldName(ByVal strCaption As String) As String
        Dim objField As cSharePointField

        GetSharePointFieldName = ""
        For Each objField In dicList.Values
            If objField.Caption = strCaption Then
                GetSharePointFieldName = objField.Name
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' True for a Note field, the only kind that several Outlook fields may share.
    ''' </summary>
    Public Function GetDataType(ByVal strSharePointFieldName As String) As Boolean
        If dicList.ContainsKey(strSharePointFieldName) Then
            GetDataType = (dicList.Item(strSharePointFieldName).FieldType = "Note")
        End If
    End Function

End Class
