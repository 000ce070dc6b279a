Imports Microsoft.Office.Interop

Public Module modErrorHandling
    Public strErrorMessage As String
    ''' <summary>
    ''' One form instance serves every call; each report overwrites its text before it is shown
    ''' again.
    ''' </summary>
    Private fErrorReport As New frmErrorReport
    Public Function fileVersionLong() As Long
        fileVersionLong = CLng(Replace(Application.ProductVersion, ".", ""))

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''' Get application version in typical x.x.x.x form
    Public Function fncAppVersion() As String

        fncAppVersion = Application.ProductVersion

    End Function


    '''''''''''''''''''''''''''''''''''''''''
    ''' Core error handling function
    Public Sub subGlobalErrorHandler(ByVal strErrorDescription As String, ByVal intErrorNumber As Long, ByVal intErrorLine As Integer, ByVal strSubRoutine As String)
        ' The source is read first, because On Error clears the error object.
        Dim strSource As String = Err.Source
        ' Any error while building or showing the report jumps to ErrorHandler, is cleared, and the sub
        ' exits, so the handler never raises an error of its own.
        On Error GoTo ErrorHandler

        Err.Clear()

        Dim strReport As String


        ''' Build error report string
        strReport = "Team Issue Tracker Helper: " & fncAppVersion() & vbCrLf

        ''' Outlook version
        strReport = strReport & "In Outlook version: " & OutlookVersion() & vbCrLf

        ''' Specifics of error
        strReport = strReport & "At Line: " & intErrorLine & vbCrLf
        strReport = strReport & "In Function: " & strSubRoutine & vbCrLf
        strReport = strReport & "Source: " & strSource & vbCrLf
        strReport = strReport & "Exception Number: " & intErrorNumber & vbCrLf
        strReport = strReport & "Exception Description: " & strErrorDescription & vbCrLf


        ''' Computer info
        strReport = strReport & "OS:" & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & ")" & vbCrLf
        strReport = strReport & "Module Version: " & fncAppVersion() & vbCrLf & vbCrLf

        ''' Show error report form
        With fErrorReport
            .lblBuild.Text = "Build " & OutlookVersion()
            .lblTitle.Text = "Team Issue Tracker Helper"
            .txtReport.Text = strReport
            ' Modal, so the caller waits here until the user closes the report.
            .ShowDialog()
        End With
ExitProc:
        Exit Sub

ErrorHandler:
        ''' Just clear the error here so we can go back to where we were when error happened.
        Err.Clear()

        ''' Resume at the ExitProc label.
        Resume ExitProc

    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' opens an email with the support string in it to send to support.
    Public Sub subOpenEmail(strToSend As String)
        On Error Resume Next

        ''' clear any existing errors.
        Err.Clear()

        ''' Open Outlook and revert to default folder if closed.
        subGetOutlook(Outlook.OlDefaultFolders.olFolderInbox)

        Dim oEmail As Object

        ' When oua is Nothing, no e-mail is created and the user gets no message.
        If oua Is Nothing = False Then

            ' oEmail is Object, so .To, .Subject, .Body, .Save and .Display are bound at run time.
            oEmail = oua.CreateItem(Outlook.OlItemType.olMailItem)

            With oEmail
                .To = "errors@support.example"
                .Subject = "Exception: Team Issue Tracker Helper " & fncAppVersion()
                .Body = strToSend

                On Error Resume Next

                ''' Try to save the email to the drafts folder.
                .Save()

                ' The message is only displayed, not sent; the user sends it from the Outlook
                ' window.
                .Display()

            End With

            oEmail = Nothing

            If Err.Number Then

                MsgBox("Failed to send error email using MS Outlook!", MsgBoxStyle.Critical, "Team Issue Tracker Helper")
            End If
            Err.Clear()
        End If

        oEmail = Nothing
    End Sub


End Module
