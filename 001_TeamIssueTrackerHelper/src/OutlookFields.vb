' Keeps two keyed collections, Outlook field mappings and problem type/category pairs, and
' converts each between delimited text, two-dimensional arrays and, for problem types, a grid
' object. Text uses ':' between entries and ';' between parts, so each ToString method writes what
' the matching FromString reads back. Fields are keyed by name and problem types by type and
' category joined together, so repeated entries are skipped on load. Most methods pass errors with
' their line label to modErrorHandling.subGlobalErrorHandler.
Option Explicit On

Public Class cOutlookField
    Public FieldName As String
    ''' <summary>
    ''' Numeric type code; ToArray turns it into a data type through
    ''' mOutlookSupportedFields.GetDataType, while ToStringValues writes the raw number.
    ''' </summary>
    Public FieldType As Long
    Public SharePointField As String
End Class


Public Class cOutlookFields
    ''' <summary>
    ''' Keyed by FieldName; FromString adds to what is already here and keeps the first entry for a
    ''' repeated name.
    ''' </summary>
    Public dicList As Dictionary(Of String, cOutlookField)

    Public Sub New()
        dicList = New Dictionary(Of String, cOutlookField)
    End Sub

    ''' <summary>
    ''' Builds a Count-by-3 array of name, data type and SharePoint field in dictionary order. The
    ''' array is sized before Nothing entries are skipped, so each skipped entry leaves an empty row
    ''' at the end; an empty dicList gives an array with no rows.
    ''' </summary>
    Public Function ToArray()
1:      Dim item As cOutlookField
2:      Dim i As Integer
5:      On Error GoTo ErrHandl
6:      Dim varTmp = New Object(dicList.Count - 1, 2) {}
7:      For Each item In dicList.Values
8:          If item IsNot Nothing Then
9:              varTmp(i, 0) = item.FieldName
10:             varTmp(i, 1) = mOutlookSupportedFields.GetDataType(item.FieldType)
11:             varTmp(i, 2) = item.SharePointField

12:             i += 1
13:         End If
14:     Next
15:     ToArray = varTmp

16:     Exit Function
' An error before ToArray is assigned leaves the function returning Nothing once the handler has
' run.
ErrHandl:
17:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSPFields.ToArray")
    End Function
    ''' <summary>
    ''' Splits on ':' into entries and each entry on ';'. Type and SharePoint field are read under
    ''' Resume Next, so "Subject" alone gives FieldType 0 and SharePointField Nothing, and later
    ''' errors in this call also resume instead of reaching the handler. An empty string yields one
    ''' entry with an empty name.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
1:      Dim varSplit As Object
2:      Dim objField As cOutlookField
3:      Dim varItem As Object
4:      On Error GoTo ErrHandl
6:      Dim varTmp = Split(StringToParse, ":")
7:      For Each varItem In varTmp
8:          varSplit = Split(CStr(varItem), ";")
9:          objField = New cOutlookField
10:         With objField
11:             .FieldName = CStr(varSplit(0))
12:             On Error Resume Next
13:             .FieldType = CLng(varSplit(1))
14:             .SharePointField = CStr(varSplit(2))
15:             Err.Clear()
16:         End With
17:         If Not dicList.ContainsKey(objField.FieldName) Then
18:             dicList.Add(objField.FieldName, objField)
19:         End If
20:     Next
21:     objField = Nothing

22:     Exit Sub
ErrHandl:
23:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookFields.SetString")
    End Sub
    ''' <summary>
    ''' Writes "name;type;field" entries joined by ':', the form FromString reads. Example: Subject
    ''' with type 1 mapped to Title and Body with type 2 unmapped give "Subject;1;Title:Body;2;".
    ''' </summary>
    Public Function ToStringValues() As String
1:      Dim strItem As String
2:      Dim item As cOutlookField
4:      Dim strTmp As String = ""
5:      On Error GoTo ErrHandl
6:      If dicList.Count > 0 Then
7:          For Each item In dicList.Values
8:              If item IsNot Nothing Then
9:                  With item
10:                     strItem = .FieldName & ";"
11:                     strItem = strItem & .FieldType & ";" & .SharePointField
12:                 End With

13:                 If strTmp <> "" Then
14:                     strTmp = strTmp & ":" & strItem
15:                 Else
16:                     strTmp = strItem
17:                 End If

18:             End If
19:         Next
20:     End If
21:     ToStringValues = strTmp
22:     item = Nothing

23:     Exit Function
ErrHandl:
24:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cOutlookFields.ToString")
    End Function

    ''' <summary>
    ''' Compares case-insensitively against "body" and "htmlbody"; any other name returns the
    ''' default False.
    ''' </summary>
    Private Function IsBodyField(ByVal strFieldName As String) As Boolean
        If (LCase(strFieldName) = "body") Or (LCase(strFieldName) = "htmlbody") Then
            IsBodyField = True
        End If
    End Function


    Public Sub LoadHelpdeskFields()
1:      On Error GoTo ErrHandl

2:      Exit Sub
ErrHandl:
3:      Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookFields.LoadTaskFields")
    End Sub
End Class

Public Class cProblemType
    Public ProblemType As String
    Public ProblemCategory As String
End Class
Public Class cProblemTypes

    ''' <summary>
    ''' Keyed by ProblemType &amp; ProblemCategory with no separator, so ("AB", "C") and ("A", "BC")
    ''' share the key "ABC" and the later one is not added.
    ''' </summary>
    Public dicList As Dictionary(Of String, cProblemType)

    Public Sub New()

        dicList = New Dictionary(Of String, cProblemType)

    End Sub
    ''' <summary>
    ''' Runs entirely under Resume Next and clears Err at the end, so callers see no parse error. An
    ''' entry with no ';' keeps ProblemCategory Nothing and is keyed on its type alone, and an empty
    ''' string adds one entry keyed "". New entries join those already present.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
1:      Dim varItem, varSplit As Object
2:      Dim objProblemType As cProblemType
4:      On Error Resume Next

5:      Dim varTmp = Split(StringToParse, ":")

6:      For Each varItem In varTmp
7:          varSplit = Split(CStr(varItem), ";")
8:          objProblemType = New cProblemType
9:          With objProblemType
10:             .ProblemType = CStr(varSplit(0))
11:             .ProblemCategory = CStr(varSplit(1))
12:         End With
13:         If Not dicList.ContainsKey(objProblemType.ProblemType & objProblemType.ProblemCategory) Then
14:             dicList.Add(objProblemType.ProblemType & objProblemType.ProblemCategory, objProblemType)
15:         End If
16:     Next

17:     Err.Clear()

    End Sub
    ''' <summary>
    ''' Inverse of FromString: the pairs (Hardware, Printer) and (Software, Email) give
    ''' "Hardware;Printer:Software;Email", and an empty list gives "".
    ''' </summary>
    Public Function ToStringText() As String
1:      Dim strItem As String
2:      Dim item As cProblemType
3:      Dim strTmp As String = ""
4:      On Error GoTo ErrHandl
5:      If dicList.Count > 0 Then
6:          For Each item In dicList.Values
7:              If item IsNot Nothing Then
8:                  With item
9:                      strItem = .ProblemType & ";"
10:                     strItem = strItem & .ProblemCategory
11:                 End With

12:                 If strTmp <> "" Then
13:                     strTmp = strTmp & ":" & strItem
14:                 Else
15:                     strTmp = strItem
16:                 End If

17:             End If
18:         Next
19:     End If
20:     ToStringText = strTmp
21:     item = Nothing

22:     Exit Function
ErrHandl:
23:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Problems.ToString")
    End Function

    ''' <summary>
    ''' Returns a Count-by-1 array of distinct ProblemType values, using the local dic to skip
    ''' repeats. For (Hardware, Printer), (Hardware, Monitor) and (Software, Email) the rows are
    ''' Hardware, Software and one empty row, because the array is sized to all pairs.
    ''' </summary>
    Public Function ToSingleArray()
1:      Dim objItem As cProblemType
2:      Dim strText As String
3:      Dim intI As Integer
4:      Dim dic As New Dictionary(Of String, String)

7:      On Error GoTo ErrHandl

8:      Dim varTmp = New Object(dicList.Count - 1, 0) {}
9:      For Each objItem In dicList.Values
10:         If objItem IsNot Nothing Then
11:             strText = objItem.ProblemType
12:             If Not dic.ContainsKey(strText) Then
13:                 varTmp(intI, 0) = strText
14:                 intI += 1
                    dic.Add(strText, strText)
15:             End If
16:         End If
17:     Next
18:     ToSingleArray = varTmp
19:     objItem = Nothing

20:     Exit Function
ErrHandl:
21:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Problems.ToSingleArray")
    End Function
    ''' <summary>
    ''' Returns a Count-by-2 array of type and category per row, the shape that FromArray reads.
    ''' </summary>
    Public Function ToArray()
1:      Dim objItem As cProblemType
2:      Dim intI As Integer
5:      On Error GoTo ErrHandl
6:      Dim varTmp = New Object(dicList.Count - 1, 1) {}
7:      For Each objItem In dicList.Values
8:          If objItem IsNot Nothing Then
9:              varTmp(intI, 0) = objItem.ProblemType
10:             varTmp(intI, 1) = objItem.ProblemCategory
11:             intI += 1
12:         End If
13:     Next
14:     ToArray = varTmp
15:     objItem = Nothing

16:     Exit Function
ErrHandl:
17:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Problems.GetArray")
    End Function
    ''' <summary>
    ''' Expects a two-dimensional array with rows on the first dimension and type and category in
    ''' columns 0 and 1. Rows with an empty type are skipped, an empty category is allowed, and
    ''' pairs are merged into the existing dicList rather than replacing it.
    ''' </summary>
    Public Sub FromArray(ByVal varArray As Object)
1:      Dim objItem As cProblemType
2:      Dim intI As Integer
3:      Dim strProblemCategory, strProblemType As String
6:      On Error GoTo ErrHandl

7:      For intI = 0 To UBound(varArray)
8:          strProblemType = CStr(varArray(intI, 0))
9:          strProblemCategory = CStr(varArray(intI, 1))
10:         If strProblemType <> "" Then
11:             If Not dicList.ContainsKey(strProblemType & strProblemCategory) Then
12:                 objItem = New cProblemType
13:                 With objItem
14:                     .ProblemType = strProblemType
15:                     .ProblemCategory = strProblemCategory
16:                 End With
17:                 dicList.Add(strProblemType & strProblemCategory, objItem)
18:             End If
19:         End If
20:     Next
21:     objItem = Nothing

22:     Exit Sub
ErrHandl:
23:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Problems.SetArray")
    End Sub
    ''' <summary>
    ''' Reads problem types from the late-bound grid fps into a new dicList, discarding the old
    ''' contents. Rows 1 to DataRowCnt + 1 are read through GetText, column 1 as type and column 2
    ''' as category, each passed through mCommonCodes.fncNZ; only rows with both values non-empty
    ''' are kept.
    ''' </summary>
    Public Sub ToObject(ByVal fps As Object)
1:      Dim objItem As cProblemType
2:      Dim intRowIndex As Long
3:      Dim varItem As Object
4:      Dim strKey As String
5:      On Error GoTo ErrHandl

6:      dicList = New Dictionary(Of String, cProblemType)


7:      For intRowIndex = 1 To fps.DataRowCnt + 1
8:          varItem = Nothing
9:          objItem = New cProblemType
10:         fps.GetText(1, intRowIndex, varItem)
11:         With objItem
12:             .ProblemType = CStr(mCommonCodes.fncNZ(varItem, VariantType.String))

13:             varItem = Nothing
14:             fps.GetText(2, intRowIndex, varItem)
15:             .ProblemCategory = CStr(mCommonCodes.fncNZ(varItem, VariantType.String))

16:             If .ProblemCategory <> "" And .ProblemType <> "" Then
17:                 strKey = objItem.ProblemType & objItem.ProblemCategory
18:                 If Not dicList.ContainsKey(strKey) Then
19:                     dicList.Add(strKey, objItem)
20:                 End If
21:             End If
22:         End With
23:     Next
24:     Exit Sub
' The old list has already been replaced, so only rows read before the error remain.
ErrHandl:
25:     Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ProblemTypes.ToObject")
    End Sub
End Class
