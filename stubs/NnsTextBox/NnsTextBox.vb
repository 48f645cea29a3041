' Stand-in for the maker's NnsTextBox control, which is not to be had: a TextBox that takes no
' more input than NnsMaxByte bytes in Shift_JIS (a full-width character counts two).
Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Private Shared ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Public Property NnsMaxByte As Integer

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If NnsMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim strRest As String = Text.Remove(SelectionStart, SelectionLength)
                If Shift_JIS.GetByteCount(strRest & e.KeyChar) > NnsMaxByte Then
                    e.Handled = True
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class

End Namespace
