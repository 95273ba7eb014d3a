Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :ヘッダー表示コントロール
'   機能説明  :タイトル・プログラム名・版・店舗・端末・担当者・プリンター
'   備考      :mcntHP_NAME 0 タイトル 1 名称 2 版 3-8 店舗・端末・担当者 11 プリンター
'-------------------------------------------------------------------------------
Public Class CntHP
    Inherits UserControl

    Public mcntHP_NAME(11) As String

    Public Sub mcntHP_Init()
    End Sub

    Public Sub mcntHP_Disp()
    End Sub

End Class
