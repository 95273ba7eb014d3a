Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :ルーティング別売上構成表 帳票
'   機能説明  :gintPrintType 1 プレビュー 2 印字 3 PDF
'   備考      :
'-------------------------------------------------------------------------------
Public Class mFrmRptPrint
    Inherits Form

End Class
