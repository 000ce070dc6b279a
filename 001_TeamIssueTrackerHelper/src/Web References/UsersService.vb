Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Services.Description

Namespace UsersService

    ''' <summary>
    ''' Client proxy of the SharePoint UserGroup web service (_vti_bin/UserGroup.asmx), SOAP 1.1
    ''' document/literal. Only the operation the helper calls is declared.
    ''' </summary>
    <WebServiceBinding(Name:="UserGroupSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/directory/"), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class UserGroup
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Url and Credentials set here are overwritten by ConnectUser, which points the proxy at
        ''' the site's UserGroup.asmx.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = My.Settings.TeamPublisherHelper_UsersService_UserGroup
        End Sub

        ''' <summary>
        ''' The directory namespace here differs from the one the Lists and Webs proxies use and
        ''' must match this class's binding.
        ''' </summary>
        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserLoginFromEmail", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetUserLoginFromEmail(ByVal emailXml As System.Xml.XmlNode) As System.Xml.XmlNode
            ' emailXml is a Users element with one User child whose Email attribute ConnectUser
            ' escapes; ConnectUser reads DisplayName from the first User element of the reply.
            Dim results() As Object = Me.Invoke("GetUserLoginFromEmail", New Object() {emailXml})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

    End Class

End Namespace
