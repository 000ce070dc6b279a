''' <summary>
''' One tracker list configuration. ToStringValues saves only the site, name, GUID, prefix code and
''' fields, so strFolderPath is not kept in the project file.
''' </summary>
Public Class cConfiguredList
    Public ListSiteURL As String
    Public ListName As String
    Public ListGUID As String
    Public strFields As String
    Public PrefixCode As String
    Public Mappings As cMappings
    Public strFolderPath As String
End Class

Public Class cConfiguredLists
    ''' <summary>
    ''' Keyed by GetKeyName(ListSiteURL, ListName). The list view Tag and IsUniquePrefixCode use the
    ''' same key.
    ''' </summary>
    Public DicList As New System.Collections.Generic.Dictionary(Of String, cConfiguredList)

    Public Sub ToListView(ByRef lv As ListView)
        '***********************************************************************************************
        'Purpose:   Takes the current set of configured items and populates a listview with its values
        'Inputs:
        '           lv              The listview to be populated
        '
        'Revisions: 7.20.39    Initial Development
        '***********************************************************************************************

        Dim lvItem As ListViewItem
        Dim cfgItem As cConfiguredList

        On Error GoTo ErrHandler

        lv.Items.Clear()

        If DicList.Count = 0 Then
            Exit Sub
        End If

        For Each cfgItem In DicList.Values
            lvItem = lv.Items.Add(cfgItem.ListName)
            lvItem.SubItems.Add(cfgItem.ListSiteURL)
            lvItem.SubItems.Add(cfgItem.PrefixCode)
            ' The Tag holds the dictionary key so a selected row can be matched back to its entry.
            lvItem.Tag = GetKeyName(cfgItem.ListSiteURL, cfgItem.ListName)
        Next

        Exit Sub
ErrHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ConfiguredLists.ToListView")
    End Sub

    Public Function IsUniquePrefixCode(ByVal strPrefixCode As String, ByVal strPrefixKey As String) As Boolean
        '==========================================================
        'Determine if the passed PrefixCode is unique from others
        '
        '7.3.309    Initial Development
        '7.13.368   Can't just check list for Duplicate PrefixCode.  If the List already has
        '           the PrefixCode and Key for an entry.  It is allowed to be duplicated.
        '           Added a strPrefixKey to represent the Key value of the conflicting PrefixCode
        '=========================================================
        'Return Value:
        '           True            Prefix Code being checked has a unique value
        '           False           Prefix Code is a duplicate of an existing value
        '=========================================================

        Dim cfgItem As cConfiguredList
        Dim strKey As String

        On Error GoTo ErrHandler

        ' An empty dictionary leaves the result True.
        IsUniquePrefixCode = True

        If DicList.Count = 0 Then
            Exit Function
        End If

        For Each cfgItem In DicList.Values
            strKey = GetKeyName(cfgItem.ListSiteURL, cfgItem.ListName)

            '04/28/2009  For #547 Case Insensitive PrefixCode
            If UCase(Trim(cfgItem.PrefixCode)) = UCase(Trim(strPrefixCode)) And strPrefixKey <> strKey Then
                IsUniquePrefixCode = False
                Exit For
            End If
        Next

        Exit Function
ErrHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ConfiguredLists.IsUniquePrefixCode")
    End Function

    Public Sub FromString(ByVal StringToParse As String)
        '*************************************************************************
        'Purpose:       Populates the dictionary object based upon contents of
        '               the project file (saved as a concatenated string)
        '
        '7.20.39         Initial Development
        '*************************************************************************

        Dim varItem As Object
        Dim ListItemArray As Object
        Dim ThisItemArray As Object
        Dim cfg As cConfiguredList
        Dim Key As String

        On Error GoTo ErrHandler

        ListItemArray = Split(StringToParse, "#SEP#")

        For Each varItem In ListItemArray
            ' Each item is site|name|GUID|prefix|fields, in the order ToStringValues writes it. An
            ' item with fewer than five parts raises an error, and the handler runs with the items
            ' already added kept.
            ThisItemArray = Split(CStr(varItem), "|")

            cfg = New cConfiguredList

            With cfg
                .ListSiteURL = ThisItemArray(0)
                .ListName = ThisItemArray(1)
                .ListGUID = ThisItemArray(2)
                .PrefixCode = ThisItemArray(3)
                .strFields = ThisItemArray(4)

                Key = GetKeyName(.ListSiteURL, .ListName)

                .Mappings = New cMappings
                ' The mappings are rebuilt from the saved fields text.
                .Mappings.FromString(.strFields)

            End With

            ' The dictionary is not cleared first, so loading adds to the entries already there. A
            ' repeated key keeps the first entry.
            If DicList.ContainsKey(Key) = False Then
                DicList.Add(Key, cfg)
            End If

        Next

        cfg = Nothing

        Exit Sub
ErrHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ConfiguredLists.SetString")
    End Sub

    Public Function ToStringValues() As String
        '*************************************************************************
        'Purpose:       Takes the dictionary object and parses it into the project
        '               format so that it can be stored as a hidden field on the
        '               project DB file
        '
        'Revisions:     7.21.39     Initial Development
        '*************************************************************************

        Dim cfg As cConfiguredList
        Dim strItemString As String = ""
        Dim strRval As String = ""

        On Error GoTo ErrHandler

        If DicList.Count > 0 Then
            For Each cfg In DicList.Values
                ' Entries that are Nothing are left out.
                If cfg Is Nothing = False Then
                    With cfg
                        ' Refresh the fields text from the current mappings so the saved string
                        ' matches them.
                        .strFields = .Mappings.ToStringText

                        ' No value may contain "|" or "#SEP#", or FromString splits it at the
                        ' wrong place.
                        strItemString = .ListSiteURL & "|"
                        strItemString = strItemString & .ListName & "|"
                        strItemString = strItemString & .ListGUID & "|"
                        strItemString = strItemString & .PrefixCode & "|"
                        strItemString &= .strFields
                    End With

                    ' Items are joined by "#SEP#" with no trailing separator. For example, two
                    ' items give "s1|n1|g1|P1|f1#SEP#s2|n2|g2|P2|f2", and an empty dictionary
                    ' gives "".
                    If strRval <> "" Then
                        strRval &= "#SEP#" & strItemString
                    Else
                        strRval = strItemString
                    End If
                End If
            Next
        End If

        ToStringValues = strRval

        cfg = Nothing

        Exit Function
ErrHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ConfiguredLists.ToString")
    End Function

End Class
