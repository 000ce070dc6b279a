Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reversible encryption of the user names and passwords kept in the registry. AES with a key
''' derived from a passphrase held here; each result is Base64 text of a fresh IV followed by the
''' cipher text, so it can be stored as a registry string. "" stays "".
''' </summary>
Public Module mEncrypt

    Private Const ENCRYPT_PASSPHRASE As String = "TeamIssueTrackerHelper"
    Private Const ENCRYPT_SALT As String = "TIT.Credentials"

    Private Function fncCreateAes() As Aes
        Dim objAes As Aes = Aes.Create()
        objAes.Key = New Rfc2898DeriveBytes(ENCRYPT_PASSPHRASE, Encoding.UTF8.GetBytes(ENCRYPT_SALT), 1000).GetBytes(32)
        fncCreateAes = objAes
    End Function

    Public Function fncEncrypt(ByVal strText As String) As String
10:     On Error GoTo ErrorHandler
        Dim objAes As Aes
        Dim bytText() As Byte

20:     fncEncrypt = ""
30:     If strText = "" Then Exit Function

40:     objAes = fncCreateAes()
50:     bytText = Encoding.UTF8.GetBytes(strText)
60:     fncEncrypt = Convert.ToBase64String(objAes.IV.Concat(objAes.CreateEncryptor().TransformFinalBlock(bytText, 0, bytText.Length)).ToArray())
        Exit Function
ErrorHandler:
70:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mEncrypt.fncEncrypt")
    End Function

    Public Function fncDecrypt(ByVal strText As String) As String
10:     On Error GoTo ErrorHandler
        Dim objAes As Aes
        Dim bytData() As Byte

20:     fncDecrypt = ""
30:     If strText = "" Then Exit Function

40:     bytData = Convert.FromBase64String(strText)
50:     objAes = fncCreateAes()
60:     objAes.IV = bytData.Take(16).ToArray()
70:     fncDecrypt = Encoding.UTF8.GetString(objAes.CreateDecryptor().TransformFinalBlock(bytData, 16, bytData.Length - 16))
        Exit Function
ErrorHandler:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mEncrypt.fncDecrypt")
    End Function

End Module
