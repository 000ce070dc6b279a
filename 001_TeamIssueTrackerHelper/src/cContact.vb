' Plain record holding a contact's name, email, phone and company.
Option Strict Off
Option Explicit On

Public Class cContact

    Public FullName As String
    Public Email As String
    Public ContactNumber As String
    Public Company As String

End Class
