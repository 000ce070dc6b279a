''' <summary>
''' Redemption's safe objects, which read Outlook items without Outlook's security prompt, and
''' other COM objects made by ProgID.
''' </summary>
Public Module mRedemption

    ''' <summary>Redemption's MAPIUtils, made by funcStartRedemption.</summary>
    Public objRedemption As Object

    ''' <summary>True when Redemption's MAPIUtils is at hand in objRedemption.</summary>
    Public Function funcStartRedemption() As Boolean

        On Error GoTo ErrorHandler

        If objRedemption Is Nothing Then
            objRedemption = fncCreateObject("Redemption.MAPIUtils")
        End If

        funcStartRedemption = Not objRedemption Is Nothing

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mRedemption.funcStartRedemption")
    End Function

    ''' <summary>
    ''' The COM object of strProgID, or Nothing when it is not installed; callers then go on
    ''' without it, so that is no error.
    ''' </summary>
    Public Function fncCreateObject(ByVal strProgID As String) As Object

        On Error Resume Next

        fncCreateObject = CreateObject(strProgID)

        Err.Clear()

    End Function

    ''' <summary>Redemption's safe item wrapping objItem, or Nothing when Redemption is missing.</summary>
    Public Function GetSafeObject(ByVal objItem As Object) As Object

        On Error GoTo ErrorHandler

        Dim objSafeItem As Object

        objSafeItem = fncCreateObject("Redemption.SafeMailItem")

        If Not objSafeItem Is Nothing Then
            objSafeItem.Item = objItem
        End If

        GetSafeObject = objSafeItem

        Exit Function
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mRedemption.GetSafeObject")
    End Function

End Module
