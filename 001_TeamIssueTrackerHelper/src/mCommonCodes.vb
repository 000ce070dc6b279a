' Shared helpers for publishing Outlook items as tickets in SharePoint lists. Settings and
' per-site credentials are kept under one application key in HKEY_CURRENT_USER. Site URLs are cut
' to their root and backslashes are encoded, so each site maps to a single subkey. After
' publishing, SaveResponseFlagToOutlookItem reads the item's old ticket fields and then overwrites
' TicketSite, TicketList and TicketID. It embeds the URL from GetTicketURLToEmbedToMail into the
' body, then flags, tags, saves and finally moves the item. The ticket methods need the shared
' objects objSelectedConfigureList and objClientSettings to be set first, and errors in many
' methods go to subGlobalErrorHandler rather than to the caller.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Public Module mCommonCodes
	Public Const TIT_TICKET_FOLDER As String = "Tickets"
	Public Const NEW_CUSTOM_LIST As String = "New List..."
	Public Const CUSTOM_LIST_PREFIX As String = "CL_"
	
	Public Sub subEnd()
		
	End Sub
	
	''' <summary>
	''' Loads the saved user name and password into the shared UserName and Password variables,
	''' trimming and then decrypting each value. The registry section is the root of the given site
	''' or list URL with backslashes turned into asterisks, so it is the same section SaveCredential
	''' writes for any list on that site.
	''' </summary>
	Public Sub ReadCredential(ByVal strSiteAndListPath As String)

		On Error GoTo ErrorHandler

		Dim strListRegistryKey As String


		strListRegistryKey = GetRootSiteURL(strSiteAndListPath)

		strListRegistryKey = EncodeFolderPath(strListRegistryKey)

		UserName = fncDecrypt(Trim((ReadSettingFromRegistry(strListRegistryKey, "UName"))))
		Password = fncDecrypt(Trim((ReadSettingFromRegistry(strListRegistryKey, "PWord"))))

		Exit Sub

ErrorHandler:
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadCredential")

	End Sub
	''' <summary>
	''' Counterpart of ReadCredential: trims and encrypts the shared UserName and Password and
	''' stores them under the section derived from the root of ListSiteURL. Every list on one site
	''' therefore shares one credential pair.
	''' </summary>
	Public Sub SaveCredential(ByVal ListSiteURL As String)

		On Error GoTo ErrorHandler

		Dim strListRegistryKey As String
		strListRegistryKey = GetRootSiteURL(ListSiteURL)
		strListRegistryKey = EncodeFolderPath(strListRegistryKey)

		WriteSettingToRegistry(strListRegistryKey, "UName", fncEncrypt(Trim(UserName)))
		WriteSettingToRegistry(strListRegistryKey, "PWord", fncEncrypt(Trim(Password)))

		Exit Sub

ErrorHandler:
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SaveCredential")

	End Sub
	Private Function AddHTTPToSite(ByVal strRawURL As String) As String
		
		Dim strURL As String
		
		On Error Resume Next
		
		strURL = strRawURL
		
		If Right(strURL, 1) <> "/" Then
			strURL = strURL & "/"
		End If
		
		strURL = LCase(strURL)
		
		If Len(strURL) < 8 Then
			Exit Function
		End If
		
		If Left(strURL, 7) <> "http://" Then
			If Left(strURL, 8) <> "https://" Then
				strURL = "http://" & strURL
			End If
		End If
		
		AddHTTPToSite = strURL
		
		Err.Clear()
		
		
	End Function
	Private Function GetRootSiteURL(ByVal strRawSite As String) As String
		
		Dim lPosition As Integer
		
		On Error Resume Next
		
		Dim strSite As String
		strSite = AddHTTPToSite(strRawSite)
		
		lPosition = InStr(9, strSite, "/") - 7
		If lPosition > 0 Then
			strSite = Left(strSite, 7 + lPosition)
		End If
		
		GetRootSiteURL = strSite
		
		Err.Clear()
		
	End Function
	''' <summary>
	''' A backslash would open a new registry subkey level, so it is swapped for "*" to keep a path
	''' or URL as one key name.
	''' </summary>
	Public Function EncodeFolderPath(ByVal strPath As String) As String
		
		EncodeFolderPath = Replace(strPath, "\", "*")
		
	End Function
	
	''' <summary>
	''' Writes a string under the application's fixed key in HKEY_CURRENT_USER, or under a named
	''' subkey when strSection is not empty. Errors are cleared and not reported, so a failed write
	''' leaves no trace for the caller.
	''' </summary>
	Public Sub WriteSettingToRegistry(ByVal strSection As String, ByVal strFieldName As String, ByVal strValue As String)
		
		On Error Resume Next
		
		Dim strSubFolder As String
		
		If strSection = "" Then
			strSubFolder = "Software\PeldeNor\TIT"
		Else
			strSubFolder = "Software\PeldeNor\TIT\" & strSection
		End If
		
		
		Call WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, strSubFolder, strFieldName, strValue)
		
		Err.Clear()
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "WriteSettingToRegistry")
	End Sub
	''' <summary>
	''' Reads a string using the same key layout as WriteSettingToRegistry. A missing value and a
	''' stored empty string both come back as byDefaultVal, so callers cannot tell the two apart.
	''' </summary>
	Public Function ReadSettingFromRegistry(ByVal strSection As String, ByVal strFieldName As String, Optional ByVal byDefaultVal As String = "") As String
		
		Dim strKey As String
		
		If strSection = "" Then
			strKey = "Software\PeldeNor\TIT"
		Else
			strKey = "Software\PeldeNor\TIT\" & strSection
		End If
		
		Dim strValue As String
		
		On Error Resume Next
		
		strValue = ReadFromRegistry(Microsoft.Win32.RegistryHive.CurrentUser, strKey, strFieldName, "")
		
		If strValue = "" Then
			strValue = byDefaultVal
		End If
		
		ReadSettingFromRegistry = strValue
		
		Err.Clear()
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadSettingFromRegistry")
		
		ReadSettingFromRegistry = strValue
		
	End Function
	''' <summary>
	''' Deletes the subkey named after the encoded strListRegistryKey directly below the application
	''' key and returns what DeleteKey reports. Any error is cleared and leaves the result False.
	''' </summary>
	Public Function DeleteCommonRegistryKey(ByVal strListRegistryKey As String) As Boolean
		
		Dim strKey As String
		On Error Resume Next
		
		Dim bSuccess As Boolean
		DeleteCommonRegistryKey = False
		
		strKey = "Software\PeldeNor\TIT" & "\" & EncodeFolderPath(strListRegistryKey)
		
		bSuccess = DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, strKey)
		DeleteCommonRegistryKey = bSuccess
		
		Err.Clear()
		
	End Function
	''' <summary>
	''' Works like DeleteCommonRegistryKey, but the subkey sits one level deeper, below the encoded
	''' shared strRootFolderPath. That value must therefore match the root used when the key was
	''' written.
	''' </summary>
	Public Function DeleteRegistryKey(ByVal strListRegistryKey As String) As Boolean
		
		Dim strKey As String
		On Error Resume Next
		
		Dim bSuccess As Boolean
		DeleteRegistryKey = False
		
		strKey = "Software\PeldeNor\TIT" & "\" & EncodeFolderPath(strRootFolderPath) & "\" & EncodeFolderPath(strListRegistryKey)
		
		bSuccess = DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, strKey)
		DeleteRegistryKey = bSuccess
		
		Err.Clear()
		
	End Function
	
	''' <summary>
	''' Removes at most one trailing "/" or "\", so "a//" becomes "a/"; an empty string comes back
	''' unchanged.
	''' </summary>
	Public Function fncClearEndSlash(ByVal strPath As String) As String
		
		On Error Resume Next
		
		If Right(strPath, 1) = "/" Or Right(strPath, 1) = "\" Then
			fncClearEndSlash = Left(strPath, Len(strPath) - 1)
		Else
			fncClearEndSlash = strPath
		End If
		
		Err.Clear()
		
	End Function
	''' <summary>
	''' Reseeds from the system timer on every call, then scales Rnd, which runs from 0 up to but
	''' not including 1. The result therefore runs from Lowerbound to Upperbound minus 1: with 1 and
	''' 10, Rnd 0.99 gives Int(9.91) = 9, so 10 is never returned.
	''' </summary>
	Public Function GetRandom(ByVal Lowerbound As Long, ByVal Upperbound As Long)
		
		Randomize
		GetRandom = Int(((Upperbound - Lowerbound) * Rnd) + Lowerbound)
	End Function
	
	''' <summary>
	''' Closes the shared progress form and clears its reference, so the next showProgressDialog
	''' call builds a fresh form.
	''' </summary>
	Public Sub EndProgressDialog()
		On Error Resume Next
		If Not fProgressDialog Is Nothing Then
			fProgressDialog.Close()
			fProgressDialog = Nothing
		End If
		Err.Clear()
	End Sub
	
	''' <summary>
	''' Starts the informer executable found in the application's own folder, passing intMessage as
	''' its command line; despite its name, that argument is a string. If the file is missing, only
	''' a message box is shown.
	''' </summary>
	Public Sub LaunchDPSInformer(ByVal intMessage As String)
		
		Dim strExeName As String
		
		On Error GoTo ErrorHandler
		
		strExeName = fncClearEndSlash(My.Application.Info.DirectoryPath) & "\TeamIssueTrackerInformer.exe"
		
		If My.Computer.FileSystem.FileExists(strExeName) Then
			Call System.Diagnostics.Process.Start(strExeName, intMessage)
		Else
			MsgBox(strExeName & " does not exists")
		End If
		
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "LaunchDPSInformer")
	End Sub
	Public Sub subSendMessage(ByVal intMode As Integer)

		LaunchDPSInformer(CStr(intMode))
		
	End Sub
	
	Public Function GetCaseBodyOptimizedForSharePoint(ByVal objSafeItem As Object, Optional ByVal strID As String = "") As String
		
		Dim objAttachment As Object
		
		Dim strReplacement As String
		
		Dim ContentId As String
		
		Dim strHTMLBody As String
		
		Dim strUpdatedBody As String
		
		strUpdatedBody = ""
		
		On Error GoTo ErrorHandler
		
		strHTMLBody = objSafeItem.HTMLBody
		
		For	Each objAttachment In objSafeItem.Attachments
			
			ContentId = ""
			
			' Only attachments with a non-empty value in this fixed numeric field are rewritten,
			' and that value is matched against the "cid:" references in the body.
			ContentId = Trim(objAttachment.Fields(923926558))
			
			If ContentId <> "" Then
				
				' The link ends in the name returned by getSharePointFriendlyFileName, not the raw
				' attachment file name.
				strUpdatedBody = getSharePointFriendlyFileName((objAttachment.filename))
				
				If strID = "" Then
					strReplacement = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/**X**/" & strUpdatedBody
				Else
					strReplacement = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/" & strID & "/" & strUpdatedBody
				End If
				
				strHTMLBody = Replace(strHTMLBody, "cid:" & ContentId, strReplacement)
				
			End If
			
		Next objAttachment
		
		Dim strBodyHTML As String
		
		strBodyHTML = fncGetFilteredBodyForSP(strHTMLBody)
		
		' fncGetFilteredBodyForSP returns the whole text when there is no </head>, so the new head
		' is prefixed in that case too; only an empty result skips it.
		If strBodyHTML <> "" Then
			strHTMLBody = "<html><head><title></title></head>" & strBodyHTML
		End If
		
		GetCaseBodyOptimizedForSharePoint = strHTMLBody
		
		Exit Function
		
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseData.GetCaseBodyOptimizedForSharePoint")
		
		GetCaseBodyOptimizedForSharePoint = strHTMLBody
		
	End Function
	
	''' <summary>
	''' Returns the text after the first "&lt;/head&gt;", located case-insensitively by searching an
	''' uppercased copy and then cutting the original at that offset. Example:
	''' "&lt;head&gt;&lt;/head&gt;&lt;body&gt;" finds position 7, adds the 7 characters of
	''' "&lt;/HEAD&gt;", and Mid from 14 returns "&lt;body&gt;". Without the tag, the input is
	''' returned whole.
	''' </summary>
	Function fncGetFilteredBodyForSP(ByVal strHTMLDoc As String) As String
		
		Dim lngLocation As Long
		Dim strTmp As String
		
		On Error GoTo ErrorHandler
		
		strTmp = UCase(strHTMLDoc)
		
		lngLocation = InStr(1, strTmp, "</HEAD>")
		If lngLocation = 0 Then
			fncGetFilteredBodyForSP = strHTMLDoc
			Exit Function
		End If
		
		If lngLocation > 0 Then lngLocation = lngLocation + 7
		strTmp = Mid(strHTMLDoc, lngLocation)
		
		fncGetFilteredBodyForSP = strTmp
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailConversation.fncGetFilteredBodyForSP")
		
	End Function
	''' <summary>
	''' Resolves a folder from its entry ID and store ID through the shared namespace, calling
	''' subGetRootCurrent first when that namespace is still Nothing. A lookup failure is swallowed
	''' and the result is Nothing, as it also is when no namespace could be obtained.
	''' </summary>
	Public Function GetOutlookFolderFromStoreIDEntryID(ByVal StoreID As String, ByVal EntryID As String)
		
		Dim objOutFolder As Outlook.MAPIFolder
		
		On Error GoTo ErrorHandler
		
		If ounCurrNameSpace Is Nothing Then
			Call subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
		End If
		
		If Not ounCurrNameSpace Is Nothing Then
			On Error Resume Next
			objOutFolder = ounCurrNameSpace.GetFolderFromID(EntryID, StoreID)
			Err.Clear()
			If Not objOutFolder Is Nothing Then
				GetOutlookFolderFromStoreIDEntryID = objOutFolder
			End If
		End If
		
		objOutFolder = Nothing
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetOutlookItemFromStoreIDEntryID")
		
	End Function
	''' <summary>
	''' Maps the folder's default item type to a display label; mail and post share one label, and
	''' any other type leaves the result Nothing.
	''' </summary>
	Public Function GetDefaultFolderTypeName(ByVal oufFolder As Outlook.MAPIFolder) As String
		
		Select Case oufFolder.DefaultItemType
			Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
				GetDefaultFolderTypeName = "Mail or Post Items"
			Case Outlook.OlItemType.olAppointmentItem
				GetDefaultFolderTypeName = "Appointment Items"
			Case Outlook.OlItemType.olTaskItem
				GetDefaultFolderTypeName = "Task Items"
			Case Outlook.OlItemType.olJournalItem
				GetDefaultFolderTypeName = "Journal Items"
			Case Outlook.OlItemType.olContactItem
				GetDefaultFolderTypeName = "Contact Items"
		End Select
		
	End Function
	
	''' <summary>
	''' The order of steps matters: show progress, create the shared team settings object if needed,
	''' set up its list, read its data, and only then save it to the registry. Returns True only
	''' when both SetupSettingsDataList and ReadSettingsData succeed. The progress form is closed on
	''' both the normal path and the error path.
	''' </summary>
	Public Function SyncTeamSettingsFromSharePointList() As Boolean
		
		On Error GoTo ErrorHandler
		
		Call showProgressDialog()
		
		If objTeamSettings Is Nothing Then
			objTeamSettings = New cTeamSettings
		End If
		
		If objTeamSettings.SetupSettingsDataList() Then
			If objTeamSettings.ReadSettingsData() Then
				Call objTeamSettings.SaveTeamSettingsToRegistry(False)
				SyncTeamSettingsFromSharePointList = True
			End If
		End If
		
		Call EndProgressDialog()
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.SyncTeamSettingsFromSharePointList")
		Call EndProgressDialog()
	End Function
	
	''' <summary>
	''' Does nothing until objMySettings exists. Shows the form only when HideProgressBar is 0,
	''' reusing a form that is already open.
	''' </summary>
	Public Sub showProgressDialog()
		
		On Error GoTo ErrorHandler
		
		If objMySettings Is Nothing Then
			Exit Sub
		End If
		
		If objMySettings.HideProgressBar = 0 Then
			If fProgressDialog Is Nothing Then
				fProgressDialog = New frmProgressDialog
			End If
			fProgressDialog.Show()
		End If
		
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.showProgressDialog")
	End Sub
	
	
	''' <summary>
	''' For key-press filtering: digits and backspace (code 8) pass, and every other character is
	''' replaced with Chr(0), which the caller gets back through the ByRef argument.
	''' </summary>
	Public Sub AllowOnlyNumericInTextBox(ByRef KeyChar As Char)
		
		Dim lngCharCode As Long
		
		lngCharCode = Asc(KeyChar)
		
		If (lngCharCode < Asc("0") Or lngCharCode > Asc("9")) And lngCharCode <> 8 Then
			KeyChar = (Chr(0))
		End If
		
		Err.Clear()
		
	End Sub
	''' <summary>
	''' Same scheme as the numeric filter, with ASCII letters of both cases added to the accepted
	''' set.
	''' </summary>
	Public Sub AllowOnlyAlphaNumericInTextBox(ByRef KeyChar As Char)
		
		Dim lngCharCode As Long
		
		lngCharCode = Asc(KeyChar)
		
		If (lngCharCode < Asc("A") Or lngCharCode > Asc("Z")) And (lngCharCode < Asc("a") Or lngCharCode > Asc("z")) And (lngCharCode < Asc("0") Or lngCharCode > Asc("9")) And lngCharCode <> 8 Then
			KeyChar = (Chr(0))
		End If
		
		Err.Clear()
		
	End Sub
	Public Function SaveResponseFlagToOutlookItem(ByRef objCaseItem As Object, ByVal strID As String, ByVal blnNewIssue As Boolean, Optional ByVal blnOpenInBrowser As Boolean = False) As Boolean
		
		On Error GoTo ErrorHandler
		
		' Starts as True; only a failed Save or an error reaching the handler sets it to False.
		SaveResponseFlagToOutlookItem = True
		
		Dim strTempPublishedURLText As String
		Dim strStartPublishedURLText As String
		
		Dim strFlagText As String
		Dim strPublishedSiteURL As String
		Dim strPublishedKeyDisplay As String
		Dim strOriginalMessageClass As String
		
		strPublishedSiteURL = ""
		strPublishedKeyDisplay = ""
		
		' The previous ticket's URL and display label are captured here, before the ticket fields
		' are overwritten below. This lets GetCaseOutlookEmbedURL find and replace the old link
		' instead of prepending a second one.
		strTempPublishedURLText = GetFieldValueFromItem(objCaseItem, "TicketSite", VariantType.String)
		If strTempPublishedURLText <> "" Then
			
			strPublishedSiteURL = GetPublishedURLFromOutlookItem(objCaseItem)
			
			strTempPublishedURLText = GetFieldValueFromItem(objCaseItem, "TicketID", VariantType.String)
			If strTempPublishedURLText <> "" Then
				strPublishedKeyDisplay = GetEmbeddedURL_ID(strTempPublishedURLText)
			End If
			
		End If
		
		' The message class read here is written back after the body, flag and attachment edits
		' and before the save.
		strOriginalMessageClass = objCaseItem.MessageClass
		
		
		If blnNewIssue Then
			strStartPublishedURLText = "Ticket #" & strID & " generated at: "
		Else
			strStartPublishedURLText = "Added to Ticket #" & strID & " at: "
		End If
		
		' Example: a new issue with ID 42 gives "Ticket #42 generated at: " followed by the
		' current time in the configured format; an existing ticket gives "Added to Ticket #42 at:
		' " plus the time.
		strFlagText = strStartPublishedURLText & Format(Now, objClientSettings.strDateTimeFormat)
		
		Call subSetUserDefinedFieldValue(objCaseItem, "TicketSite", objSelectedConfigureList.ListSiteURL, VariantType.String, True, True)
		Call subSetUserDefinedFieldValue(objCaseItem, "TicketList", objSelectedConfigureList.ListName, VariantType.String, True, True)
		Call subSetUserDefinedFieldValue(objCaseItem, "TicketID", strID, VariantType.String, True, True)
		
		Call GetCaseOutlookEmbedURL(strID, objCaseItem, strPublishedSiteURL, strPublishedKeyDisplay, blnOpenInBrowser)
		
		' Flag properties are set only on mail items, and failures while setting them are ignored.
		If TypeOf objCaseItem Is Outlook.MailItem Then
			On Error Resume Next
			objCaseItem.FlagRequest = strFlagText
			objCaseItem.FlagStatus = Outlook.OlFlagStatus.olFlagComplete
			Err.Clear()
		End If
		
		On Error GoTo ErrorHandler
		
		' Attachments are removed only when both settings are on. The removal works on the object
		' from GetSafeObject, and inline attachments are kept.
		If objClientSettings.intRetainAttachmentsInSharePoint Then
			If objClientSettings.intRemoveAttachmentsFromOutlook Then
				Dim objSafeItem As Object
				objSafeItem = GetSafeObject(objCaseItem)
				If Not objSafeItem Is Nothing Then
					Call RemoveAllAttachmentsFromOutlookItem(objSafeItem)
				End If
				objSafeItem = Nothing
			End If
		End If
		
		On Error Resume Next
		If strOriginalMessageClass <> "" Then
			objCaseItem.MessageClass = strOriginalMessageClass
		End If
		
		Dim strSubject As String
		Dim strPrefix As String
		
		strSubject = objCaseItem.subject
		' Example: ID "42" with prefix code "HD" gives " [HD-42]", so subject "Printer" becomes
		' "Printer [HD-42]". A subject that already contains the tag is left unchanged, so
		' publishing again does not stack tags.
		strPrefix = GetPrefixCodeAndID(strID, objSelectedConfigureList.PrefixCode)
		
		If InStr(strSubject, strPrefix) = 0 Then
			objCaseItem.subject = strSubject & strPrefix
		End If
		
		' With a non-empty shared strAssignedTo, the parent folder's view gets the technician
		' field and the item is tagged. If the parent cannot be read, both steps are skipped.
		If strAssignedTo <> "" Then
			On Error Resume Next
			Dim pobjFolder As Outlook.MAPIFolder
			pobjFolder = objCaseItem.Parent
			Err.Clear()
			If Not pobjFolder Is Nothing Then
				Call AddTechnicianFieldToOutlookFolderView(pobjFolder)
				Call TagMailWithAssignedTechnician(objCaseItem, strAssignedTo, False)
			End If
		End If
		
		' Errors are still being resumed at this point, so a failed Save shows up only in
		' Err.Number. The item is moved only after a successful save.
		objCaseItem.Save()
		
		If Err.Number <> 0 Then
			SaveResponseFlagToOutlookItem = False
		Else
			Call MoveProcessedItemToFolder(objCaseItem)
		End If
		Err.Clear()
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SaveResponseFlagToOutlookItem")
		SaveResponseFlagToOutlookItem = False
		
	End Function
	''' <summary>
	''' Builds the subject tag: prefix code and ID joined by "-", or the ID alone when there is no
	''' code. The result is wrapped as " [..]" with a leading space unless blnBracket is False.
	''' GetPrefixCode and GetID parse this form back.
	''' </summary>
	Public Function GetPrefixCodeAndID(ByVal strID As String, ByVal strPrefixCode As String, Optional ByVal blnBracket As Boolean = True) As String
		
		Dim strOut As String
		
		If strPrefixCode <> "" Then
			strOut = strPrefixCode & "-" & strID
		Else
			strOut = strID
		End If
		
		If blnBracket Then
			strOut = " [" & strOut & "]"
		End If
		
		GetPrefixCodeAndID = strOut
		
	End Function
	''' <summary>
	''' Strips every bracket and returns the text before the first "-": "[HD-42]" gives "HD", and
	''' "42" with no hyphen gives "".
	''' </summary>
	Public Function GetPrefixCode(ByVal strPrefixCodeID As String) As String
		
		Dim intPosition As Integer
		
		Dim strValue As String
		
		strValue = Replace(strPrefixCodeID, "[", "")
		strValue = Replace(strValue, "]", "")
		
		intPosition = InStr(strValue, "-")
		
		If intPosition > 0 Then
			GetPrefixCode = Left(strValue, intPosition - 1)
		Else
			GetPrefixCode = ""
		End If
		
	End Function
	''' <summary>
	''' Removes brackets and returns the text after the first "-": "[HD-42]" gives "42", "[A-B-7]"
	''' gives "B-7", and text without a hyphen comes back whole.
	''' </summary>
	Public Function GetID(ByVal strPrefixCodeID As String) As String
		
		Dim intPosition As Integer
		
		Dim strValue As String
		
		strValue = Replace(strPrefixCodeID, "[", "")
		strValue = Replace(strValue, "]", "")
		
		intPosition = InStr(strValue, "-")
		
		If intPosition > 0 Then
			GetID = Right(strValue, Len(strValue) - intPosition)
		Else
			GetID = strValue
		End If
		
	End Function
	''' <summary>
	''' Only checks for a hyphen anywhere in the text, so a hyphenated ID with no prefix code also
	''' counts as coded.
	''' </summary>
	Public Function IsPrefixCoded(ByVal strPrefixCodeID As String) As Boolean
		
		Dim intPosition As Integer
		
		intPosition = InStr(strPrefixCodeID, "-")
		
		If intPosition > 0 Then
			IsPrefixCoded = True
		Else
			IsPrefixCoded = False
		End If
		
	End Function
	''' <summary>
	''' Deletes the attachments whose fixed-field value, the one GetCaseBodyOptimizedForSharePoint
	''' matches against "cid:", is empty, and keeps those referenced in the body. If the item is
	''' Nothing or its Attachments cannot be read, the method returns without changes.
	''' </summary>
	Public Sub RemoveAllAttachmentsFromOutlookItem(ByRef ouiSource As Object)
		
		Dim objAttachment As Object
		Dim collAttachments As Object
		
		Dim ContentId As String
		Dim intIndex As Integer
		
		On Error GoTo ErrorHandler
		
		If ouiSource Is Nothing Then
			Exit Sub
		End If
		
		On Error Resume Next
		collAttachments = ouiSource.Attachments
		
		If Err.Number <> 0 Then
			Err.Clear()
			Exit Sub
		End If
		
		On Error GoTo ErrorHandler
		
		If collAttachments.Count > 0 Then
			' A deleted attachment moves the later ones down, so the collection is walked from its end.
			For intIndex = collAttachments.Count To 1 Step -1
				objAttachment = collAttachments.Item(intIndex)
				
				ContentId = ""
				
				ContentId = Trim(objAttachment.Fields(923926558))
				
				If ContentId = "" Then
					objAttachment.Delete()
				End If
				
			Next intIndex
		End If
		
		objAttachment = Nothing
		collAttachments = Nothing
		
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "RemoveAllAttachmentsFromOutlookItem")
		
	End Sub
	
	''' <summary>
	''' Re-points an already published item at the selected list. The old URL is rebuilt from the
	''' stored ticket fields and compared with the new one; if they match, nothing changes and True
	''' is returned. Otherwise the embedded link is replaced, and the ticket fields are rewritten
	''' when a site URL is selected. Mail items also get a "Published Time: " flag, and the item is
	''' saved, with a failed save returning False.
	''' </summary>
	Public Function UpdateResponseFlagToOutlookItem(ByRef objCaseItem As Object, ByVal strID As String) As Boolean
		
		On Error GoTo ErrorHandler
		
		Dim strFlagText As String
		Dim strStart As String
		
		Dim strOriginalSiteURL As String
		Dim strOriginalListName As String
		Dim strOriginalID As String
		
		Dim strOriginalPublishedEmbededURL As String
		Dim strNewPublishedEmbededURL As String
		
		UpdateResponseFlagToOutlookItem = True
		
		strStart = "Published Time: "
		strFlagText = strStart & Format(Now, objClientSettings.strDateTimeFormat)
		
		strNewPublishedEmbededURL = GetTicketURLToEmbedToMail(strID, objSelectedConfigureList.ListSiteURL, objSelectedConfigureList.ListName)
		
		strOriginalSiteURL = GetFieldValueFromItem(objCaseItem, "TicketSite", VariantType.String)
		strOriginalListName = GetFieldValueFromItem(objCaseItem, "TicketList", VariantType.String)
		
		strOriginalID = GetFieldValueFromItem(objCaseItem, "TicketID", VariantType.String)
		strOriginalPublishedEmbededURL = GetTicketURLToEmbedToMail(strOriginalID, strOriginalSiteURL, strOriginalListName)
		
		If strOriginalPublishedEmbededURL <> strNewPublishedEmbededURL Then
			
			' An empty display label is passed, so in an HTML body only the URL is swapped and the
			' old ticket-number label stays.
			Call GetCaseOutlookEmbedURL(strID, objCaseItem, strOriginalPublishedEmbededURL, "", False)
			
			If objSelectedConfigureList.ListSiteURL <> "" Then
				Call subSetUserDefinedFieldValue(objCaseItem, "TicketSite", objSelectedConfigureList.ListSiteURL, VariantType.String, True, True)
				Call subSetUserDefinedFieldValue(objCaseItem, "TicketList", objSelectedConfigureList.ListName, VariantType.String, True, True)
				Call subSetUserDefinedFieldValue(objCaseItem, "TicketID", strID, VariantType.String, True, True)
			End If
			
			If TypeOf objCaseItem Is Outlook.MailItem Then
				objCaseItem.FlagRequest = strFlagText
				objCaseItem.FlagStatus = Outlook.OlFlagStatus.olFlagComplete
			End If
			
			On Error Resume Next
			
			objCaseItem.Save()
			
			If Err.Number <> 0 Then
				UpdateResponseFlagToOutlookItem = False
			End If
			
			Err.Clear()
			
		End If
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "UpdateResponseFlagToOutlookItem")
		UpdateResponseFlagToOutlookItem = False
		
	End Function
	
	''' <summary>
	''' Builds the list form URL for a ticket: the display form when intOpenTicketInMode is 0, the
	''' edit form otherwise. Only spaces are escaped, as %20; for example list "Help Desk" and ID 7
	''' give "&lt;site&gt;/Lists/Help%20Desk/DispForm.aspx?ID=7". UpdateResponseFlagToOutlookItem
	''' builds both its stored and new URLs here, so they are compared in the same mode.
	''' </summary>
	Public Function GetTicketURLToEmbedToMail(ByVal TicketID As String, ByVal strSiteUrL As String, ByVal strListName As String) As String
		
		On Error GoTo ErrorHandler
		
		Dim strOut As String
		Dim strInput As String
		
		If objClientSettings.intOpenTicketInMode = 0 Then
			strInput = fncClearEndSlash(strSiteUrL) & "/Lists/" & strListName & "/DispForm.aspx?ID=" & TicketID
		Else
			strInput = fncClearEndSlash(strSiteUrL) & "/Lists/" & strListName & "/EditForm.aspx?ID=" & TicketID
		End If
		
		strOut = Replace(strInput, " ", "%20")
		
		GetTicketURLToEmbedToMail = strOut
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailManager.GetTicketURLToEmbedToMail")
	End Function
	
	''' <summary>
	''' Puts the link for CaseID in the selected list into the item body. Nothing happens when the
	''' selected site or list is empty, and the body is touched only when
	''' intEmbedSharePointURLToOutlook is set. When blnOpenInBrowser is True, the URL is also passed
	''' to Process.Start, and any failure there is ignored.
	''' </summary>
	Public Sub GetCaseOutlookEmbedURL(ByVal CaseID As String, ByRef objOutlookItem As Object, Optional ByVal strExistingItemSiteURL As String = "", Optional ByVal strExistingPublishedIDDislay As String = "", Optional ByVal blnOpenInBrowser As Boolean = False)
		
		On Error GoTo ErrorHandler
		
		Dim strPublishedURL As String
		Dim strHTMLBody As String
		Dim blnReplaceError As Boolean
		Dim strEmbeddedFormat As String
		
		Dim strSiteURL As String
		Dim strListName As String
		Dim strMessageClass As String
		
		blnReplaceError = False
		
		strSiteURL = objSelectedConfigureList.ListSiteURL
		strListName = objSelectedConfigureList.ListName
		
		strPublishedURL = GetTicketURLToEmbedToMail(CaseID, strSiteURL, strListName)
		
		If strSiteURL <> "" And strListName <> "" Then
			
			If blnOpenInBrowser Then
				On Error Resume Next
				Call Process.Start(strPublishedURL)
				Err.Clear()
			End If
			
			On Error GoTo ErrorHandler
			
			If objClientSettings.intEmbedSharePointURLToOutlook Then
				
				strMessageClass = UCase(objOutlookItem.MessageClass)
				
				' Mail and post classes are edited as HTML. If an old URL is given and found in
				' the body, it is replaced in place along with its display label; otherwise the
				' HTML banner is prepended.
				If InStr(strMessageClass, "IPM.NOTE") > 0 Or InStr(strMessageClass, "IPM.POST") > 0 Then
					
					strHTMLBody = GetSafeBodyFromOutlookItem(objOutlookItem, False)
					
					If strExistingItemSiteURL <> "" Then
						If InStr(strHTMLBody, strExistingItemSiteURL) > 0 Then
							strHTMLBody = Replace(strHTMLBody, strExistingItemSiteURL, strPublishedURL)
							If strExistingPublishedIDDislay <> "" Then
								strHTMLBody = Replace(strHTMLBody, strExistingPublishedIDDislay, GetEmbeddedURL_ID(CaseID))
							End If
							objOutlookItem.htmlbody = strHTMLBody
						Else
							blnReplaceError = True
						End If
					Else
						blnReplaceError = True
					End If
					
					If blnReplaceError Then
						
						strEmbeddedFormat = GetEmbeddedURLFormatValue(strPublishedURL, CaseID, True)
						
						' The banner is empty only when GetEmbeddedURLFormatValue ended in its
						' error handler; in that case the body is left untouched.
						If strEmbeddedFormat = "" Then
							Exit Sub
						End If
						
						With objOutlookItem
							If strExistingItemSiteURL <> "" Then
								' Copies followed by two line breaks are removed before those
								' followed by one and before bare copies, so the blank lines after
								' an old link are removed with it.
								strHTMLBody = Replace(strHTMLBody, strExistingItemSiteURL & vbCrLf & vbCrLf, "")
								strHTMLBody = Replace(strHTMLBody, strExistingItemSiteURL & vbCrLf, "")
								strHTMLBody = Replace(strHTMLBody, strExistingItemSiteURL, "")
							End If
							.HTMLBody = strEmbeddedFormat & vbCrLf & strHTMLBody
						End With
					End If
					
				Else
					
					' All other classes are edited as plain text: old URL lines are removed, and
					' the plain "SharePoint Ticket: " line is placed first with a blank line after
					' it.
					strHTMLBody = GetSafeBodyFromOutlookItem(objOutlookItem, True)
					
					If strExistingItemSiteURL <> "" Then
						strHTMLBody = Replace(strHTMLBody, strExistingItemSiteURL & vbCrLf & vbCrLf, "")
						strHTMLBody = Replace(strHTMLBody, strExistingItemSiteURL & vbCrLf, "")
						strHTMLBody = Replace(strHTMLBody, strExistingItemSiteURL, "")
					End If
					
					strEmbeddedFormat = GetEmbeddedURLFormatValue(strPublishedURL, CaseID, False)
					
					With objOutlookItem
						.Body = strEmbeddedFormat & vbCrLf & vbCrLf & strHTMLBody
					End With
					
				End If
				
			End If
			
		End If
		
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailManager.GetCaseOutlookEmbedURL")
		
	End Sub
	''' <summary>
	''' Removes the ticket link from an item using its stored TicketSite, TicketList and TicketID
	''' fields, and does nothing unless all three are set. It rebuilds the banner and URL and
	''' deletes them by exact text, so only text matching what the current settings produce is
	''' removed. The ticket fields themselves are kept.
	''' </summary>
	Public Sub EmptySharePointURLFromOutlookItem(ByRef objOutlookItem As Object)
		
		On Error GoTo ErrorHandler
		
		Dim strOriginalSiteURL As String
		Dim strListName As String
		Dim strMessageClass As String
		
		Dim strHTMLBody As String
		Dim strID As String
		Dim strPublishedURL As String
		Dim strEmbeddedFormat As String
		
		strOriginalSiteURL = GetFieldValueFromItem(objOutlookItem, "TicketSite", VariantType.String)
		strListName = GetFieldValueFromItem(objOutlookItem, "TicketList", VariantType.String)
		strID = GetFieldValueFromItem(objOutlookItem, "TicketID", VariantType.String)
		
		strPublishedURL = GetTicketURLToEmbedToMail(strID, strOriginalSiteURL, strListName)
		
		If strOriginalSiteURL <> "" And strListName <> "" And strID <> "" Then
			
			strMessageClass = UCase(objOutlookItem.MessageClass)
			
			If InStr(strMessageClass, "IPM.NOTE") > 0 Or InStr(strMessageClass, "IPM.POST") > 0 Then
				
				strEmbeddedFormat = GetEmbeddedURLFormatValue(strPublishedURL, strID, True)
				
				strHTMLBody = GetSafeBodyFromOutlookItem(objOutlookItem, False)
				
				strHTMLBody = Replace(strHTMLBody, strEmbeddedFormat, "")
				
				strHTMLBody = Replace(strHTMLBody, strPublishedURL, "")
				
				objOutlookItem.htmlbody = strHTMLBody
				
			Else
				
				strEmbeddedFormat = GetEmbeddedURLFormatValue(strPublishedURL, strID, False)
				
				strHTMLBody = GetSafeBodyFromOutlookItem(objOutlookItem, True)
				
				strHTMLBody = Replace(strHTMLBody, strEmbeddedFormat, "")
				
				' Uses the same longest-first order as GetCaseOutlookEmbedURL, so blank lines
				' after the plain URL are removed with it.
				strHTMLBody = Replace(strHTMLBody, strPublishedURL & vbCrLf & vbCrLf, "")
				strHTMLBody = Replace(strHTMLBody, strPublishedURL & vbCrLf, "")
				strHTMLBody = Replace(strHTMLBody, strPublishedURL, "")
				
				objOutlookItem.Body = strHTMLBody
				
			End If
			
		End If
		
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailManager.EmptySharePointURLFromOutlookItem")
	End Sub
	''' <summary>
	''' The HTML form is a right-aligned, one-cell table holding a bold, small Tahoma link labelled
	''' "SharePoint Ticket: #&lt;id&gt;". The plain form is "SharePoint Ticket: " followed by the
	''' URL, without the ID. EmptySharePointURLFromOutlookItem rebuilds this exact text to remove
	''' it.
	''' </summary>
	Public Function GetEmbeddedURLFormatValue(ByVal strPublishedURL As String, ByVal strID As String, ByVal blnHTML As Boolean) As String
		On Error GoTo ErrorHandler
		Dim strTemp As String
		If blnHTML Then
			strTemp = "&nbsp;&nbsp;&nbsp;<a href=""" & strPublishedURL & """><b><font size=""1"" face=""Tahoma"">SharePoint Ticket: #" & strID & "</font></b></a>"
			GetEmbeddedURLFormatValue = "<div align=""right""><table border=""0"" width=""100%"" cellspacing=""1"" cellpadding=""0""><tr><td align=""right"">" & strTemp & "</td></tr></table></div>"
		Else
			GetEmbeddedURLFormatValue = "SharePoint Ticket: " & strPublishedURL
		End If
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.GetEmbeddedURLFormatValue")
	End Function
	''' <summary>
	''' Returns a bare bold link with the same label as the HTML banner, without the table or font
	''' settings.
	''' </summary>
	Public Function GetTicketURLForNotificationEmail(ByVal strPublishedURL As String, ByVal strID As String) As String
		On Error GoTo ErrorHandler
		GetTicketURLForNotificationEmail = "<a href=""" & strPublishedURL & """><b>SharePoint Ticket: #" & strID & "</b></a>"
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.GetTicketURLForNotificationEmail")
	End Function
	
	''' <summary>
	''' Rebuilds the published URL from the item's ticket fields. An item without a TicketID gives
	''' "", even when site and list are set.
	''' </summary>
	Public Function GetPublishedURLFromOutlookItem(ByVal ObjItem As Object) As String
		
		On Error GoTo ErrorHandler
		
		Dim strText As String
		Dim strSiteURL As String
		Dim strListName As String
		
		Dim strID As String
		strText = ""
		
		strID = GetFieldValueFromItem(ObjItem, "TicketID", VariantType.String)
		strSiteURL = GetFieldValueFromItem(ObjItem, "TicketSite", VariantType.String)
		strListName = GetFieldValueFromItem(ObjItem, "TicketList", VariantType.String)
		
		If strID <> "" Then
			
			strText = GetTicketURLToEmbedToMail(strID, strSiteURL, strListName)
			
		End If
		
		GetPublishedURLFromOutlookItem = strText
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.GetConfiguredKeyFromPublishedItem")
	End Function
	''' <summary>
	''' This is the label GetCaseOutlookEmbedURL swaps when a ticket ID changes; an empty ID gives
	''' "".
	''' </summary>
	Public Function GetEmbeddedURL_ID(ByVal strID As String) As String
		
		On Error GoTo ErrorHandler
		
		Dim strTemp As String
		
		strTemp = ""
		
		If strID <> "" Then
			strTemp = "SharePoint Ticket: #" & strID
		End If
		
		GetEmbeddedURL_ID = strTemp
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.GetEmbeddedURL_ID")
	End Function
	
	''' <summary>
	''' Null-safe conversion chosen by intDataType. DBNull becomes "" for string kinds, 0 for
	''' numeric kinds, and the default Date (midnight, 1 January 0001) for dates. Non-numeric values
	''' also become 0, and non-dates become the default Date. Numeric values are returned as passed,
	''' not converted, and types outside these cases return Nothing.
	''' </summary>
	Function fncNZ(ByVal varValue As Object, Optional ByVal intDataType As VariantType = VariantType.Char) As Object
		
		Dim dtmDate As Date
		
		On Error GoTo ErrorHandler
		
		Select Case intDataType
			Case VariantType.Char, VariantType.String
				
				If IsDBNull(varValue) Then
					fncNZ = ""
				Else
					fncNZ = CStr(varValue)
				End If
				
			Case VariantType.Byte, VariantType.Currency, VariantType.Decimal, VariantType.Double, VariantType.Integer, VariantType.Single, VariantType.Long, VariantType.Short
				
				If IsDBNull(varValue) Then
					fncNZ = 0
				Else
					If Not IsNumeric(varValue) Then varValue = 0
					fncNZ = varValue
				End If
				
			Case VariantType.Date
				If IsDBNull(varValue) Then
					fncNZ = dtmDate
				Else
					If IsDate(varValue) Then
						fncNZ = CDate(varValue)
					Else
						fncNZ = dtmDate
					End If
				End If
		End Select
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DB.NullSafeValue")
		
	End Function
	
	''' <summary>
	''' Replaces ":", ";" and "," with word tokens; for example "a:b;c" becomes
	''' "a_COLON_b_SCOLON_c". DecodeValue reverses this, so input that already contains such a token
	''' decodes to the punctuation.
	''' </summary>
	Public Function EncodeValue(ByVal strValue As Object) As String
		
		On Error GoTo ErrorHandler
		
		Dim strEncoded As String
		
		strEncoded = strValue
		
		strEncoded = Replace(strEncoded, ":", "_COLON_")
		strEncoded = Replace(strEncoded, ";", "_SCOLON_")
		strEncoded = Replace(strEncoded, ",", "_COMMA_")
		
		EncodeValue = strEncoded
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.EncodeValue")
	End Function
	
	Public Function DecodeValue(ByVal strValue As Object) As String
		
		On Error GoTo ErrorHandler
		
		Dim strDecoded As String
		
		strDecoded = strValue
		
		strDecoded = Replace(strDecoded, "_COLON_", ":")
		strDecoded = Replace(strDecoded, "_SCOLON_", ";")
		strDecoded = Replace(strDecoded, "_COMMA_", ",")
		
		DecodeValue = strDecoded
		
		Exit Function
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.DecodeValue")
	End Function
	
	''' <summary>
	''' Moves the item according to intMoveProcessedEmailsTo. Mode 1 moves it into a "Tickets"
	''' subfolder of its current folder. Mode 2 moves it to the folder at
	''' strMoveProcessedEmailsToFolder, resolved by funcFolderFromPath. Any other value leaves the
	''' item where it is. In mode 2, an empty path, an unresolved folder or a failed move is
	''' ignored.
	''' </summary>
	Private Sub MoveProcessedItemToFolder(ByRef ouiItem As Object)
		
		On Error GoTo ErrorHandler
		
		Dim oufNewFolder As Outlook.MAPIFolder
		Dim strTargetFolder As String
		
		If objClientSettings.intMoveProcessedEmailsTo = 1 Then
			
			MoveProcessedItemToSubfolder(ouiItem.Parent, ouiItem)
			
		ElseIf objClientSettings.intMoveProcessedEmailsTo = 2 Then
			
			strTargetFolder = objClientSettings.strMoveProcessedEmailsToFolder
			
			If strTargetFolder <> "" Then
				oufNewFolder = funcFolderFromPath(strTargetFolder, True)
				If Not oufNewFolder Is Nothing Then
					On Error Resume Next
					ouiItem.Move(oufNewFolder)
					Err.Clear()
				End If
			End If
			
		End If
		
ExitProc: 
		oufNewFolder = Nothing
		
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MoveProcessedItemToFolder")
		Resume ExitProc
		
	End Sub
	
	''' <summary>
	''' An item already in a folder named "Tickets" (in any case) stays put, so repeated processing
	''' does not nest folders. Otherwise the first subfolder with that name is used, or one is
	''' created, and the item is moved there.
	''' </summary>
	Private Sub MoveProcessedItemToSubfolder(ByRef oufFolder As Outlook.MAPIFolder, ByRef ouiItem As Object)
		
		On Error GoTo ErrorHandler
		
		Dim oufNewFolder As Outlook.MAPIFolder
		Dim oufSubFolder As Outlook.MAPIFolder
		oufNewFolder = Nothing
		
		If UCase(oufFolder.Name) <> UCase(TIT_TICKET_FOLDER) Then
			For	Each oufSubFolder In oufFolder.Folders
				If UCase(oufSubFolder.Name) = UCase(TIT_TICKET_FOLDER) Then
					oufNewFolder = oufSubFolder
					Exit For
				End If
			Next oufSubFolder
			If oufNewFolder Is Nothing Then
				oufNewFolder = oufFolder.Folders.Add(TIT_TICKET_FOLDER)
			End If
			
			If Not oufNewFolder Is Nothing Then
				ouiItem.Move(oufNewFolder)
			End If
			
		End If
		
		oufNewFolder = Nothing
		
		Exit Sub
ErrorHandler: 
		subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MoveProcessedItemToSubfolder")
		
	End Sub
End Module
