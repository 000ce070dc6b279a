' Stand-in for the AMT WebEdit colour picker (AMTWebEditNET.ColorCombobox): a drop-down list of named colours.
Namespace AMTWebEditNET

    ''' <summary>
    ''' Lists the named web colours, each drawn with a swatch. A colour set from outside the list
    ''' (an HTML code such as #123456) is added to it, so that it is kept.
    ''' </summary>
    Public Class ColorCombobox
        Inherits ComboBox

        Public Enum ColorEnum
            Text
        End Enum

        Public Enum FocusStyleEnum
            Specialized
        End Enum

        Public Property ColorType As ColorEnum
        Public Property FocusStyle As FocusStyleEnum

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            DrawMode = DrawMode.OwnerDrawFixed
            For Each intKnown As KnownColor In [Enum].GetValues(GetType(KnownColor))
                Dim objColor As Color = Color.FromKnownColor(intKnown)
                If Not objColor.IsSystemColor And objColor.A = 255 Then Items.Add(objColor)
            Next
        End Sub

        ' Color.Empty when nothing is picked.
        Public Property SelectedColor() As Color
            Get
                If SelectedItem Is Nothing Then Return Color.Empty
                Return CType(SelectedItem, Color)
            End Get
            Set(ByVal value As Color)
                If value.IsEmpty Then
                    SelectedIndex = -1
                    Exit Property
                End If
                For Each objColor As Color In Items
                    If objColor.ToArgb() = value.ToArgb() Then
                        SelectedItem = objColor
                        Exit Property
                    End If
                Next
                SelectedIndex = Items.Add(value)
            End Set
        End Property

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim objColor As Color = CType(Items(e.Index), Color)
                Dim strName As String = objColor.Name
                If Not objColor.IsNamedColor Then strName = ColorTranslator.ToHtml(objColor)
                Using objBrush As New SolidBrush(objColor)
                    e.Graphics.FillRectangle(objBrush, e.Bounds.Left + 2, e.Bounds.Top + 2, 24, e.Bounds.Height - 4)
                End Using
                e.Graphics.DrawRectangle(Pens.Black, e.Bounds.Left + 2, e.Bounds.Top + 2, 24, e.Bounds.Height - 4)
                TextRenderer.DrawText(e.Graphics, strName, e.Font, New Point(e.Bounds.Left + 30, e.Bounds.Top + 1), e.ForeColor)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
