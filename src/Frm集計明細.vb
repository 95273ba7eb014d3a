Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :集計明細
'   機能説明  :売上明細をパラメータの条件で絞り込み、グループ順に集計する
'   備考      :
'-------------------------------------------------------------------------------
Public Class Frm集計明細
    Inherits Form

    Public Structure Para基本
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim intGroup As Integer
    End Structure

    Public Structure Para取得
        Dim blnGetFlag As Boolean
    End Structure

    Public gcnnMate As OracleConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer
    Public gblnTanaJanFlag As Boolean
    Public gblnCancel As Boolean
    Public gPara基本(30) As Para基本
    Public gPara取得(51) As Para取得
    Public gPara明細(4) As Para取得
    Public gstrHINBANFrom As String
    Public gstrHINBANTo As String
    Public gudtOutTable_1 As New DataTable

    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public mblnTenpoFree As Boolean
    Public mudtBUMON_SET() As Integer
    Public mintBUMON_Free_MAX As Integer
    Public mblnBumonFree As Boolean
    Public mudtSIIRE_SET() As Integer
    Public mintSIIRE_Free_MAX As Integer
    Public mblnSiireFree As Boolean
    Public mudtMAKER_SET() As Integer
    Public mintMAKER_Free_MAX As Integer
    Public mblnMakerFree As Boolean
    Public mudtKISETU_SET() As Integer
    Public mintKISETU_Free_MAX As Integer
    Public mblnKisetuFree As Boolean

    Public Sub subPara_new()
    End Sub

End Class
