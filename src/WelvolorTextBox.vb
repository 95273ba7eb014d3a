Option Strict Off
Option Explicit On

Namespace WelvolorTextBox

    '-------------------------------------------------------------------------------
    '   機能      :入力テキストボックス
    '   機能説明  :入力を mintWelvolorMaxByte バイト (Shift_JIS) までに制限する
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Class WelvolorTextBox
        Inherits TextBox

        Public mintWelvolorMaxByte As Integer

    End Class

End Namespace
