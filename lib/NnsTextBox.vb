Imports System.Text

Namespace NnsTextBox

    'Shift_JIS のバイト数で入力を制限するテキストボックス
    Public Class NnsTextBox
        Inherits TextBox

        Public mintMaxByte As Integer               '0:制限なし

        Private Shared ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' Control keys such as Backspace are never blocked.
            If mintMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                ' Counts Shift_JIS bytes after the key replaces the selection; with a limit of 4,
                ' "ab" plus one full-width character is 2 + 2 = 4 bytes and is allowed.
                If Shift_JIS.GetByteCount(Text.Remove(SelectionStart, SelectionLength) & e.KeyChar) > mintMaxByte Then
                    e.Handled = True
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
