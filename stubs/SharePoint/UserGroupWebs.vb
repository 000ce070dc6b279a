' Stands in for SharePoint's UserGroup and Webs web services: the site users from the command line, and the site itself.

Module mUserGroupWebs

    ''' <summary>
    ''' UserGroup.GetUserLoginFromEmail: one User per e-mail asked; Login is "domain\name" made from the address, lowercased.
    ''' An address that is no site user gives Login="" DisplayName="".
    ''' </summary>
    Public Function fncGetUserLoginFromEmail(ByVal objOp As XmlElement) As String
        Dim strResult As String = "<GetUserLoginFromEmail>"
        Dim strEmail As String
        Dim strLogin As String
        Dim strName As String
        Dim intAt As Integer

        For Each objUser As XmlElement In fncElements(fncParamXml(objOp, "emailXml"))
            strEmail = objUser.GetAttribute("Email")
            strLogin = ""
            strName = ""
            If dicUsers.ContainsKey(strEmail) Then
                strName = dicUsers(strEmail)
                intAt = InStr(strEmail, "@")
                strLogin = LCase(Split(Mid(strEmail, intAt + 1), ".")(0) & "\" & Left(strEmail, Math.Max(intAt - 1, 0)))
            End If
            strResult = strResult & "<User Email=""" & fncXml(strEmail) & """ Login=""" & fncXml(strLogin) & """ DisplayName=""" & fncXml(strName) & """ SiteUser=""" & IIf(strName = "", "0", "1") & """ />"
        Next

        Return strResult & "</GetUserLoginFromEmail>"
    End Function

    ''' <summary>
    ''' Webs.GetWeb: the site named by webUrl when it is a full URL, else the site the request was sent to.
    ''' Its title is the last segment of its path.
    ''' </summary>
    Public Function fncGetWeb(ByVal objOp As XmlElement, ByVal strSiteUrl As String) As String
        Dim strUrl As String = fncParam(objOp, "webUrl")

        If Not strUrl.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then strUrl = strSiteUrl
        strUrl = strUrl.TrimEnd("/"c)

        Return "<Web Title=""" & fncXml(Mid(strUrl, InStrRev(strUrl, "/") + 1)) & """ Url=""" & fncXml(strUrl) & """ />"
    End Function

End Module
