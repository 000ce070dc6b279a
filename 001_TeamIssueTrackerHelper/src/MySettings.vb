' Saves and loads the user name, password and settings-site URL in the registry through
' mCommonCodes, encrypting the name and password with mEncrypt; a second class splits a
' "name;value" string into its two parts.
Option Explicit On

Public Class cMySettings

    Public SharePointSettingsSiteURL As String
    Public UName, PWord As String
    Public HideProgressBar As Integer

    ''' <summary>
    ''' Name and password are trimmed before they are encrypted, the URL is stored as it is, and
    ''' HideProgressBar is not written here.
    ''' </summary>
    Public Sub SaveSettings()
1:      On Error GoTo ErrHandl
2:      Call mCommonCodes.WriteSettingToRegistry("", "UName", mEncrypt.fncEncrypt(Trim(UName)))
3:      Call mCommonCodes.WriteSettingToRegistry("", "PWord", mEncrypt.fncEncrypt(Trim(PWord)))
4:      Call mCommonCodes.WriteSettingToRegistry("", "SharePointSettingsSiteURL", Me.SharePointSettingsSiteURL)

5:      Exit Sub
ErrHandl:
6:      Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MySettings.SaveSettings")
    End Sub
    ''' <summary>
    ''' Stored cipher text is trimmed before it is decrypted, and absent keys default to "" and "0",
    ''' so HideProgressBar reads 0 when intHideProgressBar is missing; an error skips the reads that
    ''' follow it.
    ''' </summary>
    Public Sub ReadSettings()
1:      On Error GoTo ErrHandl
2:      Me.UName = mEncrypt.fncDecrypt(Trim(mCommonCodes.ReadSettingFromRegistry("", "UName", "")))
3:      Me.PWord = mEncrypt.fncDecrypt(Trim(mCommonCodes.ReadSettingFromRegistry("", "PWord", "")))
4:      Me.HideProgressBar = CInt(mCommonCodes.ReadSettingFromRegistry("", "intHideProgressBar", "0"))
5:      Me.SharePointSettingsSiteURL = mCommonCodes.ReadSettingFromRegistry("", "SharePointSettingsSiteURL", "")


6:      Exit Sub
ErrHandl:
7:      Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MySettings.ReadSettings")
    End Sub
End Class

Public Class cNameValuePair
    Public FieldName As String
    Public FieldValue As String
    Public CID As String

    ''' <summary>
    ''' "Status;Open" gives FieldName Status and FieldValue Open; parts after a second ';' are
    ''' ignored, CID is left untouched, and input with no ';' raises an index error.
    ''' </summary>
    Public Sub FromString(ByVal strNameValue As String)
        Dim varToParse = Split(strNameValue, ";")
        Me.FieldName = varToParse(0)
        Me.FieldValue = varToParse(1)
    End Sub

End Class
