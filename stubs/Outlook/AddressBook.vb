' Stands in for Microsoft.Office.Interop.Outlook (Outlook's interop assembly): the address book and
' its select-names dialog. The address book is the plain text file that the environment variable
' OUTLOOK_ADDRESS_BOOK names, one "Name <address>" a line.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Outlook

    Public Class SelectNamesDialog

        Public Property Caption As String = "Select Names"
        Public Property AllowMultipleSelection As Boolean = True
        Public ReadOnly Property Recipients As New Recipients

        ''' <summary>True when the user picks with OK; Recipients then holds the picked entries.</summary>
        Public Function Display() As Boolean
            Dim colEntries As New List(Of Recipient)
            Dim strPath As String = Environment.GetEnvironmentVariable("OUTLOOK_ADDRESS_BOOK")
            Dim objMatch As Match

            If strPath <> "" AndAlso File.Exists(strPath) Then
                For Each strLine As String In File.ReadAllLines(strPath)
                    objMatch = Regex.Match(strLine, "^\s*(.*?)\s*<\s*([^>]*?)\s*>\s*$")
                    If objMatch.Success Then colEntries.Add(New Recipient(objMatch.Groups(1).Value, objMatch.Groups(2).Value))
                Next
            End If

            Recipients.colRecipients.Clear()
            Using frmNames As New SelectNamesForm(Caption, AllowMultipleSelection, colEntries)
                If frmNames.ShowDialog() <> DialogResult.OK Then Return False
                For Each objEntry As Recipient In frmNames.lstNames.SelectedItems
                    Recipients.colRecipients.Add(objEntry)
                Next
            End Using
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Recipients here can only be enumerated; Outlook's Recipients collection also has Count,
    ''' Item, Add and Remove.
    ''' </summary>
    Public Class Recipients
        Implements IEnumerable

        Friend colRecipients As New List(Of Recipient)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return colRecipients.GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' Recipient here carries only a name and an address read from the text file; it has no
    ''' AddressEntry and no Resolve, which Outlook's Recipient has.
    ''' </summary>
    Public Class Recipient

        Public ReadOnly Property Name As String
        Public ReadOnly Property Address As String

        Friend Sub New(ByVal strName As String, ByVal strAddress As String)
            Name = strName
            Address = strAddress
        End Sub

        ''' <summary>How the dialog lists the entry.</summary>
        Public Overrides Function ToString() As String
            Return Name & " <" & Address & ">"
        End Function

    End Class

    Friend Class SelectNamesForm
        Inherits Form

        Friend lstNames As New ListBox
        Private cmdOK As New Button
        Private cmdCancel As New Button

        Friend Sub New(ByVal strCaption As String, ByVal blnMultiple As Boolean, ByVal colEntries As List(Of Recipient))
            Text = strCaption
            ClientSize = New Size(380, 300)
            StartPosition = FormStartPosition.CenterScreen
            MinimizeBox = False
            MaximizeBox = False

            lstNames.SetBounds(8, 8, 364, 246)
            lstNames.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            lstNames.SelectionMode = If(blnMultiple, SelectionMode.MultiExtended, SelectionMode.One)
            lstNames.Items.AddRange(colEntries.ToArray())
            AddHandler lstNames.DoubleClick, Sub() If lstNames.SelectedItems.Count > 0 Then DialogResult = DialogResult.OK

            cmdOK.Text = "OK"
            cmdOK.SetBounds(216, 264, 75, 26)
            cmdOK.DialogResult = DialogResult.OK
            cmdOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            cmdCancel.Text = "Cancel"
            cmdCancel.SetBounds(297, 264, 75, 26)
            cmdCancel.DialogResult = DialogResult.Cancel
            cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

            Controls.AddRange(New Control() {lstNames, cmdOK, cmdCancel})
            AcceptButton = cmdOK
            CancelButton = cmdCancel
        End Sub

    End Class

End Namespace
