Public Class cCustomLists
    ''' <summary>
    ''' Keyed by ListName, so each name appears once.
    ''' </summary>
    Public DicList As New System.Collections.Generic.Dictionary(Of String, cSingleList)

    Public Sub ToComboBox(ByRef cboList As ComboBox)
        '*************************************************************************
        'Purpose:       Populates a combo box with the name of lists currently
        '               in the dictionary object.
        '
        'Revisions:     7.20.39         Initial Development
        '               7.20.59         Changed for n+1 Paradigm
        '*************************************************************************

        Dim SingleItem As cSingleList

        On Error GoTo ErrHandler

        cboList.Items.Clear()
        ' "New List..." always sits at index 0, so the list at dictionary position n shows at
        ' combo index n + 1.
        cboList.Items.Add("New List...")

        If DicList.Count > 0 Then
            For Each SingleItem In DicList.Values
                cboList.Items.Add(SingleItem.ListName)
            Next
        End If

        Exit Sub
ErrHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CustomLists.ToComboBox")
    End Sub

    Public Sub FromString(ByVal StringToParse As String)
        '*************************************************************************
        'Purpose:       Populates the dictionary object based upon contents of
        '               the project file (saved as a concatenated string)
        '
        'Revisions:     7.20.39         Initial Development
        '               7.20.59         Changed for n+1 Paradigm
        '*************************************************************************

        Dim SingleItem As cSingleList
        Dim ListItemArray As Object
        Dim SingleItemArray As Object
        Dim Item As Object
        Dim Key As String

        On Error GoTo ErrHandler

        ' Lists are separated by "|" and a name from its content by ";", which matches
        ' ToStringValues.
        ListItemArray = Split(StringToParse, "|")

        For Each Item In ListItemArray
            SingleItemArray = Split(CStr(Item), ";")

            SingleItem = New cSingleList

            With SingleItem
                .ListName = SingleItemArray(0)
                Key = .ListName
                ' An item with no ";" raises an error here, and the handler runs with the lists
                ' already added kept.
                Call SingleItem.FromString(SingleItemArray(1))
            End With

            ' The dictionary is not cleared first, so loading adds to the existing lists. A
            ' repeated name keeps the first list.
            If DicList.ContainsKey(Key) = False Then
                DicList.Add(Key, SingleItem)
            End If
        Next

        Exit Sub
ErrHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CustomLists.FromString")
    End Sub

    Public Function ToStringValues() As String
        '*************************************************************************
        'Purpose:       Takes the dictionary object and parses it into the project
        '               format so that it can be stored as a hidden field on the
        '               project DB file
        '
        'Revisions:     7.20.59         Changed from ToString
        '               7.21.80         Added On Error GoTo
        '*************************************************************************

        Dim SingleItem As cSingleList
        Dim SingleItemString As String = ""
        Dim FullItemString As String = ""
        On Error GoTo ErrHandler

        If DicList.Count > 0 Then
            For Each SingleItem In DicList.Values
                If SingleItem Is Nothing = False Then
                    With SingleItem
                        ' Names and content must not contain "|" or ";", or FromString splits them
                        ' apart. For example, lists Bugs and Tasks give
                        ' "Bugs;<content>|Tasks;<content>".
                        SingleItemString = .ListName & ";"
                        SingleItemString = SingleItemString & .ToStringText
                    End With

                    ' Lists are joined with no leading or trailing separator, and an empty
                    ' dictionary gives "".
                    If FullItemString <> "" Then
                        FullItemString = FullItemString & "|" & SingleItemString
                    Else
                        FullItemString = SingleItemString
                    End If
                End If
            Next
        End If

        ToStringValues = FullItemString

        SingleItem = Nothing

        Exit Function
ErrHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CustomLists.ToString")
    End Function

End Class
