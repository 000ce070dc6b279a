' Stand-in for the AMT WebEdit HTML editor (AMTWebEditNET.HTMLEditor): edits the HTML source in a text box.
Namespace AMTWebEditNET

    Public Class HTMLEditor
        Inherits UserControl

        Private txtSource As New TextBox

        Public Sub New()
            txtSource.Multiline = True
            txtSource.AcceptsReturn = True
            txtSource.AcceptsTab = True
            txtSource.ScrollBars = ScrollBars.Both
            txtSource.WordWrap = False
            txtSource.Dock = DockStyle.Fill
            Controls.Add(txtSource)
        End Sub

        Public Property HTML() As String
            Get
                Return txtSource.Text
            End Get
            Set(ByVal value As String)
                txtSource.Text = value
            End Set
        End Property

    End Class

End Namespace
