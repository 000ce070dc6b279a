''' <summary>
''' The contacts picked from the address book.
''' </summary>
Public Class cContacts
    Inherits List(Of cContact)

    ''' <summary>The contacts' e-mail addresses joined by ";", e.g. "a@x;b@x".</summary>
    Public Function Emails() As String

        Dim objContact As cContact
        Dim strEmails As String = ""

        For Each objContact In Me
            If strEmails <> "" Then strEmails = strEmails & ";"
            strEmails = strEmails & objContact.Email
        Next

        Emails = strEmails

    End Function

End Class
