Imports Microsoft.Win32

''' <summary>
''' Registry access for the settings cache: values are strings under a subkey of a hive.
''' </summary>
Public Module mRegistry

    ''' <summary>
    ''' Creates the subkey when missing and writes the value as a string (Nothing as "").
    ''' </summary>
    Public Sub WriteToRegistry(ByVal enHive As RegistryHive, ByVal strSubKey As String, ByVal strValueName As String, ByVal strValue As String)
10:     On Error GoTo ErrorHandler
        Dim objKey As RegistryKey

20:     objKey = RegistryKey.OpenBaseKey(enHive, RegistryView.Default).CreateSubKey(strSubKey)
30:     objKey.SetValue(strValueName, strValue & "")
40:     objKey.Close()
        Exit Sub
ErrorHandler:
50:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mRegistry.WriteToRegistry")
    End Sub

    ''' <summary>
    ''' Returns strDefault when the subkey or the value is missing, or the key cannot be read.
    ''' </summary>
    Public Function ReadFromRegistry(ByVal enHive As RegistryHive, ByVal strSubKey As String, ByVal strValueName As String, ByVal strDefault As String) As String
        On Error GoTo ErrorHandler
        Dim objKey As RegistryKey

        ReadFromRegistry = strDefault
        objKey = RegistryKey.OpenBaseKey(enHive, RegistryView.Default).OpenSubKey(strSubKey)
        If objKey Is Nothing Then Exit Function
        ReadFromRegistry = CStr(objKey.GetValue(strValueName, strDefault))
        objKey.Close()
ErrorHandler:
    End Function

    ''' <summary>
    ''' Deletes the subkey with everything below it. A missing subkey counts as deleted; False
    ''' when it cannot be deleted.
    ''' </summary>
    Public Function DeleteKey(ByVal enHive As RegistryHive, ByVal strSubKey As String) As Boolean
        On Error GoTo ErrorHandler

        RegistryKey.OpenBaseKey(enHive, RegistryView.Default).DeleteSubKeyTree(strSubKey, False)
        DeleteKey = True
ErrorHandler:
    End Function

End Module
