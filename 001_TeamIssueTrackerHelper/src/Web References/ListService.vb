Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Services.Description

Namespace ListService

    ''' <summary>
    ''' Client proxy of the SharePoint Lists web service (_vti_bin/Lists.asmx), SOAP 1.1
    ''' document/literal. Only the operations the helper calls are declared.
    ''' </summary>
    <WebServiceBinding(Name:="ListsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class Lists
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' The settings URL is only a default: cSharePointConnection replaces Url and sets
        ''' Credentials right after constructing each proxy.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = My.Settings.TeamPublisherHelper_ListService_Lists
        End Sub

        ''' <summary>
        ''' Invoke looks this method up by the name it is given and reads this attribute for the
        ''' SOAP action and wrapper namespaces, so the name string and the attribute must stay in
        ''' step with the method.
        ''' </summary>
        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetListCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetListCollection() As System.Xml.XmlNode
            ' There are no parameters, hence the zero-length array; ConnectLists ignores the
            ' returned node and treats only a fault from Invoke as a failed connection.
            Dim results() As Object = Me.Invoke("GetListCollection", New Object(-1) {})
            ' Invoke returns the return value first, followed by any out parameters, so element 0
            ' is the response node.
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetList(ByVal listName As String) As System.Xml.XmlNode
            ' listName may be a list GUID or a name; GetListInfo passes the GUID whenever one is
            ' known.
            Dim results() As Object = Me.Invoke("GetList", New Object() {listName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/AddList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function AddList(ByVal listName As String, ByVal description As String, ByVal templateID As Integer) As System.Xml.XmlNode
            ' Invoke serializes the array by position, so its order must follow the parameter
            ' order; the caller passes its CUSTOM_LIST_TEMPLATE constant as templateID.
            Dim results() As Object = Me.Invoke("AddList", New Object() {listName, description, templateID})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/UpdateList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function UpdateList(ByVal listName As String, ByVal listProperties As System.Xml.XmlNode, ByVal newFields As System.Xml.XmlNode, ByVal updateFields As System.Xml.XmlNode, ByVal deleteFields As System.Xml.XmlNode, ByVal listVersion As String) As System.Xml.XmlNode
            ' cSharePointConnection fills only one of newFields or updateFields per call, passes
            ' Nothing for the other nodes and "" as listVersion, then checks the returned node's
            ' ErrorCode elements with fncUpdateListSucceeded.
            Dim results() As Object = Me.Invoke("UpdateList", New Object() {listName, listProperties, newFields, updateFields, deleteFields, listVersion})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetListItems(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlNode, ByVal viewFields As System.Xml.XmlNode, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlNode, ByVal webID As String) As System.Xml.XmlNode
            ' Callers wrap the Query and ViewFields as elements and pass "" for viewName, rowLimit
            ' and webID and Nothing for queryOptions.
            Dim results() As Object = Me.Invoke("GetListItems", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/UpdateListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function UpdateListItems(ByVal listName As String, ByVal updates As System.Xml.XmlNode) As System.Xml.XmlNode
            ' updates is the Batch element that cSharePointConnection.UpdateListItems builds with
            ' OnError set to Continue; AddSettingItem reads the first Result's first child of the
            ' reply as the error code.
            Dim results() As Object = Me.Invoke("UpdateListItems", New Object() {listName, updates})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetAttachmentCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetAttachmentCollection(ByVal listName As String, ByVal listItemID As String) As System.Xml.XmlNode
            ' listItemID travels as text, so a numeric item ID must be converted before the call.
            Dim results() As Object = Me.Invoke("GetAttachmentCollection", New Object() {listName, listItemID})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/AddAttachment", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function AddAttachment(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, <System.Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal attachment() As Byte) As String
            ' The XmlElement attribute on attachment makes the serializer send the bytes as base64
            ' text inside the request.
            Dim results() As Object = Me.Invoke("AddAttachment", New Object() {listName, listItemID, fileName, attachment})
            ' This operation's reply is a string, not a node, so the cast differs from the other
            ' methods.
            Return CType(results(0), String)
        End Function

    End Class

End Namespace
