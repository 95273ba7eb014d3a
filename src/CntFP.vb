Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :ファンクションキー表示コントロール
'   機能説明  :キー表示・メッセージ・プログレスバー
'   備考      :cntsubFP_Disp 1 キー 5 メッセージ 6 プログレスバー
'-------------------------------------------------------------------------------
Public Class CntFP
    Inherits UserControl

    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    Public mcntFPintPbar(1) As Integer

    Public Sub mcntFP_Init()
    End Sub

    Public Sub cntsubFP_Disp(ByVal intType As Integer)
    End Sub

End Class
