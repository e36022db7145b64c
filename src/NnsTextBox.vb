Namespace NnsTextBox

    ''' <summary>
    ''' A text box that takes at most mintNnsMaxByte bytes of Shift_JIS text from the keyboard. Like
    ''' MaxLength, the limit is on what is typed, not on text the program sets.
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

        Private Shared ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Public mintNnsMaxByte As Integer

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If mintNnsMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) AndAlso
                Shift_JIS.GetByteCount(Text.Remove(SelectionStart, SelectionLength) & e.KeyChar) > mintNnsMaxByte Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
