''' <summary>
''' While a test runs code that may open modal boxes (the error report, message boxes), this closes
''' every form opened after it started and keeps what each one showed, so the test does not hang
''' and can check what the user would have seen.
''' </summary>
Public Class DialogWatcher
    Implements IDisposable

    Public ReadOnly lstSeen As New List(Of String)
    Private ReadOnly objTimer As New Timer
    Private ReadOnly lstBefore As New List(Of Form)

    Public Sub New()
        For Each objForm As Form In Application.OpenForms
            lstBefore.Add(objForm)
        Next
        objTimer.Interval = 200
        AddHandler objTimer.Tick, AddressOf subTick
        objTimer.Start()
    End Sub

    Private Sub subTick(sender As Object, e As EventArgs)
        For Each objForm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
            If objForm.Visible AndAlso objForm.Modal AndAlso Not lstBefore.Contains(objForm) Then
                lstSeen.Add(objForm.Name & ": " & fncTexts(objForm))
                objForm.Close()
            End If
        Next
    End Sub

    Private Function fncTexts(objControl As Control) As String
        Dim strText As String = objControl.Text
        For Each objChild As Control In objControl.Controls
            strText &= " | " & fncTexts(objChild)
        Next
        Return strText
    End Function

    ''' <summary>The error reports shown so far.</summary>
    Public Function ErrorReports() As List(Of String)
        Return lstSeen.FindAll(Function(s) s.StartsWith("frmErrorReport"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        objTimer.Stop()
        objTimer.Dispose()
    End Sub
End Class
