Imports Microsoft.Office.Interop

''' <summary>
''' Picks users from the Outlook address book (the GAL) with Outlook's select-names dialog.
''' </summary>
Public Module mPickContactsFromGAL

    ''' <summary>
    ''' With blnSingle True one user is picked and a cContact is returned; otherwise any number,
    ''' returned as a cContacts. Nothing when the dialog is cancelled or nobody is picked.
    ''' </summary>
    Public Function GetUsersFromGAL(ByVal blnSingle As Boolean) As Object

        On Error GoTo ErrorHandler

        Dim ousDialog As Outlook.SelectNamesDialog
        Dim ourRecipient As Outlook.Recipient
        Dim objContact As cContact
        Dim objContacts As New cContacts

        GetUsersFromGAL = Nothing

        If ounCurrNameSpace Is Nothing Then
            Call subGetRootCurrent(Outlook.OlDefaultFolders.olFolderContacts)
        End If

        ousDialog = ounCurrNameSpace.GetSelectNamesDialog()
        ousDialog.AllowMultipleSelection = Not blnSingle

        If ousDialog.Display() Then
            For Each ourRecipient In ousDialog.Recipients
                objContact = New cContact
                objContact.FullName = ourRecipient.Name
                objContact.Email = ourRecipient.Address
                objContacts.Add(objContact)
            Next ourRecipient

            If objContacts.Count > 0 Then
                If blnSingle Then
                    GetUsersFromGAL = objContacts(0)
                Else
                    GetUsersFromGAL = objContacts
                End If
            End If
        End If

        ousDialog = Nothing

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPickContactsFromGAL.GetUsersFromGAL")
    End Function

End Module
