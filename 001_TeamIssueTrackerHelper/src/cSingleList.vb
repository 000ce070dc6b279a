''' <summary>
''' One named list of distinct values (problem categories, statuses, a custom list), in the order
''' they were added. Keyed by the value itself.
''' </summary>
Public Class cSingleList

    Public ListName As String = ""
    Public dicList As New Dictionary(Of String, String)

    ''' <summary>
    ''' Replaces the entries with those of a text made by ToStringText. Empty entries are skipped,
    ''' and for a repeated value the first is kept.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
        Dim varItem As Object
        Dim strValue As String

        On Error GoTo ErrorHandler

        dicList = New Dictionary(Of String, String)
        For Each varItem In Split(StringToParse, ROW_SEPARATOR)
            strValue = DecodeValue(Replace(CStr(varItem), "_PIPE_", "|"))
            If strValue <> "" AndAlso Not dicList.ContainsKey(strValue) Then
                dicList.Add(strValue, strValue)
            End If
        Next

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SingleList.FromString")
    End Sub

    ''' <summary>
    ''' The values joined by ":". Each is encoded first (EncodeValue, and "|" as "_PIPE_"), so the
    ''' text holds no ":" of its own, nor the ";" and "|" that cCustomLists frames lists with.
    ''' </summary>
    Public Function ToStringText() As String
        Dim strValue As String
        Dim strTmp As String = ""

        On Error GoTo ErrorHandler

        For Each strValue In dicList.Values
            If strTmp <> "" Then strTmp = strTmp & ROW_SEPARATOR
            strTmp = strTmp & Replace(EncodeValue(strValue), "|", "_PIPE_")
        Next
        ToStringText = strTmp

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SingleList.ToStringText")
    End Function

    ''' <summary>
    ''' The values as a Count x 1 array, the block a grid's SetArray and ChoicesValuesSP take. An
    ''' empty list gives a zero-row array.
    ''' </summary>
    Public Function ToArray()
        Dim strValue As String
        Dim intI As Integer

        On Error GoTo ErrorHandler

        Dim varTmp = New Object(dicList.Count - 1, 0) {}
        For Each strValue In dicList.Values
            varTmp(intI, 0) = strValue
            intI += 1
        Next
        ToArray = varTmp

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SingleList.ToArray")
    End Function

    ''' <summary>
    ''' Replaces the entries with column 1 of the grid, rows 1 to DataRowCnt. Empty cells are
    ''' skipped, and for a repeated value the first is kept.
    ''' </summary>
    Public Sub ToObject(ByVal fps As Object)
        Dim intRowIndex As Long
        Dim varItem As Object
        Dim strValue As String

        On Error GoTo ErrorHandler

        dicList = New Dictionary(Of String, String)
        For intRowIndex = 1 To fps.DataRowCnt
            varItem = Nothing
            fps.GetText(1, intRowIndex, varItem)
            strValue = CStr(mCommonCodes.fncNZ(varItem, VariantType.String))
            If strValue <> "" AndAlso Not dicList.ContainsKey(strValue) Then
                dicList.Add(strValue, strValue)
            End If
        Next

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SingleList.ToObject")
    End Sub

End Class
