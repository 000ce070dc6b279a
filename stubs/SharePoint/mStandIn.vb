' Stands in for SharePoint's Lists, UserGroup and Webs web services: the HTTP listener on 127.0.0.1, the SOAP 1.1 envelope and faults, and the attachment files served by URL.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Module mStandIn

    Public Const NS_SOAP As String = "http://schemas.microsoft.com/sharepoint/soap/"
    Public Const NS_DIRECTORY As String = "http://schemas.microsoft.com/sharepoint/soap/directory/"

    ' The lists of each site, keyed by the lowercased site path (the part of the URL before /_vti_bin/)
    Private dicSites As New Dictionary(Of String, List(Of cStandInList))
    ' Site users from the command line: e-mail address -> display name
    Public dicUsers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' SharePointStandIn.exe PORT "Display Name &lt;email&gt;" ... : serves http://127.0.0.1:PORT/ until killed.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim objListener As New HttpListener
        Dim strPrefix As String = "http://127.0.0.1:" & args(0) & "/"
        Dim intUser As Integer
        Dim intOpen As Integer

        For intUser = 1 To args.Length - 1
            intOpen = InStrRev(args(intUser), "<")
            dicUsers(Mid(args(intUser), intOpen + 1).TrimEnd(">"c, " "c)) = Trim(Left(args(intUser), intOpen - 1))
        Next

        objListener.Prefixes.Add(strPrefix)
        objListener.Start()
        Console.WriteLine("listening on " & strPrefix)

        ' One request at a time, so the lists need no locking
        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Try
                subHandleRequest(objContext)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
            End Try
            Try
                objContext.Response.Close()
            Catch
            End Try
        Loop
    End Sub

    Private Sub subHandleRequest(ByVal objContext As HttpListenerContext)
        Dim objRequest As HttpListenerRequest = objContext.Request
        Dim strPath As String = Uri.UnescapeDataString(objRequest.Url.AbsolutePath)
        Dim intBin As Integer = strPath.IndexOf("/_vti_bin/", StringComparison.OrdinalIgnoreCase)

        ' The SOAPAction header is never read here, and the operation is taken from the first
        ' element inside the Body. ASP.NET web services such as SharePoint's route a request by
        ' its SOAPAction header by default.
        If objRequest.HttpMethod = "POST" And intBin >= 0 Then
            Dim strSite As String = strPath.Substring(0, intBin)
            Dim strService As String = LCase(strPath.Substring(intBin + 10))
            Dim strNamespace As String = IIf(strService = "usergroup.asmx", NS_DIRECTORY, NS_SOAP)
            Dim strBody As String
            Dim intStatus As Integer = 200
            Try
                Dim objDoc As New XmlDocument
                objDoc.PreserveWhitespace = True
                objDoc.Load(objRequest.InputStream)
                Dim objOp As XmlElement = fncElements(fncChild(objDoc.DocumentElement, "Body"))(0)
                Dim strOp As String = objOp.LocalName
                ' In this stub, any path before /_vti_bin/ counts as a site, because fncSiteLists
                ' gives it an empty set of lists on first use. SharePoint answers only for sites
                ' that exist.
                Dim strResult As String = fncRunOperation(strService, objOp, strSite, "http://" & objRequest.Url.Authority & strSite)
                strBody = "<" & strOp & "Response xmlns=""" & strNamespace & """><" & strOp & "Result>" & strResult & "</" & strOp & "Result></" & strOp & "Response>"
            Catch ex As Exception
                Dim strCode As String = "0x80004005"
                If TypeOf ex Is cFault Then strCode = CType(ex, cFault).strCode
                intStatus = 500
                strBody = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & fncXml(ex.Message) & "</faultstring><detail>" & _
                    "<errorstring xmlns=""" & NS_SOAP & """>" & fncXml(ex.Message) & "</errorstring><errorcode xmlns=""" & NS_SOAP & """>" & strCode & "</errorcode></detail></soap:Fault>"
            End Try
            strBody = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" & strBody & "</soap:Body></soap:Envelope>"
            subSend(objContext.Response, intStatus, "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(strBody))
            Exit Sub
        End If

        ' GET <site>/Lists/<list title>/Attachments/<id>/<file>
        Dim objMatch As Match = Regex.Match(strPath, "^(.*)/Lists/([^/]+)/Attachments/(\d+)/([^/]+)$", RegexOptions.IgnoreCase)
        If objRequest.HttpMethod = "GET" And objMatch.Success Then
            Dim bytFile() As Byte = Nothing
            For Each objList As cStandInList In fncSiteLists(objMatch.Groups(1).Value)
                If String.Equals(objList.strTitle, objMatch.Groups(2).Value, StringComparison.OrdinalIgnoreCase) Then bytFile = objList.fncAttachment(CInt(objMatch.Groups(3).Value), objMatch.Groups(4).Value)
            Next
            If bytFile IsNot Nothing Then
                ' Every attachment is sent as application/octet-stream, whereas SharePoint sends a
                ' content type that suits the file.
                subSend(objContext.Response, 200, "application/octet-stream", bytFile)
                Exit Sub
            End If
        End If

        subSend(objContext.Response, 404, "text/plain", Encoding.UTF8.GetBytes("Not found"))
    End Sub

    Private Function fncRunOperation(ByVal strService As String, ByVal objOp As XmlElement, ByVal strSite As String, ByVal strSiteUrl As String) As String
        Dim strResult As String = Nothing

        Select Case strService
            Case "lists.asmx"
                strResult = fncListsOperation(objOp, fncSiteLists(strSite), strSite, strSiteUrl)
            Case "usergroup.asmx"
                If objOp.LocalName = "GetUserLoginFromEmail" Then strResult = fncGetUserLoginFromEmail(objOp)
            Case "webs.asmx"
                If objOp.LocalName = "GetWeb" Then strResult = fncGetWeb(objOp, strSiteUrl)
        End Select

        ' Of UserGroup and Webs, this stub serves only GetUserLoginFromEmail and GetWeb, and any
        ' other operation gets this fault. The real services offer many more operations.
        If strResult Is Nothing Then Throw New cFault("The operation " & objOp.LocalName & " is not served by " & strService & ".", "0x80004005")
        Return strResult
    End Function

    Public Function fncSiteLists(ByVal strSite As String) As List(Of cStandInList)
        Dim strKey As String = LCase(strSite.TrimEnd("/"c))
        If Not dicSites.ContainsKey(strKey) Then dicSites.Add(strKey, New List(Of cStandInList))
        Return dicSites(strKey)
    End Function

    Private Sub subSend(ByVal objResponse As HttpListenerResponse, ByVal intStatus As Integer, ByVal strType As String, ByVal bytBody() As Byte)
        objResponse.StatusCode = intStatus
        objResponse.ContentType = strType
        objResponse.ContentLength64 = bytBody.Length
        objResponse.OutputStream.Write(bytBody, 0, bytBody.Length)
        objResponse.OutputStream.Close()
    End Sub

#Region "XML helpers"

    ''' <summary>
    ''' Text escaped for an XML attribute or element; line breaks and tabs as character references, so attribute values keep them.
    ''' </summary>
    Public Function fncXml(ByVal strText As String) As String
        strText = Replace(Replace(Replace(Replace(strText & "", "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), """", "&quot;")
        Return Replace(Replace(Replace(strText, vbCr, "&#13;"), vbLf, "&#10;"), vbTab, "&#9;")
    End Function

    ' The child elements of a node, skipping text and whitespace
    Public Function fncElements(ByVal objNode As XmlNode) As List(Of XmlElement)
        Dim colElements As New List(Of XmlElement)
        If objNode Is Nothing Then Return colElements
        For Each objChild As XmlNode In objNode.ChildNodes
            If TypeOf objChild Is XmlElement Then colElements.Add(objChild)
        Next
        Return colElements
    End Function

    ' The first child element with that local name, or Nothing
    Public Function fncChild(ByVal objNode As XmlNode, ByVal strName As String) As XmlElement
        For Each objChild As XmlElement In fncElements(objNode)
            If objChild.LocalName = strName Then Return objChild
        Next
        Return Nothing
    End Function

    ' The text of an operation parameter, "" when absent
    Public Function fncParam(ByVal objOp As XmlElement, ByVal strName As String) As String
        Dim objParam As XmlElement = fncChild(objOp, strName)
        If objParam Is Nothing Then Return ""
        Return objParam.InnerText
    End Function

    ' The XML element that an operation parameter holds, or Nothing
    Public Function fncParamXml(ByVal objOp As XmlElement, ByVal strName As String) As XmlElement
        Dim colElements As List(Of XmlElement) = fncElements(fncChild(objOp, strName))
        If colElements.Count = 0 Then Return Nothing
        Return colElements(0)
    End Function

    ' ErrorCode and ErrorText of a failed batch method
    Public Function fncErrorXml(ByVal ex As cFault) As String
        Return "<ErrorCode>" & ex.strCode & "</ErrorCode><ErrorText>" & fncXml(ex.Message) & "</ErrorText>"
    End Function

#End Region

End Module

''' <summary>
''' An error that the services report: as a SOAP fault, or as ErrorCode/ErrorText inside a batch result.
''' </summary>
Public Class cFault
    Inherits Exception

    Public strCode As String

    Public Sub New(ByVal strText As String, ByVal strErrorCode As String)
        MyBase.New(strText)
        strCode = strErrorCode
    End Sub
End Class
