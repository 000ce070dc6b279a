Imports TeamIssueTrackerHelper

''' <summary>
''' Issue 7: cutting the quoted mail from a reply before it is threaded into a ticket.
''' </summary>
Public Class ThreadingTests

    ' A reply as Outlook writes it (new text, the separator div, the quoted mail) keeps only the new
    ' text; a reply whose divs are no separator is kept whole.
    <Fact>
    Public Sub ExtractDataFromHTMLKeepsOnlyTheNewText()
        Using w As New DialogAnswerer
            Dim strNew As String = ExtractDataFromHTML("<html><head><style>p {margin:0}</style></head><body lang=EN-US><div class=WordSection1>" &
                "<p class=MsoNormal>Fixed after the restart.</p>" &
                "<div><div style='border:none;border-top:solid #B5C4DF 1.0pt;padding:3.0pt 0in 0in 0in'>" &
                "<p class=MsoNormal><b>From:</b> Help Desk<br><b>Sent:</b> Monday</p></div></div>" &
                "<p class=MsoNormal>Please restart Outlook.</p></div></body></html>")
            Assert.Contains("Fixed after the restart.", strNew)
            Assert.DoesNotContain("From:", strNew)
            Assert.DoesNotContain("Please restart Outlook.", strNew)

            Dim strWhole As String = ExtractDataFromHTML("<html><body><p>Fixed.</p>" &
                "<div style='border:none;border-top:solid #FF0000 1.0pt;padding:3.0pt 0in 0in 0in'><p>A red note</p></div>" &
                "<p>Thanks</p></body></html>")
            Assert.Equal("<html><body><p>Fixed.</p><div style='border:none;border-top:solid #FF0000 1.0pt;padding:3.0pt 0in 0in 0in'><p>A red note</p></div><p>Thanks</p></body></html>", strWhole)
            Assert.Empty(w.ErrorReports())
        End Using
    End Sub

End Class
