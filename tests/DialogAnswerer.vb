''' <summary>
''' Answers the modal boxes opened while it lives. Each answer is "text=reply": the first unused one
''' whose text the box shows is typed into its input box, picked in its list box or list view (a box
''' whose list view is still empty waits for it to fill) or names the button to press; a box with no
''' answer is closed. Keeps what each box showed.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly lstSeen As New List(Of String)
    Private ReadOnly lstAnswers As List(Of String)
    Private ReadOnly objTimer As New Timer With {.Interval = 200}
    Private ReadOnly lstBefore As New List(Of Form)(Application.OpenForms.Cast(Of Form))
    Private ReadOnly lstAnswered As New List(Of Form)

    Public Sub New(ParamArray aryAnswers() As String)
        lstAnswers = New List(Of String)(aryAnswers)
        AddHandler objTimer.Tick, AddressOf subTick
        objTimer.Start()
    End Sub

    Private Sub subTick(sender As Object, e As EventArgs)
        For Each objForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If objForm.Visible AndAlso objForm.Modal AndAlso Not lstBefore.Contains(objForm) AndAlso Not lstAnswered.Contains(objForm) Then
                Dim lstControls As List(Of Control) = fncControls(objForm)
                If lstControls.OfType(Of ListView)().Any(Function(l) l.Visible AndAlso l.Items.Count = 0) Then Continue For
                lstAnswered.Add(objForm)
                AddHandler objForm.VisibleChanged, Sub() lstAnswered.Remove(objForm)
                Dim strTexts As String = String.Join(" | ", lstControls.Select(Function(c) c.Text))
                lstSeen.Add(objForm.Name & ": " & strTexts)
                Dim strAnswer As String = lstAnswers.FirstOrDefault(Function(s) strTexts.Contains(Split(s, "=")(0)))
                If strAnswer Is Nothing Then
                    objForm.Close()
                    Continue For
                End If
                lstAnswers.Remove(strAnswer)
                strAnswer = Mid(strAnswer, InStr(strAnswer, "=") + 1)
                For Each objBox As ListBox In lstControls.OfType(Of ListBox)()
                    objBox.SelectedIndex = objBox.FindString(strAnswer)
                    strAnswer = "OK"
                Next
                For Each lvList As ListView In lstControls.OfType(Of ListView)().Where(Function(l) l.Visible)
                    For Each lvItem As ListViewItem In lvList.Items
                        lvItem.Selected = (lvItem.Text = strAnswer)
                    Next
                    strAnswer = "OK"
                Next
                For Each txtBox As TextBox In lstControls.OfType(Of TextBox)().Where(Function(t) Not t.ReadOnly)
                    txtBox.Text = strAnswer
                    strAnswer = "OK"
                Next
                Dim cmdAnswer As Button = lstControls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = strAnswer)
                If cmdAnswer Is Nothing Then objForm.Close() Else cmdAnswer.PerformClick()
            End If
        Next
    End Sub

    Private Function fncControls(objParent As Control) As List(Of Control)
        Dim lstControls As New List(Of Control) From {objParent}
        For Each objChild As Control In objParent.Controls
            lstControls.AddRange(fncControls(objChild))
        Next
        Return lstControls
    End Function

    ''' <summary>The error reports shown so far.</summary>
    Public Function ErrorReports() As List(Of String)
        Return lstSeen.FindAll(Function(s) s.StartsWith("frmErrorReport"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        objTimer.Dispose()
    End Sub
End Class
