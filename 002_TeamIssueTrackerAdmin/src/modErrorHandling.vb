' Collects the details of a failure into a plain-text report and shows it modally in
' frmErrorReport. It can also open a prefilled Outlook mail that holds such a report.
' subGlobalErrorHandler is the shared sink that other procedures call from their ErrorHandler
' labels, passing Err fields and Erl, and it reuses the single module-level report form. Version
' text for both paths comes from Application.ProductVersion.
Imports TeamIssueTrackerHelper.frmErrorReport
Imports Microsoft.Office.Interop
Imports TeamIssueTrackerHelper

Module modErrorHandling
    Public strErrorMessage As String
    Private fErrorReport As New frmErrorReport

    Function fileVersionLong() As Long
        fileVersionLong = Replace(Application.ProductVersion, ".", "")

    End Function


    Function fncAppVersion() As String

        fncAppVersion = Application.ProductVersion

    End Function

    Public Sub subGlobalErrorHandler(ByVal strErrorDescription As String, ByVal intErrorNumber As Long, ByVal intErrorLine As Integer, ByVal strSubRoutine As String)

        ' The source is read first, because On Error clears the error object.
        Dim strSource As String = Err.Source
        ' A failure while building or showing the report jumps to ErrorHandler, which clears it
        ' and leaves quietly, so the reporting step itself raises no second error.
        On Error GoTo ErrorHandler

        Err.Clear()

        ' Drops the settings form's always-on-top flag so the report dialog is not hidden behind
        ' it.
        If Not frmManagerSettings Is Nothing Then frmManagerSettings.TopMost = False

        Dim strError As String

        strError = "Team Issue Tracker Admin Process: " & fncAppVersion() & vbNewLine
        strError = strError & "In Outlook version: " & mOutlookCode.OutlookVersion & vbNewLine
        strError = strError & "At Line: " & intErrorLine & vbNewLine
        strError = strError & "In Function: " & strSubRoutine & vbNewLine
        strError = strError & "Source: " & strSource & vbNewLine
        strError = strError & "Exception Number: " & intErrorNumber & vbNewLine
        strError = strError & "Exception Description: " & strErrorDescription & vbNewLine
        strError = strError & "OS:" & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & ")" & vbNewLine
        strError = strError & "Module Version: " & fncAppVersion() & vbNewLine & vbNewLine

        With fErrorReport
            .lblBuild.Text = "Build " & mOutlookCode.OutlookVersion
            .lblTitle.Text = "Team Issue Tracker Admin Process"
            .txtReport.Text = strError
            .ShowDialog()
        End With


ExitProc:
        Exit Sub

ErrorHandler:
        Err.Clear()
        Resume ExitProc


    End Sub

    Public Sub subOpenEmail(ByVal strToSend As String)

        On Error Resume Next

        Dim objMailItem As Object

        subGetOutlook(Outlook.OlDefaultFolders.olFolderInbox)

        If Not oua Is Nothing Then


            objMailItem = oua.CreateItem(Outlook.OlItemType.olMailItem) ' Create a new email

            With objMailItem
                .To = "errors@issuetracker.example"
                .Subject = "Exception: Team Issue Tracker Admin Process " & fncAppVersion()
                .Body = strToSend
                ' Re-arming On Error resets Err, so the check below reflects only failures from
                ' Save, Display and the release that follows.
                On Error Resume Next
                .Save()
                .Display()
            End With

            objMailItem = Nothing

            If Err.Number <> 0 Then MsgBox("Failed to send error email using MS Outlook!", MsgBoxStyle.Critical, "Team Issue Tracker Admin Process")
            Err.Clear()

        End If

        objMailItem = Nothing

    End Sub

End Module
