Namespace NnsTextBox

    ''' <summary>
    ''' 入力を Shift_JIS のバイト数 (mintMaxByte) までに制限する TextBox
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

        ''' <summary>
        ''' With the default 0, every printable key is refused, because any character takes at least
        ''' one byte.
        ''' </summary>
        Public mintMaxByte As Integer
        Private Shared mencSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            '選択部分を置き換えた後のバイト数が上限を超える文字は受け付けない
            If Not Char.IsControl(e.KeyChar) AndAlso _
               mencSJIS.GetByteCount(Me.Text.Remove(Me.SelectionStart, Me.SelectionLength) & e.KeyChar) > mintMaxByte Then
                ' The count is taken on the text with the selection removed plus the new
                ' character. For example, with max 4 and text 'ABC', adding 'あ' makes 5 Shift_JIS
                ' bytes and is refused, while 'D' makes 4 and is accepted. Control keys such as
                ' Backspace always pass.
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
