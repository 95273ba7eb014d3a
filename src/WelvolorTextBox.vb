Option Strict Off
Option Explicit On

Namespace WelvolorTextBox

    '-------------------------------------------------------------------------------
    '   機能      :入力テキストボックス
    '   機能説明  :入力を mintWelvolorMaxByte バイト (Shift_JIS) までに制限する
    '   備考      :0 は制限なし
    '-------------------------------------------------------------------------------
    Public Class WelvolorTextBox
        Inherits TextBox

        ''' <summary>
        ''' Byte limit for typed input; 0 or any negative value disables the check.
        ''' </summary>
        Public mintWelvolorMaxByte As Integer

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)

            Dim strNew As String
            If mintWelvolorMaxByte > 0 And Not Char.IsControl(e.KeyChar) Then
                ' Counts the text as it would be after the typed character replaces the selection.
                ' With a limit of 4, "ab" plus "あ" is 4 Shift_JIS bytes and is accepted, while
                ' "abc" plus "あ" is 5 and is rejected. Control characters such as Backspace always
                ' pass.
                strNew = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength) & e.KeyChar
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strNew) > mintWelvolorMaxByte Then
                    e.Handled = True
                End If
            End If
            MyBase.OnKeyPress(e)

        End Sub

    End Class

End Namespace
