''' <summary>
''' The modeless "please wait" window shown while the code works. Its caller keeps the UI thread
''' busy, so the window paints itself as soon as it is shown.
''' </summary>
Public Class frmProgressDialog

    Private Sub frmProgressDialog_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        On Error Resume Next
        If Me.Visible Then Me.Refresh()
        Err.Clear()
    End Sub

End Class
