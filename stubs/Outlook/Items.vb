' Stands in for Microsoft.Office.Interop.Outlook (Outlook's interop assembly): mail and post items
' with their bodies, attachments, user properties and item properties.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Outlook

    ''' <summary>Not an Outlook type: what MailItem and PostItem share.</summary>
    Public MustInherit Class ItemBase

        ''' <summary>The folder the item is in, or is stored in when saved.</summary>
        Friend oufParent As MAPIFolder
        Private strBody As String = ""
        ''' <summary>Nothing while the body was last set as plain text.</summary>
        Private strHTMLBody As String

        Public Property Subject As String = ""
        Public Property MessageClass As String
        Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatHTML
        Public Property SenderName As String = ""
        Public Property SenderEmailAddress As String = ""
        ''' <summary>Outlook's "none" date until the item is received or sent.</summary>
        Public Property ReceivedTime As Date = #1/1/4501#
        Public Property SentOn As Date = #1/1/4501#
        Public Property CreationTime As Date = Now
        Public Property BillingInformation As String = ""
        ''' <summary>Given when the item is first saved.</summary>
        Public Property EntryID As String = ""
        Public ReadOnly Property Attachments As New Attachments
        Public ReadOnly Property UserProperties As New UserProperties

        Public ReadOnly Property Parent As Object
            Get
                Return oufParent
            End Get
        End Property

        ''' <summary>The plain text; taken from the HTML body when that is set.</summary>
        Public Property Body As String
            Get
                Return strBody
            End Get
            Set(ByVal value As String)
                strBody = value
                strHTMLBody = Nothing
            End Set
        End Property

        Public Property HTMLBody As String
            Get
                If strHTMLBody Is Nothing Then
                    Return "<html><body>" & Regex.Replace(WebUtility.HtmlEncode(strBody), "\r?\n", "<br>" & vbCrLf) & "</body></html>"
                End If
                Return strHTMLBody
            End Get
            Set(ByVal value As String)
                Dim strText As String
                strHTMLBody = value
                strText = Regex.Replace(value, "<(head|style|script)\b.*?</\1\s*>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                strText = Regex.Replace(strText, "<br\b[^>]*>|</p\s*>|</div\s*>|</tr\s*>", vbCrLf, RegexOptions.IgnoreCase)
                strText = Regex.Replace(strText, "<[^>]*>", "")
                strBody = WebUtility.HtmlDecode(strText)
                BodyFormat = OlBodyFormat.olFormatHTML
            End Set
        End Property

        ''' <summary>Lists the item's own properties with their Outlook types, then its user properties.</summary>
        Public ReadOnly Property ItemProperties As ItemProperties
            Get
                Return New ItemProperties(Me)
            End Get
        End Property

        Public Sub Save()
            If EntryID = "" Then EntryID = Guid.NewGuid().ToString("N").ToUpper()
            If Not oufParent.Items.colItems.Contains(Me) Then oufParent.Items.colItems.Add(Me)
        End Sub

        Public Function Move(ByVal DestFldr As MAPIFolder) As Object
            oufParent.Items.colItems.Remove(Me)
            oufParent = DestFldr
            Save()
            Return Me
        End Function

        ''' <summary>
        ''' Delete here only takes the item out of its folder and keeps it nowhere; Outlook moves a
        ''' deleted item to Deleted Items unless it is already there.
        ''' </summary>
        Public Sub Delete()
            oufParent.Items.colItems.Remove(Me)
        End Sub

        ''' <summary>Opens a window that shows the item; the caller goes on at once.</summary>
        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            ' Modal is ignored: the window is always modeless, whereas Outlook's Display(True)
            ' waits until the inspector is closed.
            Dim frmInspector As New Form
            Dim txtItem As New TextBox
            txtItem.Multiline = True
            txtItem.ReadOnly = True
            txtItem.ScrollBars = ScrollBars.Vertical
            txtItem.Dock = DockStyle.Fill
            txtItem.Text = HeaderText() & vbCrLf & Body
            frmInspector.Text = Subject
            frmInspector.Controls.Add(txtItem)
            frmInspector.Show()
        End Sub

        ''' <summary>
        ''' olHTML writes the HTML body and puts the images it shows (attachments with a content ID)
        ''' in a "name_files" folder beside it; every other type writes the headers and the text.
        ''' </summary>
        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
            Dim strHTML As String
            Dim strFilesFolder As String
            Dim strFilesPath As String

            If Type IsNot Nothing AndAlso CType(Type, OlSaveAsType) = OlSaveAsType.olHTML Then
                strHTML = HTMLBody
                strFilesFolder = IO.Path.GetFileNameWithoutExtension(Path) & "_files"
                strFilesPath = IO.Path.Combine(IO.Path.GetDirectoryName(Path), strFilesFolder)
                For Each objAttachment As Attachment In Attachments
                    If objAttachment.ContentID <> "" Then
                        Directory.CreateDirectory(strFilesPath)
                        objAttachment.SaveAsFile(IO.Path.Combine(strFilesPath, objAttachment.FileName))
                        strHTML = Replace(strHTML, "cid:" & objAttachment.ContentID, strFilesFolder & "/" & objAttachment.FileName)
                    End If
                Next
                File.WriteAllText(Path, strHTML)
            Else
                ' olMSG and olMSGUnicode also give this text file here; Outlook writes those types
                ' as .msg message files.
                File.WriteAllText(Path, HeaderText() & vbCrLf & Body)
            End If
        End Sub

        Protected Overridable Function HeaderText() As String
            Return "From: " & SenderName & " <" & SenderEmailAddress & ">" & vbCrLf &
                "Subject: " & Subject & vbCrLf
        End Function

    End Class

    ''' <summary>
    ''' MailItem here has no Recipients, CC or BCC; To is a plain string that nothing but HeaderText
    ''' reads.
    ''' </summary>
    Public Class MailItem
        Inherits ItemBase

        Public Property [To] As String = ""
        Public Property FlagRequest As String = ""
        Public Property FlagStatus As OlFlagStatus = OlFlagStatus.olNoFlag
        Public Property SentOnBehalfOfName As String = ""

        Public Sub New()
            MessageClass = "IPM.Note"
        End Sub

        ''' <summary>The mail leaves at once: it is stamped and moved to Sent Items.</summary>
        Public Sub Send()
            ' Nothing is delivered and To is neither resolved nor checked here, so sending with an
            ' empty or unknown To succeeds; Outlook raises an error when a recipient cannot be
            ' resolved.
            SentOn = Now
            Move([NameSpace].Current.GetDefaultFolder(OlDefaultFolders.olFolderSentMail))
        End Sub

        Protected Overrides Function HeaderText() As String
            Return MyBase.HeaderText() & "To: " & [To] & vbCrLf
        End Function

    End Class

    Public Class PostItem
        Inherits ItemBase

        Public Sub New()
            MessageClass = "IPM.Post"
        End Sub

    End Class

    Public Class Attachments
        Implements IEnumerable

        Friend colAttachments As New List(Of Attachment)

        Public ReadOnly Property Count As Integer
            Get
                Return colAttachments.Count
            End Get
        End Property

        ''' <summary>By position from 1.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Attachment
            Get
                Return colAttachments(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Attaches a copy of the file at Source.</summary>
        Public Function Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing) As Attachment
            ' Type, Position and DisplayName are ignored here; the file's bytes are read at once,
            ' so a path that does not exist throws from Add.
            Dim objAttachment As New Attachment(Me, CStr(Source))
            colAttachments.Add(objAttachment)
            Return objAttachment
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return colAttachments.ToArray().GetEnumerator()
        End Function

    End Class

    Public Class Attachment

        Private colParent As Attachments
        Private bytContent As Byte()

        Public ReadOnly Property FileName As String
        ''' <summary>
        ''' Not an Outlook member: the content ID (PR_ATTACH_CONTENT_ID) by which the HTML body shows
        ''' the attachment as "cid:" image; Outlook sets it through the property accessor.
        ''' </summary>
        Public Property ContentID As String = ""

        Friend Sub New(ByVal colOwner As Attachments, ByVal strPath As String)
            colParent = colOwner
            bytContent = File.ReadAllBytes(strPath)
            FileName = Path.GetFileName(strPath)
        End Sub

        Public Sub SaveAsFile(ByVal Path As String)
            File.WriteAllBytes(Path, bytContent)
        End Sub

        Public Sub Delete()
            colParent.colAttachments.Remove(Me)
        End Sub

    End Class

    ''' <summary>
    ''' No Count or Remove is offered here, unlike Outlook's UserProperties.
    ''' </summary>
    Public Class UserProperties
        Implements IEnumerable

        Friend colProperties As New List(Of UserProperty)

        ''' <summary>By position from 1, or by name (Nothing when there is none).</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As UserProperty
            Get
                If TypeOf Index Is String Then Return Find(CStr(Index))
                Return colProperties(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>An existing property of that name is returned as it is.</summary>
        Public Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Object = Nothing, Optional ByVal DisplayFormat As Object = Nothing) As UserProperty
            ' AddToFolderFields and DisplayFormat are ignored here, so no field is added to the
            ' folder as Outlook does when AddToFolderFields is True.
            Dim oupProperty As UserProperty = Find(Name)
            If oupProperty Is Nothing Then
                oupProperty = New UserProperty(Name, Type)
                colProperties.Add(oupProperty)
            End If
            Return oupProperty
        End Function

        Public Function Find(ByVal Name As String, Optional ByVal Custom As Object = Nothing) As UserProperty
            For Each oupProperty As UserProperty In colProperties
                If String.Equals(oupProperty.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return oupProperty
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return colProperties.ToArray().GetEnumerator()
        End Function

    End Class

    Public Class UserProperty

        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As OlUserPropertyType
        Public Property Value As Object

        Friend Sub New(ByVal strName As String, ByVal intType As OlUserPropertyType)
            Name = strName
            Type = intType
        End Sub

    End Class

    Public Class ItemProperties
        Implements IEnumerable

        Private colProperties As New List(Of ItemProperty)

        ''' <summary>
        ''' Names and types come from the public .NET properties of this class, taken when
        ''' ItemProperties is read; Outlook's ItemProperties also has Add and Remove, which are not
        ''' offered here.
        ''' </summary>
        Friend Sub New(ByVal objItem As ItemBase)
            For Each objInfo As PropertyInfo In objItem.GetType().GetProperties()
                If objInfo.GetIndexParameters().Length = 0 Then colProperties.Add(New ItemProperty(objItem, objInfo, Nothing))
            Next
            For Each oupProperty As UserProperty In objItem.UserProperties
                colProperties.Add(New ItemProperty(objItem, Nothing, oupProperty))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return colProperties.Count
            End Get
        End Property

        ''' <summary>By position from 0, as in Outlook, or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As ItemProperty
            Get
                If TypeOf Index Is String Then
                    For Each objProperty As ItemProperty In colProperties
                        If String.Equals(objProperty.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return objProperty
                    Next
                    Return Nothing
                End If
                Return colProperties(CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return colProperties.GetEnumerator()
        End Function

    End Class

    Public Class ItemProperty

        Private objItem As ItemBase
        Private objInfo As PropertyInfo
        Private oupProperty As UserProperty

        Friend Sub New(ByVal objOwner As ItemBase, ByVal objPropertyInfo As PropertyInfo, ByVal oupUserProperty As UserProperty)
            objItem = objOwner
            objInfo = objPropertyInfo
            oupProperty = oupUserProperty
        End Sub

        Public ReadOnly Property IsUserProperty As Boolean
            Get
                Return oupProperty IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                If IsUserProperty Then Return oupProperty.Name
                Return objInfo.Name
            End Get
        End Property

        Public ReadOnly Property Type As OlUserPropertyType
            Get
                If IsUserProperty Then Return oupProperty.Type
                Select Case True
                    Case objInfo.PropertyType Is GetType(String) : Return OlUserPropertyType.olText
                    Case objInfo.PropertyType Is GetType(Date) : Return OlUserPropertyType.olDateTime
                    Case objInfo.PropertyType Is GetType(Boolean) : Return OlUserPropertyType.olYesNo
                    Case objInfo.PropertyType.IsEnum, objInfo.PropertyType Is GetType(Integer) : Return OlUserPropertyType.olInteger
                End Select
                Return OlUserPropertyType.olOutlookInternal
            End Get
        End Property

        Public Property Value As Object
            Get
                If IsUserProperty Then Return oupProperty.Value
                Return objInfo.GetValue(objItem, Nothing)
            End Get
            Set(ByVal value As Object)
                If IsUserProperty Then
                    oupProperty.Value = value
                Else
                    objInfo.SetValue(objItem, value, Nothing)
                End If
            End Set
        End Property

    End Class

End Namespace
