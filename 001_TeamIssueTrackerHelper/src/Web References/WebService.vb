Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Services.Description

Namespace WebService

    ''' <summary>
    ''' Client proxy of the SharePoint Webs web service (_vti_bin/Webs.asmx), SOAP 1.1
    ''' document/literal. Only the operation the helper calls is declared.
    ''' </summary>
    <WebServiceBinding(Name:="WebsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class Webs
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' ConnectWebs replaces this default Url with the site's Webs.asmx and sets Credentials
        ''' before calling.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = My.Settings.TeamPublisherHelper_WebService_Webs
        End Sub

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetWeb(ByVal webUrl As String) As System.Xml.XmlNode
            ' ConnectWebs passes ServerPath with its trailing slash cleared and discards the
            ' reply, so the call serves only to check that the site answers; a fault raised here
            ' is the failure signal.
            Dim results() As Object = Me.Invoke("GetWeb", New Object() {webUrl})
            ' Element 0 of the Invoke result is the response node.
            Return CType(results(0), System.Xml.XmlNode)
        End Function

    End Class

End Namespace
