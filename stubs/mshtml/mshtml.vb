' Stands in for Internet Explorer's mshtml library (Microsoft.mshtml): the document, element, style, markup-pointer and text-range members that mThreading uses, parsed by HtmlAgilityPack.
Imports System.Globalization
Imports HtmlAgilityPack

Namespace mshtml

    Public Enum _ELEMENT_ADJACENCY
        ELEM_ADJ_BeforeBegin = 0
        ELEM_ADJ_AfterBegin = 1
        ELEM_ADJ_BeforeEnd = 2
        ELEM_ADJ_AfterEnd = 3
    End Enum

    Public Interface IHTMLElement
        Function getAttribute(ByVal strAttributeName As String) As Object
        ReadOnly Property innerHTML() As String
    End Interface

    Public Interface IHTMLElementCollection
        Inherits IEnumerable
    End Interface

    Public Interface IHTMLTxtRange
        ReadOnly Property text() As String
    End Interface

    Public Interface IMarkupContainer
    End Interface

    Public Interface IMarkupPointer
        Sub MoveAdjacentToElement(ByVal pElement As IHTMLElement, ByVal eAdj As _ELEMENT_ADJACENCY)
        Sub MoveToContainer(ByVal pContainer As IMarkupContainer, ByVal fAtStart As Integer)
    End Interface

    Public Interface IMarkupServices
        Sub CreateMarkupPointer(ByRef ppPointer As IMarkupPointer)
        Sub remove(ByVal pPointerStart As IMarkupPointer, ByVal pPointerFinish As IMarkupPointer)
    End Interface

    ''' <summary>
    ''' The document: write collects the HTML, close parses it.
    ''' </summary>
    Public Class HTMLDocument
        Implements IMarkupServices, IMarkupContainer

        Private strSource As String = ""
        Friend objDoc As New HtmlAgilityPack.HtmlDocument

        Public Sub write(ByVal strHTML As String)
            strSource &= strHTML
        End Sub

        Public Sub close()
            objDoc.LoadHtml(strSource)
        End Sub

        Public Function getElementsByTagName(ByVal strTagName As String) As IHTMLElementCollection
            ' The collection is a snapshot taken at the time of the call. Unlike MSHTML's live
            ' collection, it does not change when nodes are later removed.
            Return New HTMLElementCollection(objDoc.DocumentNode.Descendants(LCase(strTagName)))
        End Function

        ' The html element, or the document itself when the markup has none.
        Public ReadOnly Property documentElement() As IHTMLElement
            Get
                ' MSHTML always builds an html element, even when the markup has none. This stub
                ' has no such element and falls back to the document node instead.
                Dim objNode As HtmlNode = objDoc.DocumentNode.Element("html")
                If objNode Is Nothing Then objNode = objDoc.DocumentNode
                Return New HTMLElement(objNode)
            End Get
        End Property

        ' The body element, or the document element when the markup has none.
        Public ReadOnly Property body() As HTMLBody
            Get
                ' MSHTML creates a body element when the markup lacks one. This stub falls back to
                ' the html element or the document node, so text ranges and markup pointers on it
                ' cover the whole document.
                Dim objNode As HtmlNode = objDoc.DocumentNode.SelectSingleNode("//body")
                If objNode Is Nothing Then objNode = CType(documentElement, HTMLElement).objNode
                Return New HTMLBody(objNode)
            End Get
        End Property

        Public Sub CreateMarkupPointer(ByRef ppPointer As IMarkupPointer) Implements IMarkupServices.CreateMarkupPointer
            ppPointer = New MarkupPointer(Me)
        End Sub

        ''' <summary>
        ''' Removes everything between the two pointers: each node that lies wholly between them
        ''' goes, an element cut by a pointer keeps its part outside.
        ''' </summary>
        Public Sub remove(ByVal pPointerStart As IMarkupPointer, ByVal pPointerFinish As IMarkupPointer) Implements IMarkupServices.remove
            Dim colRemove As New List(Of HtmlNode)
            ' Each pointer's position is worked out from the current tree at the moment remove is
            ' called. The stored offset is a plain child index, so it does not follow earlier
            ' insertions or removals the way MSHTML markup pointers track their place.
            CollectBetween(objDoc.DocumentNode, New List(Of Integer), CType(pPointerStart, MarkupPointer).Position, CType(pPointerFinish, MarkupPointer).Position, colRemove)
            For Each objNode As HtmlNode In colRemove
                objNode.Remove()
            Next
        End Sub

        Private Sub CollectBetween(ByVal objParent As HtmlNode, ByVal lstPath As List(Of Integer), ByVal lstStart As List(Of Integer), ByVal lstEnd As List(Of Integer), ByVal colRemove As List(Of HtmlNode))
            Dim intI As Integer
            Dim lstBefore As List(Of Integer)
            Dim lstAfter As List(Of Integer)

            For intI = 0 To objParent.ChildNodes.Count - 1
                lstBefore = New List(Of Integer)(lstPath) From {intI}
                lstAfter = New List(Of Integer)(lstPath) From {intI + 1}
                If ComparePositions(lstBefore, lstStart) >= 0 And ComparePositions(lstAfter, lstEnd) <= 0 Then
                    colRemove.Add(objParent.ChildNodes(intI))
                ElseIf ComparePositions(lstAfter, lstStart) > 0 And ComparePositions(lstBefore, lstEnd) < 0 Then
                    CollectBetween(objParent.ChildNodes(intI), lstBefore, lstStart, lstEnd, colRemove)
                End If
            Next
        End Sub

        ' A position is the path of child indexes from the document down to the node that holds
        ' the point, then the offset in it; a shorter path that is a prefix comes first.
        Private Function ComparePositions(ByVal lstA As List(Of Integer), ByVal lstB As List(Of Integer)) As Integer
            Dim intI As Integer
            For intI = 0 To Math.Min(lstA.Count, lstB.Count) - 1
                If lstA(intI) <> lstB(intI) Then Return lstA(intI).CompareTo(lstB(intI))
            Next
            Return lstA.Count.CompareTo(lstB.Count)
        End Function
    End Class

    Public Class HTMLElement
        Implements IHTMLElement

        Friend objNode As HtmlNode

        Friend Sub New(ByVal objHtmlNode As HtmlNode)
            objNode = objHtmlNode
        End Sub

        ' The style attribute gives a style object; any other attribute its value, or Nothing.
        Public Function getAttribute(ByVal strAttributeName As String) As Object Implements IHTMLElement.getAttribute
            If LCase(strAttributeName) = "style" Then Return New HTMLStyle(objNode.GetAttributeValue("style", ""))
            If objNode.Attributes.Contains(strAttributeName) Then Return HtmlEntity.DeEntitize(objNode.GetAttributeValue(strAttributeName, ""))
            Return Nothing
        End Function

        Public ReadOnly Property innerHTML() As String Implements IHTMLElement.innerHTML
            Get
                Return objNode.InnerHtml
            End Get
        End Property
    End Class

    Public Class HTMLBody
        Inherits HTMLElement

        Friend Sub New(ByVal objHtmlNode As HtmlNode)
            MyBase.New(objHtmlNode)
        End Sub

        Public Function createTextRange() As IHTMLTxtRange
            Return New HTMLTxtRange(objNode)
        End Function
    End Class

    Public Class HTMLElementCollection
        Implements IHTMLElementCollection

        Private lstElements As New List(Of IHTMLElement)

        Friend Sub New(ByVal colNodes As IEnumerable(Of HtmlNode))
            For Each objNode As HtmlNode In colNodes
                lstElements.Add(New HTMLElement(objNode))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lstElements.GetEnumerator()
        End Function
    End Class

    Public Class HTMLTxtRange
        Implements IHTMLTxtRange

        Private objNode As HtmlNode

        Friend Sub New(ByVal objHtmlNode As HtmlNode)
            objNode = objHtmlNode
        End Sub

        Public ReadOnly Property text() As String Implements IHTMLTxtRange.text
            Get
                ' The text is the inner text of the element's nodes, joined as they stand.
                ' MSHTML's text range adds line breaks at block elements and br tags, which this
                ' stub does not.
                Return HtmlEntity.DeEntitize(objNode.InnerText)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A point in the document: the node that holds it and the child offset in that node.
    ''' </summary>
    Public Class MarkupPointer
        Implements IMarkupPointer

        Private objDocument As HTMLDocument
        Private objParent As HtmlNode
        Private intOffset As Integer

        Friend Sub New(ByVal objHTMLDocument As HTMLDocument)
            objDocument = objHTMLDocument
        End Sub

        Public Sub MoveAdjacentToElement(ByVal pElement As IHTMLElement, ByVal eAdj As _ELEMENT_ADJACENCY) Implements IMarkupPointer.MoveAdjacentToElement
            Dim objNode As HtmlNode = CType(pElement, HTMLElement).objNode
            Select Case eAdj
                Case _ELEMENT_ADJACENCY.ELEM_ADJ_BeforeBegin
                    objParent = objNode.ParentNode
                    intOffset = objParent.ChildNodes.IndexOf(objNode)
                Case _ELEMENT_ADJACENCY.ELEM_ADJ_AfterBegin
                    objParent = objNode
                    intOffset = 0
                Case _ELEMENT_ADJACENCY.ELEM_ADJ_BeforeEnd
                    objParent = objNode
                    intOffset = objNode.ChildNodes.Count
                Case _ELEMENT_ADJACENCY.ELEM_ADJ_AfterEnd
                    objParent = objNode.ParentNode
                    intOffset = objParent.ChildNodes.IndexOf(objNode) + 1
            End Select
        End Sub

        ' fAtStart non-zero puts the pointer at the start of the container, zero at its end.
        Public Sub MoveToContainer(ByVal pContainer As IMarkupContainer, ByVal fAtStart As Integer) Implements IMarkupPointer.MoveToContainer
            objParent = CType(pContainer, HTMLDocument).objDoc.DocumentNode
            If fAtStart <> 0 Then
                intOffset = 0
            Else
                intOffset = objParent.ChildNodes.Count
            End If
        End Sub

        Friend ReadOnly Property Position() As List(Of Integer)
            Get
                Dim lstPath As New List(Of Integer) From {intOffset}
                Dim objNode As HtmlNode = objParent
                Do While objNode.ParentNode IsNot Nothing
                    lstPath.Insert(0, objNode.ParentNode.ChildNodes.IndexOf(objNode))
                    objNode = objNode.ParentNode
                Loop
                Return lstPath
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The element's inline style, read from its style attribute: the top border's style and
    ''' colour and the top padding, later declarations overriding earlier ones as in CSS.
    ''' </summary>
    Public Class HTMLStyle

        ''' <summary>
        ''' This stub keeps only the top border's style and colour and the top padding from the
        ''' style attribute. Every other property in MSHTML's style object is missing here, and
        ''' nothing can be set.
        ''' </summary>
        Private strBorderTopStyle As String = ""
        Private strBorderTopColor As String = ""
        Private strPaddingTop As String = ""

        Friend Sub New(ByVal strStyle As String)
            Dim strDeclaration As String
            Dim strName As String
            Dim aryValues() As String

            For Each strDeclaration In Split(HtmlEntity.DeEntitize(strStyle), ";")
                If InStr(strDeclaration, ":") > 0 Then
                    strName = LCase(Trim(Left(strDeclaration, InStr(strDeclaration, ":") - 1)))
                    aryValues = Split(Trim(Mid(strDeclaration, InStr(strDeclaration, ":") + 1)), " ")
                    Select Case strName
                        Case "border", "border-top"
                            strBorderTopStyle = ""
                            strBorderTopColor = ""
                            For Each strValue As String In aryValues
                                If IsBorderStyle(strValue) Then
                                    strBorderTopStyle = LCase(strValue)
                                ElseIf strValue <> "" And Not IsLength(strValue) Then
                                    strBorderTopColor = LCase(strValue)
                                End If
                            Next
                        Case "border-style", "border-top-style"
                            strBorderTopStyle = LCase(aryValues(0))
                        Case "border-color", "border-top-color"
                            strBorderTopColor = LCase(aryValues(0))
                        Case "padding", "padding-top"
                            strPaddingTop = NormaliseLength(aryValues(0))
                    End Select
                End If
            Next
        End Sub

        Public ReadOnly Property borderTopStyle() As String
            Get
                Return strBorderTopStyle
            End Get
        End Property

        Public ReadOnly Property borderTopColor() As String
            Get
                Return strBorderTopColor
            End Get
        End Property

        Public ReadOnly Property paddingTop() As String
            Get
                Return strPaddingTop
            End Get
        End Property

        Private Shared Function IsBorderStyle(ByVal strValue As String) As Boolean
            Return Array.IndexOf(New String() {"none", "hidden", "dotted", "dashed", "solid", "double", "groove", "ridge", "inset", "outset"}, LCase(strValue)) >= 0
        End Function

        Private Shared Function IsLength(ByVal strValue As String) As Boolean
            Return Array.IndexOf(New String() {"thin", "medium", "thick"}, LCase(strValue)) >= 0 Or (strValue Like "[0-9.]*")
        End Function

        ' A length as the browser gives it back: "3.0pt" becomes "3pt".
        Private Shared Function NormaliseLength(ByVal strValue As String) As String
            Dim intI As Integer = 0
            Dim dblNumber As Double
            Do While intI < Len(strValue) AndAlso (Char.IsDigit(strValue(intI)) Or strValue(intI) = "."c)
                intI += 1
            Loop
            If intI = 0 OrElse Not Double.TryParse(Left(strValue, intI), NumberStyles.Float, CultureInfo.InvariantCulture, dblNumber) Then Return LCase(strValue)
            Return dblNumber.ToString(CultureInfo.InvariantCulture) & LCase(Mid(strValue, intI + 1))
        End Function
    End Class

End Namespace
