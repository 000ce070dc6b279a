''' <summary>
''' Shows an error report that the error handlers fill in (lblTitle, lblBuild, txtReport). The
''' report can be handed to a support e-mail.
''' </summary>
Public Class frmErrorReport

    ''' <summary>
    ''' Opens the support e-mail with the report in it, then closes the report.
    ''' </summary>
    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        subOpenEmail(txtReport.Text)
        Me.Close()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

End Class
