Imports Microsoft.Office.Interop

''' <summary>
''' The Outlook session the helper works in, and the item helpers that read and write ticket fields
''' and bodies.
''' </summary>
Public Module mOutlookCode

    Public oua As Outlook.Application
    Public ounCurrNameSpace As Outlook.NameSpace

    ''' <summary>
    ''' Major version of Outlook, e.g. 16; 0 when Outlook cannot be reached. Errors are skipped here,
    ''' because the error handler itself asks for the version.
    ''' </summary>
    Public Function OutlookVersion() As Integer

        On Error Resume Next

        If oua Is Nothing Then oua = New Outlook.Application
        OutlookVersion = CInt(Split(oua.Version, ".")(0))

        Err.Clear()

    End Function

    ''' <summary>
    ''' Opens the Outlook session when there is none yet, and its store through the given default
    ''' folder.
    ''' </summary>
    Public Sub subGetRootCurrent(ByVal olFolder As Outlook.OlDefaultFolders)

        On Error GoTo ErrorHandler

        If oua Is Nothing Then oua = New Outlook.Application

        If ounCurrNameSpace Is Nothing Then
            ounCurrNameSpace = oua.GetNamespace("MAPI")
            ounCurrNameSpace.GetDefaultFolder(olFolder)
        End If

        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.subGetRootCurrent")
    End Sub

    ''' <summary>Open Outlook and revert to default folder if closed.</summary>
    Public Sub subGetOutlook(ByVal olFolder As Outlook.OlDefaultFolders)

        subGetRootCurrent(olFolder)

    End Sub

    ''' <summary>
    ''' The folder at a path such as "\\Mailbox\Inbox\Tickets" (from the store) or "Inbox\Tickets"
    ''' (from the default store). Missing folders are made when blnCreate is True; otherwise the
    ''' result is Nothing.
    ''' </summary>
    Public Function funcFolderFromPath(ByVal strPath As String, ByVal blnCreate As Boolean) As Outlook.MAPIFolder

        On Error GoTo ErrorHandler

        Dim oufFolder As Outlook.MAPIFolder = Nothing
        Dim oufSubFolder As Outlook.MAPIFolder
        Dim oufFound As Outlook.MAPIFolder
        Dim objFolders As Outlook.Folders
        Dim strName As String

        If ounCurrNameSpace Is Nothing Then
            Call subGetRootCurrent(Outlook.OlDefaultFolders.olFolderInbox)
        End If

        If Left(strPath, 2) = "\\" Then
            objFolders = ounCurrNameSpace.Folders
            strPath = Mid(strPath, 3)
        Else
            oufFolder = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Parent
            objFolders = oufFolder.Folders
        End If

        For Each strName In Split(strPath, "\")
            If strName <> "" Then
                oufFound = Nothing
                For Each oufSubFolder In objFolders
                    If UCase(oufSubFolder.Name) = UCase(strName) Then
                        oufFound = oufSubFolder
                        Exit For
                    End If
                Next oufSubFolder

                If oufFound Is Nothing Then
                    ' A store cannot be made, only folders inside one.
                    If blnCreate = False Or oufFolder Is Nothing Then Return Nothing
                    oufFound = objFolders.Add(strName)
                End If

                oufFolder = oufFound
                objFolders = oufFolder.Folders
            End If
        Next

        funcFolderFromPath = oufFolder

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.funcFolderFromPath")
    End Function

    ''' <summary>The value of the item's user field strField, or "" when the item has no such field.</summary>
    Public Function GetFieldValueFromItem(ByVal objItem As Object, ByVal strField As String, ByVal intDataType As VariantType) As Object

        On Error GoTo ErrorHandler

        Dim oupProperty As Object

        GetFieldValueFromItem = ""

        oupProperty = objItem.UserProperties.Find(strField)
        If Not oupProperty Is Nothing Then
            GetFieldValueFromItem = fncNZ(oupProperty.Value, intDataType)
        End If

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.GetFieldValueFromItem")
    End Function

    ''' <summary>
    ''' Sets the item's user field strField; a missing field is added when blnAdd is True, and then
    ''' also to the folder's fields when blnAddToFolder is True. The caller saves the item.
    ''' </summary>
    Public Sub subSetUserDefinedFieldValue(ByVal objItem As Object, ByVal strField As String, ByVal varValue As Object, ByVal intDataType As VariantType, ByVal blnAdd As Boolean, ByVal blnAddToFolder As Boolean)

        On Error GoTo ErrorHandler

        Dim oupProperty As Object
        Dim intPropertyType As Outlook.OlUserPropertyType

        oupProperty = objItem.UserProperties.Find(strField)

        If oupProperty Is Nothing And blnAdd Then
            Select Case intDataType
                Case VariantType.Date
                    intPropertyType = Outlook.OlUserPropertyType.olDateTime
                Case VariantType.Boolean
                    intPropertyType = Outlook.OlUserPropertyType.olYesNo
                Case VariantType.Byte, VariantType.Currency, VariantType.Decimal, VariantType.Double, VariantType.Integer, VariantType.Single, VariantType.Long, VariantType.Short
                    intPropertyType = Outlook.OlUserPropertyType.olNumber
                Case Else
                    intPropertyType = Outlook.OlUserPropertyType.olText
            End Select
            oupProperty = objItem.UserProperties.Add(strField, intPropertyType, blnAddToFolder)
        End If

        If Not oupProperty Is Nothing Then
            oupProperty.Value = varValue
        End If

        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.subSetUserDefinedFieldValue")
    End Sub

    ''' <summary>
    ''' The item's plain body (blnPlainText True) or HTML body, read through its safe item so that
    ''' Outlook shows no security prompt; straight from the item when no safe item can be made.
    ''' </summary>
    Public Function GetSafeBodyFromOutlookItem(ByVal objItem As Object, ByVal blnPlainText As Boolean) As String

        On Error GoTo ErrorHandler

        Dim objSafeItem As Object

        objSafeItem = GetSafeObject(objItem)
        If objSafeItem Is Nothing Then objSafeItem = objItem

        If blnPlainText Then
            GetSafeBodyFromOutlookItem = objSafeItem.Body
        Else
            GetSafeBodyFromOutlookItem = objSafeItem.HTMLBody
        End If

        objSafeItem = Nothing

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.GetSafeBodyFromOutlookItem")
    End Function

    ''' <summary>
    ''' The item's HTML body made ready for the ticket strCaseID: its embedded images point at the
    ''' ticket's attachments on SharePoint and its head is emptied.
    ''' </summary>
    Public Function GetSafeBodyFromOutlookItemForSharePointUpdate(ByVal objItem As Object, ByVal strCaseID As String) As String

        On Error GoTo ErrorHandler

        Dim objSafeItem As Object

        objSafeItem = GetSafeObject(objItem)

        If objSafeItem Is Nothing Then
            GetSafeBodyFromOutlookItemForSharePointUpdate = GetSafeBodyFromOutlookItem(objItem, False)
        Else
            GetSafeBodyFromOutlookItemForSharePointUpdate = GetCaseBodyOptimizedForSharePoint(objSafeItem, strCaseID)
        End If

        objSafeItem = Nothing

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.GetSafeBodyFromOutlookItemForSharePointUpdate")
    End Function

    ''' <summary>The sender's name (blnRecipient False) or the recipients' names (True).</summary>
    Public Function GetSenderNameFromMailItem(ByVal objItem As Object, ByVal blnRecipient As Boolean) As String

        On Error GoTo ErrorHandler

        If blnRecipient Then
            ' Post items have no recipients, so they give "".
            On Error Resume Next
            GetSenderNameFromMailItem = objItem.To
            Err.Clear()
        Else
            GetSenderNameFromMailItem = objItem.SenderName
        End If

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.GetSenderNameFromMailItem")
    End Function

End Module
