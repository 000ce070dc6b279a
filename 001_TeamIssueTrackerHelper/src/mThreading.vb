Imports Microsoft.Office.Interop


''' <summary>
''' Everything from here runs in one shared module. Each procedure routes unexpected errors to
''' subGlobalErrorHandler and then returns, so a failing function hands back its type's default
''' value (Nothing for strings, False for Booleans) instead of raising.
''' </summary>
Public Module mThreading

#Region " Extract Attachments "
    ''' <summary>
    ''' Chooses the heading wording in GetEmailThreadHeader and which date the thread entry shows.
    ''' Automated_Message also skips collecting Outlook attachments and skips the response flag and
    ''' notifications in SaveIssueBodyToSharePoint.
    ''' </summary>
    Public Enum EmailThreadEntries
        Reply_Received
        Reply_Sent
        Original_Message
        Automated_Message
    End Enum
    ''' <summary>
    ''' Fills the caller's dictionary with the mail item's attachments. The item is wrapped by
    ''' mRedemption.GetSafeObject, and the wrapped item and the dictionary are handed to
    ''' mSharePoint.CopyAttachmentsToTicket.
    ''' </summary>
    Public Sub ExtractAttachmentFilesFromOutlookItemToDictionary( _
    ByVal objMailItem As Object, _
    ByVal strID As String, _
    ByRef dicAttachments As Dictionary(Of String, cNameValuePair))

        On Error GoTo ErrorHandler


        Dim objSafeItem As Object

        objSafeItem = mRedemption.GetSafeObject(objMailItem)

        ' When no wrapped object comes back, the dictionary is left exactly as it was passed in.
        If Not objSafeItem Is Nothing Then

            mSharePoint.CopyAttachmentsToTicket(objSafeItem, dicAttachments)

        End If

        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Threading.ExtractAttachmentFilesFromOutlookItemToDictionary")
    End Sub
    Public Function GetHTMLListOfAttachments( _
    ByVal strID As String, _
    ByVal dicAttachments As Dictionary(Of String, cNameValuePair)) As String

        On Error GoTo ErrorHandler

        Dim objCNVP As cNameValuePair
        Dim strFilename As String
        Dim strAttachmentHTTPURL As String

        Dim strHTMLAttachmentsList As String = ""

        If Not dicAttachments Is Nothing Then
            If dicAttachments.Count > 0 Then

                For Each objCNVP In dicAttachments.Values
                    ' Entries whose name contains "image0" get no link. With a.txt and
                    ' image001.png in the dictionary, only a.txt is listed.
                    If InStr(objCNVP.FieldName, "image0") = 0 Then
                        strAttachmentHTTPURL = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/" & strID & "/" & objCNVP.FieldName
                        ' The encoding keeps quotes and ampersands from breaking out of the
                        ' single-quoted href attribute.
                        strAttachmentHTTPURL = System.Net.WebUtility.HtmlEncode(strAttachmentHTTPURL)
                        strFilename = System.Net.WebUtility.HtmlEncode(objCNVP.FieldName)
                        ' The first link gets no separator and each later one is prefixed with ",
                        ' ", so three files give "a, b, c".
                        If strHTMLAttachmentsList = "" Then
                            strHTMLAttachmentsList = "<a href='" & strAttachmentHTTPURL & "'>" & strFilename & "</a>"
                        Else
                            strHTMLAttachmentsList = strHTMLAttachmentsList & ", <a href='" & strAttachmentHTTPURL & "'>" & strFilename & "</a>"
                        End If
                    End If
                Next
            End If
        End If

        Return strHTMLAttachmentsList

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Threading.GetHTMLListOfAttachments")

    End Function

    ''' <summary>
    ''' Converts a rich-text mail to HTML by saving it to a temporary folder and reading the file
    ''' back. Each saved image's relative reference is then pointed at the SharePoint attachment URL
    ''' it will have, and each image file is recorded in the dictionary for upload. It returns ""
    ''' when the save produced no file, which the caller treats as a cue to fall back to plain text.
    ''' </summary>
    Public Function GetHTMLBodyFromRTFMail( _
    ByVal objMailItem As Object, _
    ByVal strID As String, _
    ByRef dicAttachments As Dictionary(Of String, cNameValuePair)) As String

        Dim strHTMLBody As String = ""
        Dim strFilename As String
        Dim strPicFilename As String
        Dim objCNVP As cNameValuePair
        Dim objFile As System.IO.FileInfo
        Dim objDir As System.IO.DirectoryInfo

        Dim strAttachmentHTTPURL As String = ""
        Dim strTempFolder As String
        Dim strHTMLFolder As String
        Dim strImageFolder As String
        Dim strHTMLFullPath As String

        On Error GoTo ErrorHandler

        ' A random folder name under the user's temp directory keeps separate conversions from
        ' writing over each other's files.
        strTempFolder = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.Temp) & "\TPOS_" & GetRandom(999999, 111111)
        strFilename = GetRandom(10000, 99999)
        ' The image folder checked later is derived from this same random number, so both names
        ' must come from strFilename.
        strHTMLFullPath = fncClearEndSlash(strTempFolder) & "\" & strFilename & ".htm"


        ' Failures to create the folder or save are swallowed here. The FileExists check below is
        ' what decides whether a converted body is used.
        On Error Resume Next
        My.Computer.FileSystem.CreateDirectory(strTempFolder)
        objMailItem.SaveAs(strHTMLFullPath, Outlook.OlSaveAsType.olHTML)
        Err.Clear()

        If My.Computer.FileSystem.FileExists(strHTMLFullPath) Then
            strHTMLBody = My.Computer.FileSystem.ReadAllText(strHTMLFullPath)
            ' The code looks for the saved images in a sibling folder named after the .htm file
            ' with a _files suffix.
            strImageFolder = fncClearEndSlash(strTempFolder) & "\" & strFilename & "_files"

            If My.Computer.FileSystem.DirectoryExists(strImageFolder) Then
                objDir = My.Computer.FileSystem.GetDirectoryInfo(strImageFolder)
                If Not objDir Is Nothing Then

                    For Each objFile In objDir.GetFiles
                        ' Only files with a .bmp, .png, .gif, .jpg or .jpeg ending are rewritten
                        ' and collected. Other files in the folder are ignored.
                        If IsValidImage(objFile.FullName) Then
                            ' The reference as it appears in the saved HTML, with a forward slash
                            ' between folder and file, for example 12345_files/image001.png.
                            ' Replace matches it case-sensitively.
                            strPicFilename = objDir.Name & "/" & objFile.Name
                            strAttachmentHTTPURL = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/" & strID & "/" & objFile.Name
                            strHTMLBody = Replace(strHTMLBody, strPicFilename, strAttachmentHTTPURL)

                            objCNVP = New cNameValuePair

                            With objCNVP
                                .FieldName = objFile.Name
                                ' FieldValue keeps the full local path, which
                                ' RemoveRedundantAttachmentsInSharePointIssueItem later uses to
                                ' delete the temp copy.
                                .FieldValue = objFile.FullName
                            End With

                            ' If the same file name is met again, the first entry wins.
                            If dicAttachments.ContainsKey(objFile.Name) = False Then
                                dicAttachments.Add(objFile.Name, objCNVP)
                            End If
                        End If
                    Next

                End If
                objDir = Nothing
            End If
        End If

        Return strHTMLBody

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "CaseHelper.GetHTMLBodyFromRTFMail")

    End Function

    ''' <summary>
    ''' Compares the SharePoint item's existing attachments with the pending dictionary. For each
    ''' name already on the item, the local file is deleted and the entry dropped, so it is neither
    ''' uploaded again nor listed as new.
    ''' </summary>
    Public Sub RemoveRedundantAttachmentsInSharePointIssueItem( _
    ByVal strID As String, _
    ByRef dictAttachments As Dictionary(Of String, cNameValuePair))

        On Error GoTo ErrorHandler

        Dim strSPAttachment As String
        Dim strListName As String = objSelectedConfigureList.ListName
        Dim objSPAttachments As Xml.XmlNode
        Dim objSPAttachment As Xml.XmlNode
        Dim objCNVP As cNameValuePair

        ' Each child node's inner text is an attachment location. Only the lowercased file name
        ' part of it is compared with the dictionary keys.
        objSPAttachments = objSharePoint.objSOAPLists.GetAttachmentCollection(strListName, strID)

        If objSPAttachments.HasChildNodes Then

            For Each objSPAttachment In objSPAttachments.ChildNodes
                strSPAttachment = LCase(fncGetFileName(objSPAttachment.InnerText))

                If dictAttachments.ContainsKey(strSPAttachment) Then

                    ' This Resume Next stays in force for the rest of the procedure, so errors in
                    ' later iterations are skipped instead of reaching the handler.
                    On Error Resume Next

                    objCNVP = dictAttachments.Item(strSPAttachment)
                    Err.Clear()

                    If Not objCNVP Is Nothing Then
                        On Error Resume Next
                        My.Computer.FileSystem.DeleteFile(objCNVP.FieldValue)
                        Err.Clear()
                    End If

                    ' Removal must happen before GetHTMLListOfAttachments runs, otherwise the file
                    ' would appear again under New Attachments.
                    dictAttachments.Remove(strSPAttachment)

                End If
            Next
        End If

        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "CaseHelper.RemoveRedundantAttachmentsInSharePointIssueItem")

    End Sub
#End Region
#Region " Thread to sharepoint "
    ''' <summary>
    ''' Adds one mail to a SharePoint issue's thread, newest on top. It reads the stored issue body,
    ''' extracts only the new part of the mail (without quoted history), and prefixes it with a
    ''' coloured header. For non-automated entries it also collects attachments not yet on the item
    ''' and links them. Everything is then saved through SaveIssueBodyToSharePoint.
    ''' </summary>
    Public Sub ProcessEmailThreadInCaseItem(ByVal strCaseID As String, _
    ByVal ouiMail As Object, _
    ByVal Entry As EmailThreadEntries, _
    Optional ByVal strSnippetMessage As String = "", _
    Optional ByVal blnOpenInBrowser As Boolean = False, _
    Optional ByVal blnMarkResolved As Boolean = False)

        On Error GoTo ErrorHandler

        Dim strSender As String
        Dim strRecipient As String
        Dim strCaseBody As String
        Dim strThreadHeader As String
        Dim strNewBodyToAdd As String
        Dim strNewBody As String
        Dim strMailBody As String
        Dim dateOfReceipt As Date
        Dim strAttachmentHTML As String
        Dim dicAttachments As New Dictionary(Of String, cNameValuePair)
        Dim strMailClass As String


        'Get the Body of the case
        On Error Resume Next
        ' If reading fails, strCaseBody stays Nothing. VB treats Nothing as "" in the comparison
        ' below, so processing then continues against an empty case body.
        strCaseBody = GetIssueBodyFromSharepointItem(strCaseID)
        Err.Clear()

        On Error GoTo ErrorHandler

        ' "NIL" is the value that stops all processing for this issue.
        If strCaseBody <> "NIL" Then

            ' The message class is upper-cased and matched as a substring, so derived classes such
            ' as IPM.Note.SMIME also count as mail.
            strMailClass = UCase(ouiMail.MessageClass)

            If InStr(strMailClass, "IPM.NOTE") > 0 Or _
            InStr(strMailClass, "IPM.POST") > 0 Then


                ' On Outlook versions reported above 11, HTML and rich-text mails keep their
                ' formatting. Any other format, older version or other message class takes the
                ' plain-text path below.
                If OutlookVersion() > 11 Then

                    If ouiMail.BodyFormat = Outlook.OlBodyFormat.olFormatHTML Then
                        strMailBody = GetSafeBodyFromOutlookItemForSharePointUpdate(ouiMail, strCaseID)
                        strNewBodyToAdd = ExtractDataFromHTML(strMailBody)

                    ElseIf ouiMail.BodyFormat = Outlook.OlBodyFormat.olFormatRichText Then
                        strMailBody = GetHTMLBodyFromRTFMail(ouiMail, strCaseID, dicAttachments)
                        If strMailBody <> "" Then
                            strNewBodyToAdd = ExtractDataFromHTML(strMailBody)
                        Else
                            ' An empty result from the rich-text conversion falls back to the
                            ' plain-text body.
                            GoTo get_text_from_outlook_item
                        End If
                    Else
                        GoTo get_text_from_outlook_item
                    End If

                Else
get_text_from_outlook_item:
                    strMailBody = GetSafeBodyFromOutlookItem(ouiMail, True)
                    ' Plain text is cut at the first "From:", and its line breaks become <BR> so
                    ' it renders inside the HTML issue body.
                    strNewBodyToAdd = ExtractDataFromText(strMailBody)
                    strNewBodyToAdd = Replace(strNewBodyToAdd, vbCrLf, "<BR>")

                End If
            Else
                GoTo get_text_from_outlook_item
            End If


            ' When nothing new was extracted, nothing is saved at all, including for automated
            ' entries.
            If strNewBodyToAdd <> "" Then

                strSender = GetSenderNameFromMailItem(ouiMail, False)
                strRecipient = GetSenderNameFromMailItem(ouiMail, True)

                ' Only received replies read their date with errors ignored. For Sent and
                ' Automated entries a failing SentOn goes to the handler. Original_Message leaves
                ' the Date at its default value.
                If Entry = EmailThreadEntries.Reply_Received Then
                    On Error Resume Next

                    dateOfReceipt = GetValidReceivedDate(ouiMail)
                ElseIf Entry = EmailThreadEntries.Reply_Sent Or _
                Entry = EmailThreadEntries.Automated_Message Then
                    dateOfReceipt = ouiMail.SentOn
                End If
                Err.Clear()

                On Error GoTo ErrorHandler

                strThreadHeader = GetEmailThreadHeader(strSender, strRecipient, dateOfReceipt, Entry, strSnippetMessage, CStr(ouiMail.EntryID))

                If Entry <> EmailThreadEntries.Automated_Message Then

                    ' The header is placed inside the new fragment, just after its <BODY...> tag
                    ' if it has one, otherwise in front of it.
                    strNewBodyToAdd = InsertNewReplyBodyToCaseBody(strThreadHeader, strNewBodyToAdd)

                    'This can save a lot of time instead of waiting for the incoming email to hit the 
                    'server. Lets search for the attachments that we know are on the email.
                    ExtractAttachmentFilesFromOutlookItemToDictionary(ouiMail, strCaseID, dicAttachments)


                    ' Must run after the attachments are collected and before the link list is
                    ' built, so files already stored on the item are dropped from both upload and
                    ' listing.
                    RemoveRedundantAttachmentsInSharePointIssueItem(strCaseID, dicAttachments)


                    strAttachmentHTML = GetHTMLListOfAttachments(strCaseID, dicAttachments)
                    If strAttachmentHTML <> "" Then
                        strNewBodyToAdd = strNewBodyToAdd & "<br>" & vbCrLf & NewAttachmentsHTML(strAttachmentHTML)
                    End If

                    On Error Resume Next
                    ' New text first, then the existing body, which keeps the thread in
                    ' newest-first order.
                    strNewBody = strNewBodyToAdd & vbCrLf & "<BR>" & vbCrLf & strCaseBody
                    Err.Clear()

                Else
                    On Error Resume Next
                    'This is for Certain Automatic emails where we dont want to send attachments
                    strNewBody = InsertNewReplyBodyToCaseBody(strThreadHeader, strCaseBody)
                    Err.Clear()
                End If

                SaveIssueBodyToSharePoint(strCaseID, ouiMail, strNewBody, dicAttachments, blnOpenInBrowser, blnMarkResolved, Entry)

            End If
        End If
        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Threading.ProcessEmailThreadInCaseItem")
    End Sub
    ''' <summary>
    ''' Writes the new body, and optionally the resolved flag and date, to the SharePoint item. On
    ''' success it marks the Outlook item and sends notifications for non-automated entries. An
    ''' empty URL from UpdateCaseBodyInSharePoint counts as failure, so nothing after the update
    ''' runs.
    ''' </summary>
    Public Sub SaveIssueBodyToSharePoint(ByVal strID As String, _
    ByRef ouiMail As Object, _
    ByVal strNewBodyToAdd As String, _
    ByRef dicAttachments As Dictionary(Of String, cNameValuePair), _
    Optional ByVal blnOpenInBrowser As Boolean = False, _
    Optional ByVal blnMarkResolved As Boolean = False, _
    Optional ByVal Entry As EmailThreadEntries = EmailThreadEntries.Reply_Received)


        Dim objHTMLBodyCNVP As New cNameValuePair
        Dim objResolvedCNVP As cNameValuePair = Nothing
        Dim objResolvedDateCNVP As cNameValuePair = Nothing
        Dim strSharePointEntryURL As String
        Dim lngNotificationCaseNumber As Long

        On Error GoTo ErrorHandler

        ' The body pair is always passed along. Its fields are only filled when an HTMLBody
        ' mapping exists.
        If objSelectedConfigureList.Mappings.dicList.ContainsKey("HTMLBody") Then
            With objHTMLBodyCNVP
                .FieldName = GetSharePointFieldName("HTMLBody")
                .FieldValue = strNewBodyToAdd
            End With
        End If

        If blnMarkResolved = True Then
            If objSelectedConfigureList.Mappings.dicList.ContainsKey("Resolved") Then
                objResolvedCNVP = New cNameValuePair
                With objResolvedCNVP
                    .FieldName = GetSharePointFieldName("Resolved")
                    ' CInt(True) is -1 in VB, so -1 is the value written to the Resolved field.
                    .FieldValue = CInt(True)
                End With
            End If
            If objSelectedConfigureList.Mappings.dicList.ContainsKey("ResolvedDate") Then
                objResolvedDateCNVP = New cNameValuePair
                With objResolvedDateCNVP
                    .FieldName = GetSharePointFieldName("ResolvedDate")
                    ' The resolved date is taken from the local clock at the time of saving.
                    .FieldValue = GetSharePointDate(Now)
                End With
            End If
        End If

        strSharePointEntryURL = mSharePoint.UpdateCaseBodyInSharePoint(strID, objHTMLBodyCNVP, objResolvedCNVP, dicAttachments, objResolvedDateCNVP)

        If strSharePointEntryURL <> "" Then
            If Entry <> EmailThreadEntries.Automated_Message Then

                ' Notifications go out only when the response flag was saved on the Outlook item.
                If SaveResponseFlagToOutlookItem(ouiMail, strID, False, blnOpenInBrowser) = True Then

                    SendEmailNotificationOnReplyReceived(strID)

                    ' The token and the ID are joined as text and then read as a number; a
                    ' non-numeric result raises an error. The CInt below raises an overflow error
                    ' for values beyond the Integer range, and either error goes to the handler.
                    lngNotificationCaseNumber = strUpdatedItemToken & strID
                    subSendMessage(CInt(lngNotificationCaseNumber))
                End If
            End If
        End If

        Exit Sub
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailManager.SaveIssueBodyToSharePoint")
    End Sub
    ''' <summary>
    ''' Wraps an already-encoded link list in a one-cell table labelled "New Attachments:". The list
    ''' is inserted as given, with no further encoding.
    ''' </summary>
    Public Function NewAttachmentsHTML(ByVal strAttachmentsList As String) As String

        On Error GoTo ErrorHandler

        Dim strNewAttachmentsHTML As String
        strNewAttachmentsHTML = "<table border=""1"" width=""100%"" bordercolor=""#808080"" " & _
            "style=""border-collapse: collapse"" bgcolor=""#F5F9FE"" cellpadding=""2"">" & vbCrLf & _
                  "<tr>" & vbCrLf & _
                    "<td><font face=""Tahoma"" style=""font-size: 9pt""><b>New Attachments:" & _
                    "</b> " & strAttachmentsList & "</font></td>" & vbCrLf & _
                  "</tr>" & vbCrLf & _
                "</table><br>"

        Return strNewAttachmentsHTML

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailManager.NewAttachmentsHTML")
    End Function
    ''' <summary>
    ''' Builds the coloured banner placed above each thread entry: the date in bold, then wording
    ''' chosen by the entry type. Sender and recipient names are HTML-encoded. The automated message
    ''' text and the configured user list are inserted without encoding.
    ''' </summary>
    Public Function GetEmailThreadHeader( _
    ByVal strSender As String, _
    ByVal strRecipient As String, _
    ByVal dateOfEntry As Date, _
    ByVal Entry As EmailThreadEntries, _
    Optional ByVal strAutomatedMessage As String = "", _
    Optional ByVal MailEntryID As String = "") As String

        Dim strParagraph As String
        Dim strTextStyle As String
        Dim strBGStyle As String
        Dim strHeading As String = ""

        On Error GoTo ErrorHandler

        strSender = System.Net.WebUtility.HtmlEncode(strSender)
        strRecipient = System.Net.WebUtility.HtmlEncode(strRecipient)

        If Entry = EmailThreadEntries.Reply_Received Then

            strHeading = "Reply received from <b>" & strSender & "</b>"

        ElseIf Entry = EmailThreadEntries.Reply_Sent Then

            strHeading = "Reply sent to <b>" & strRecipient & "</b> by '<b>" & strSender & "</b>'"

        ElseIf Entry = EmailThreadEntries.Automated_Message Then

            ' For the new-ticket notice, the configured list of notified users is shown in place
            ' of the recipient.
            If strAutomatedMessage = NOTIFY_USERS_ON_NEW_TICKET_HEADING Then
                strHeading = strAutomatedMessage & " <b>" & objClientSettings.strNotifyTheseUsersOnNewTicket & "</b>"
            Else
                strHeading = strAutomatedMessage & " <b>" & strRecipient & "</b>"
            End If

        ElseIf Entry = EmailThreadEntries.Original_Message Then

            strHeading = "Problem description received from <b>" & strSender & "</b>"

        End If

        ' Empty colour settings fall back to dark grey text on a light blue background.
        strTextStyle = objClientSettings.strThreadColorFont

        If strTextStyle = "" Then
            strTextStyle = "#333333"
        End If

        strBGStyle = objClientSettings.strThreadColorBG

        If strBGStyle = "" Then
            strBGStyle = "#BBDDFF"
        End If

        strParagraph = "<DIV align=left>" & vbCrLf & _
            "<TABLE bgcolor=""" & strBGStyle & """ border=""0"" width=""100%"">" & vbCrLf & _
            "<TR>" & vbCrLf & _
            "<TD><font color=""" & strTextStyle & """ face=""Tahoma"" style=""font-size: 9pt"">" & _
            "<b>" & FormatDateTime(dateOfEntry, vbGeneralDate) & "</b> - " & _
            strHeading & _
            "</font></TD>" & vbCrLf & _
            "</TR>" & vbCrLf & _
            "</TABLE>" & vbCrLf & _
            "</DIV><BR>" & vbCrLf

        Return strParagraph

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailManager.GetEmailThreadHeader")
    End Function
    ''' <summary>
    ''' Returns the item's ReceivedTime, or its CreationTime when reading ReceivedTime raises. If
    ''' both fail, the default Date is returned.
    ''' </summary>
    Public Function GetValidReceivedDate(ByVal ouiItem As Object) As DateTime


        Dim ReceivedDate As DateTime
        On Error Resume Next
        ReceivedDate = ouiItem.ReceivedTime
        If Err.Number <> 0 Then
            ReceivedDate = ouiItem.CreationTime
        End If

        Err.Clear()

        Return ReceivedDate


    End Function
#End Region

#Region " Incoming Email Extraction"
    ''' <summary>
    ''' Keeps only the newest part of an HTML mail. It finds the first div whose top border is solid
    ''' #b5c4df with a 3pt top padding, and removes that div and everything after it. It returns the
    ''' remaining document wrapped in html tags. When no such div exists, the whole document comes
    ''' back re-serialized.
    ''' </summary>
    Public Function ExtractDataFromHTML( _
    ByVal strHTMLBody As String) As String

        On Error GoTo ErrorHandler

        Dim objDoc As Object
        Dim strNewBody As String
        Dim objDiv As mshtml.IHTMLElement
        Dim colHTMLElement As mshtml.IHTMLElementCollection
        objDoc = New mshtml.HTMLDocument


        objDoc.Write(strHTMLBody)
        ' Close ends the write, so the markup is fully parsed before elements are queried.
        objDoc.Close()


        'Traverse through the <DIV> Elements
        colHTMLElement = objDoc.getElementsByTagName("div")
        For Each objDiv In colHTMLElement

            ' Values are lower-cased before comparing, so upper-case colour codes in the style
            ' still match.
            If LCase(objDiv.getAttribute("style").borderTopColor) = "#b5c4df" And _
            LCase(objDiv.getAttribute("style").paddingTop) = "3pt" And _
            LCase(objDiv.getAttribute("style").borderTopStyle) = "solid" Then
                ExcludeAllAfterElement(objDoc, objDiv)
                Exit For
            End If

        Next

        objDiv = Nothing


        strNewBody = "<html>" & objDoc.DocumentElement.innerHTML & "</html>"
        objDoc = Nothing

        Return strNewBody

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailConversation.ExtractRecentHTML")
    End Function
    ''' <summary>
    ''' Keeps the text before the first "From:" and strips underscore runs and the Original Message
    ''' marker. A body that starts with "From:" yields "", which the caller treats as nothing to
    ''' add.
    ''' </summary>
    Public Function ExtractDataFromText( _
    ByVal strBody As String) As String

        On Error GoTo ErrorHandler

        Dim lngIndex As Long
        Dim strNewBody As String

        lngIndex = InStr(1, strBody, "From:")
        If lngIndex > 0 Then
            strNewBody = Left(strBody, lngIndex - 1)
        Else
            strNewBody = strBody
        End If

        ' Underscores are removed five at a time, so a line of 12 underscores is left with 2.
        strNewBody = Replace(strNewBody, "_____", "")
        strNewBody = Replace(strNewBody, "-----Original Message-----", "")

        ExtractDataFromText = strNewBody

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailConversation.ExtractRecentText")
    End Function
    ''' <summary>
    ''' Deletes the markup from just before the element's start tag to the end of the document. Both
    ''' pointers come from the document's markup services.
    ''' </summary>
    Private Sub ExcludeAllAfterElement( _
    ByRef objDoc As Object, ByRef objElement As Object)

        Dim objMarkupFrom As mshtml.IMarkupPointer = Nothing
        Dim objMarkupContainer As mshtml.IMarkupContainer
        Dim objMarkupTo As mshtml.IMarkupPointer = Nothing
        Dim objMarkupServices As mshtml.IMarkupServices

        objMarkupServices = objDoc
        objMarkupContainer = objDoc

        objMarkupServices.CreateMarkupPointer(objMarkupFrom)
        objMarkupServices.CreateMarkupPointer(objMarkupTo)

        objMarkupFrom.MoveAdjacentToElement(objElement, mshtml._ELEMENT_ADJACENCY.ELEM_ADJ_BeforeBegin)
        ' Passing 0 as the at-start flag means false, so this pointer sits at the end of the
        ' document.
        objMarkupTo.MoveToContainer(objMarkupContainer, 0)

        objMarkupServices.remove(objMarkupFrom, objMarkupTo)

        objMarkupFrom = Nothing
        objMarkupTo = Nothing
        objMarkupContainer = Nothing
        objMarkupServices = Nothing
    End Sub

    ''' <summary>
    ''' Reports True when the body's rendered text is blank after removing line breaks and trimming.
    ''' The result starts as True and keeps that value unless a non-blank body text is read.
    ''' </summary>
    Private Function IsHTMLEmpty(ByVal strHTML As String) As Boolean

        On Error Resume Next

        Dim objDoc As Object = New mshtml.HTMLDocument
        Dim txtRng As mshtml.IHTMLTxtRange
        Dim strBody As String

        IsHTMLEmpty = True

        objDoc.Write(strHTML)
        objDoc.Close()

        txtRng = objDoc.Body.createTextRange

        strBody = txtRng.text

        strBody = Replace(strBody, vbCrLf, "")

        If Trim(strBody) = "" Then
            IsHTMLEmpty = True
        Else
            IsHTMLEmpty = False
        End If

        txtRng = Nothing
        objDoc = Nothing

    End Function
    ''' <summary>
    ''' Turns "Last, First" into " First Last"; the space after the comma ends up in front. Only the
    ''' first two comma-separated parts are used.
    ''' </summary>
    Private Function FormatName(ByVal Name As String) As String


        On Error GoTo ErrorHandler

        Dim aryName() As String
        If InStr(Name, ",") > 0 Then
            aryName = Split(Name, ",")
            FormatName = aryName(1) & " " & aryName(0)
        Else
            FormatName = Name
        End If

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailConversation.FormatName")
    End Function
    ''' <summary>
    ''' Returns the content between the opening BODY tag's closing bracket and &lt;/BODY&gt;, or up
    ''' to the end when there is no closing tag. Inputs of two characters or fewer, and inputs
    ''' without a BODY tag, come back unchanged.
    ''' </summary>
    Public Function fncGetBodyWithout_HTML_HEAD_BODY( _
            ByVal strHTMLDoc) As String

        On Error GoTo ErrorHandler

        Dim lngEnd As Integer
        Dim lngStart As Integer
        Dim strHTMLDocUpper As String
        Dim strBody As String

        If Len(strHTMLDoc) > 2 Then


            strHTMLDocUpper = UCase(strHTMLDoc)

            lngStart = InStr(1, strHTMLDocUpper, "<BODY")

            If lngStart = 0 Then
                fncGetBodyWithout_HTML_HEAD_BODY = strHTMLDoc
                Exit Function
            End If

            lngStart = InStr(lngStart, strHTMLDocUpper, ">")
            lngEnd = InStr(lngStart, strHTMLDocUpper, "</BODY>")

            If lngEnd = 0 Then
                lngEnd = Len(strHTMLDocUpper) + 1
            End If


            On Error Resume Next

            ' For "<html><body class=x>Hi</body></html>": BODY starts at 7, its ">" is at 20 and
            ' "</body>" at 23, so Mid(21, 2) gives "Hi".
            strBody = Mid(strHTMLDoc, lngStart + 1, lngEnd - lngStart - 1)

            ' Error 5 (invalid procedure call) makes the function return the input unchanged
            ' instead of a partial body.
            If Err.Number = 5 Then
                Err.Clear()
                fncGetBodyWithout_HTML_HEAD_BODY = strHTMLDoc
            Else
                fncGetBodyWithout_HTML_HEAD_BODY = strBody
            End If
        Else
            fncGetBodyWithout_HTML_HEAD_BODY = strHTMLDoc
        End If

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailConversation.fncGetBodyWithout_HTML_HEAD_BODY")
    End Function
    ''' <summary>
    ''' Inserts the reply right after the case body's opening &lt;BODY...&gt; tag, with line breaks
    ''' around it. Without a BODY tag, or when either side of the split is empty, the reply is
    ''' simply put in front. For "&lt;html&gt;&lt;body&gt;Old&lt;/body&gt;&lt;/html&gt;" the split
    ''' happens after position 12.
    ''' </summary>
    Public Function InsertNewReplyBodyToCaseBody(ByVal strReplyBody As String, _
    ByVal strCaseBody As String) As String

        Dim strNewBody As String
        Dim strCaseBodyTop As String
        Dim strCaseBodyBottom As String
        Dim lngStart As Integer
        Dim strCaseBodyUpper As String


        On Error GoTo ErrorHandler

        strCaseBodyUpper = UCase(strCaseBody)

        lngStart = InStr(1, strCaseBodyUpper, "<BODY")

        If lngStart = 0 Then
            InsertNewReplyBodyToCaseBody = strReplyBody & vbCrLf & strCaseBody
            Exit Function
        End If

        lngStart = InStr(lngStart, strCaseBodyUpper, ">")

        strCaseBodyTop = Left(strCaseBody, lngStart)

        strCaseBodyBottom = Right(strCaseBody, Len(strCaseBody) - lngStart)

        If strCaseBodyTop <> "" And strCaseBodyBottom <> "" Then
            strNewBody = strCaseBodyTop & vbCrLf & strReplyBody & vbCrLf & strCaseBodyBottom
        Else
            strNewBody = strReplyBody & vbCrLf & strCaseBody
        End If

        Return strNewBody

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailConversation.InsertNewReplyBodyToCaseBody")
    End Function
    ''' <summary>
    ''' Inserts the reply just before the last &lt;/BODY&gt;, but only when that tag lies within the
    ''' final 20 characters. Otherwise the reply is appended at the very end.
    ''' </summary>
    Public Function InsertNewReplyBodyToCaseBodyEnd(ByVal strReplyBody As String, _
    ByVal strCaseBody As String) As String

        Dim strNewBody As String
        Dim strCaseBodyTop As String
        Dim strCaseBodyBottom As String
        Dim lngEnd As Long
        Dim strCaseBodyUpper As String


        On Error GoTo ErrorHandler

        strCaseBodyUpper = UCase(strCaseBody)

        lngEnd = InStrRev(strCaseBodyUpper, "</BODY>")

        ' For a body ending "</body></html>", Len minus the tag position is 13, so the reply goes
        ' before </body>.
        If lngEnd = 0 Or Len(strCaseBodyUpper) - lngEnd > 20 Then
            InsertNewReplyBodyToCaseBodyEnd = strCaseBody & vbCrLf & strReplyBody
            Exit Function
        End If


        strCaseBodyTop = Left(strCaseBody, lngEnd - 1)

        strCaseBodyBottom = Right(strCaseBody, Len(strCaseBody) - lngEnd + 1)

        If strCaseBodyTop <> "" And strCaseBodyBottom <> "" Then
            strNewBody = strCaseBodyTop & vbCrLf & strReplyBody & vbCrLf & strCaseBodyBottom
        Else
            strNewBody = strCaseBody & vbCrLf & strReplyBody
        End If

        Return strNewBody

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailConversation.InsertNewReplyBodyToCaseBodyEnd")
    End Function


#End Region

#Region " Images "
    ''' <summary>
    ''' Decides by file ending alone, without regard to case: the last four characters are checked
    ''' for .bmp, .png, .gif and .jpg, and the last five for .jpeg. Any other name returns False.
    ''' </summary>
    Public Function IsValidImage(ByVal strFileName As String) As Boolean

        On Error Resume Next

        Select Case UCase(Right(strFileName, 4))
            Case ".BMP"
                IsValidImage = True
            Case ".PNG"
                IsValidImage = True
            Case ".GIF"
                IsValidImage = True
            Case ".JPG"
                IsValidImage = True
            Case Else
                If UCase(Right(strFileName, 5)) = ".JPEG" Then
                    IsValidImage = True
                End If
        End Select
        Err.Clear()

    End Function
#End Region


End Module
