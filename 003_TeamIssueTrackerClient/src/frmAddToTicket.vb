' Lets the user pick a configured mail list, loads that list's tickets from SharePoint into a list
' view, and exposes the chosen ticket's ID through TicketID. On load the combo box is filled with
' "name (site URL)" strings. Changing the selection matches that text back to a configured list,
' stores it in objSelectedConfigureList, then queries SharePoint. FromXMLAttributes adds one row
' per returned item. Confirm and Cancel hide the form rather than close it, so TicketID can still
' be read from the form object afterwards.
Imports System.Windows.Forms
Imports System.Xml
Imports TeamIssueTrackerHelper

Public Class frmAddToTicket
    ''' <summary>
    ''' Holds the chosen ticket's ID, or an empty string when no ticket was chosen (Cancel resets it
    ''' to empty).
    ''' </summary>
    Public TicketID As String = ""

    Private Sub subAddListsToComboBox()
        On Error GoTo Err_Handler
        Dim aConfiguredList As cConfiguredList
        With cboLists
            If objClientSettings.objConfiguredListsMail.DicList.Count > 0 Then
                For Each aConfiguredList In objClientSettings.objConfiguredListsMail.DicList.Values


                    On Error GoTo Err_Handler
                    ' This display format must stay identical to the text rebuilt in
                    ' ShowTicketItemsInListView, because the selection is matched back to its list
                    ' by string equality.
                    .Items.Add(aConfiguredList.ListName & " (" & aConfiguredList.ListSiteURL & ")")
                Next
            End If
        End With
        Exit Sub
Err_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "AddToTicket.subAddListsToComboBox")
    End Sub

    Private Sub frmAddToTicket_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subAddListsToComboBox()
    End Sub

    Private Sub RetreiveTicketsFromSharePointList()
        On Error GoTo Err_Handler

        If (objSelectedConfigureList Is Nothing) Then
            MsgBox("Nothing")
            Exit Sub
        End If
        objSharePoint = New cSharePointConnection

        Dim blnOK As Boolean
        Dim strFields As String

        Dim strQuery As String = ""

        lblWarning.Visible = False
        ' The view is cleared before connecting, so a failed connection leaves it empty rather
        ' than showing the previous list's tickets.
        lvTickets.Items.Clear()

        AssignSharePointPathAndName(objSharePoint)

        ' If the connection fails, the method returns with the view left empty.
        blnOK = objSharePoint.ConnectLists(False)
        If (blnOK = False) Then
            Exit Sub
        End If

        ' The asterisks stand in for double quotes and are swapped by the Replace below, so the
        ' first entry becomes <FieldRef Name="ID"></FieldRef>.
        strFields = "<FieldRef Name=*ID*></FieldRef>"
        strFields = strFields & "<FieldRef Name=*" & GetSharePointFieldName("Subject") & "*></FieldRef>"
        strFields = Replace(strFields, "*", Chr(34))

        lblWarning.Text = "Please wait... connecting to site!"
        If Not (objSharePoint.ServerPath = "") Then

            If (objSharePoint.ConnectWebs(False)) Then

                Dim xmlTickets As System.Xml.XmlNode = objSharePoint.GetListItems(strFields, strQuery)

                ' Rows are read from the second child node of the returned XML.
                For Each aNode As Xml.XmlNode In xmlTickets.ChildNodes(1).ChildNodes
                    ' Nodes that are not elements, such as whitespace text, return Nothing for
                    ' Attributes and are skipped.
                    If Not (aNode.Attributes Is Nothing) Then

                        On Error GoTo Err_Handler
                        Me.FromXMLAttributes(aNode.Attributes)
                    End If
                Next

            End If
        End If
        Exit Sub
Err_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.RetreiveSharePointList")
    End Sub

    Sub FromXMLAttributes(ByRef varAttributes As Xml.XmlAttributeCollection)

        Dim strThreadID As String = ""
        Dim strTitle As String = ""
        Dim strFieldName As String

        On Error GoTo Err_Handler
        For Each aXMLAttribute As XmlAttribute In varAttributes

            ' SharePoint prefixes row attributes with "ows_", so "ows_ID" becomes "ID" before
            ' matching.
            strFieldName = Replace(aXMLAttribute.Name, "ows_", "")

            Select Case strFieldName

                Case "ID"
                    strThreadID = aXMLAttribute.Value
                Case GetSharePointFieldName("Subject")
                    strTitle = aXMLAttribute.Value
            End Select
        Next

        ' A row is added only when both values are present; an item with ID "12" but no subject
        ' attribute is dropped.
        If (strThreadID <> "") And (strTitle <> "") Then

            ' The ID becomes the item text that cmdConfirm_Click later reads, and "ongoing" is the
            ' image key.
            Dim aLI As ListViewItem = lvTickets.Items.Add(strThreadID, "ongoing")
            aLI.SubItems.Add(strTitle)
        End If
        Exit Sub
Err_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cData.FromXMLAttributes")
    End Sub

    Private Sub cboLists_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLists.SelectedIndexChanged
        ShowTicketItemsInListView()
    End Sub

    Private Sub ShowTicketItemsInListView()
        Dim aConfiguredList As cConfiguredList = Nothing
        On Error GoTo Err_Handler

        ' This is reset first, so text that matches no list leaves it Nothing and the retrieval
        ' shows its message and exits.
        objSelectedConfigureList = Nothing

        Dim strSelText As String = cboLists.Text
        If (strSelText <> "") Then

            For Each aConfiguredList In objClientSettings.objConfiguredListsMail.DicList.Values

                Dim strText As String = aConfiguredList.ListName & " (" & aConfiguredList.ListSiteURL & ")"

                If (strText = strSelText) Then
                    objSelectedConfigureList = aConfiguredList
                    ' The first match wins, so lists with the same name and URL resolve to the
                    ' first one in dictionary order.
                    Exit For

                End If
            Next

            RetreiveTicketsFromSharePointList()
        End If
        Exit Sub
Err_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "AddToTicket.ShowTicketItemsInListView")
    End Sub

    Private Sub cmdConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirm.Click
        On Error GoTo Err_Handler
        ' With no row selected, SelectedItems(0) raises an error that goes to the handler, which
        ' leaves the form shown and TicketID unchanged.
        TicketID = lvTickets.SelectedItems(0).Text
        Me.Hide()
        Exit Sub
Err_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "AddToTicket.cmdConfirm_Click")
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo Err_Handler
        TicketID = ""
        Me.Hide()
        Exit Sub
Err_Handler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "AddToTicket.cmdCancel_Click")
    End Sub
End Class
