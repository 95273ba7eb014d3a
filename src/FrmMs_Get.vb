Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :マスタ取得フォーム
'   機能説明  :共通の接続を受け取る (本プログラムでは接続の受け渡しのみ)
'   備考      :
'-------------------------------------------------------------------------------
Public Class FrmMs_Get
    Inherits Form

    ''' <summary>
    ''' Holds the Oracle connection that callers hand over; nothing in this class reads it.
    ''' </summary>
    Public mcnnMate As OracleConnection

End Class
