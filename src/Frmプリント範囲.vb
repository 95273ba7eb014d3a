Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :プリント範囲画面
'   機能説明  :画面定義から項目を作り、入力・ファンクションキーをホストフォームへイベントで渡す
'   備考      :
'-------------------------------------------------------------------------------
Public Class Frmプリント範囲
    Inherits Form

#Region "イベント定義"
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
#End Region

#Region "変数定義"
    Public mcnnMate As OracleConnection
    Public gobjCommDB As clsCommDB
    Public mstr画面定義_File As String
    Public gudtCommandData() As CommandData
    Public gudtチェックボックス項目Data() As チェックボックス項目Data
    Public gudtラジオボックス項目Data() As チェックボックス項目Data
    Public gudt項目Data() As 項目Data
    Public CntHP As New CntHP
    Public CntFP As New CntFP
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long

    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm季節選択 As New Frm季節選択

    Public txt店舗From As New WelvolorTextBox.WelvolorTextBox
    Public txt店舗To As New WelvolorTextBox.WelvolorTextBox
    Public txt年月From As New WelvolorTextBox.WelvolorTextBox
    Public txt年月To As New WelvolorTextBox.WelvolorTextBox
    Public txt日付From As New WelvolorTextBox.WelvolorTextBox
    Public txt日付To As New WelvolorTextBox.WelvolorTextBox
    Public txt大分類From As New WelvolorTextBox.WelvolorTextBox
    Public txt大分類To As New WelvolorTextBox.WelvolorTextBox
    Public txt分類From As New WelvolorTextBox.WelvolorTextBox
    Public txt分類To As New WelvolorTextBox.WelvolorTextBox
    Public txt部門From As New WelvolorTextBox.WelvolorTextBox
    Public txt部門To As New WelvolorTextBox.WelvolorTextBox
    Public txt仕入先From As New WelvolorTextBox.WelvolorTextBox
    Public txt仕入先To As New WelvolorTextBox.WelvolorTextBox
    Public txtメーカーFrom As New WelvolorTextBox.WelvolorTextBox
    Public txtメーカーTo As New WelvolorTextBox.WelvolorTextBox
    Public txt商品From As New WelvolorTextBox.WelvolorTextBox
    Public txt商品To As New WelvolorTextBox.WelvolorTextBox
    Public txt得意先From As New WelvolorTextBox.WelvolorTextBox
    Public txt得意先To As New WelvolorTextBox.WelvolorTextBox
    Public txt担当者From As New WelvolorTextBox.WelvolorTextBox
    Public txt担当者To As New WelvolorTextBox.WelvolorTextBox
    Public txtクラスFrom As New WelvolorTextBox.WelvolorTextBox
    Public txtクラスTo As New WelvolorTextBox.WelvolorTextBox
    Public txt委託From As New WelvolorTextBox.WelvolorTextBox
    Public txt委託To As New WelvolorTextBox.WelvolorTextBox
    Public txtレポートFrom As New WelvolorTextBox.WelvolorTextBox
    Public txtレポートTo As New WelvolorTextBox.WelvolorTextBox
    Public txtレジFrom As New WelvolorTextBox.WelvolorTextBox
    Public txtレジTo As New WelvolorTextBox.WelvolorTextBox
    Public txt品番From As New WelvolorTextBox.WelvolorTextBox
    Public txt品番To As New WelvolorTextBox.WelvolorTextBox
    Public txtカラーFrom As New WelvolorTextBox.WelvolorTextBox
    Public txtカラーTo As New WelvolorTextBox.WelvolorTextBox
    Public txtサイズFrom As New WelvolorTextBox.WelvolorTextBox
    Public txtサイズTo As New WelvolorTextBox.WelvolorTextBox
    Public txt季節From As New WelvolorTextBox.WelvolorTextBox
    Public txt季節To As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日From As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日To As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日２From As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日２To As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日３From As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日３To As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日４From As New WelvolorTextBox.WelvolorTextBox
    Public txt年月日４To As New WelvolorTextBox.WelvolorTextBox

    Public rbn1_1 As New RadioButton
    Public rbn1_2 As New RadioButton
    Public rbn1_3 As New RadioButton
    Public rbn1_4 As New RadioButton
    Public rbn1_5 As New RadioButton
    Public rbn1_6 As New RadioButton
    Public rbn1_7 As New RadioButton
    Public rbn1_8 As New RadioButton
    Public rbn2_1 As New RadioButton
    Public rbn2_2 As New RadioButton
    Public rbn2_3 As New RadioButton
    Public rbn2_4 As New RadioButton
    Public rbn2_5 As New RadioButton
    Public rbn2_6 As New RadioButton
    Public rbn2_7 As New RadioButton
    Public rbn2_8 As New RadioButton
    Public rbn3_1 As New RadioButton
    Public rbn3_2 As New RadioButton
    Public rbn3_3 As New RadioButton
    Public rbn3_4 As New RadioButton
    Public rbn3_5 As New RadioButton
    Public rbn3_6 As New RadioButton
    Public rbn3_7 As New RadioButton
    Public rbn3_8 As New RadioButton
#End Region

    Public Sub subFkey_Function()
    End Sub

    Public Sub Sub店舗自由選択()
    End Sub

    Public Sub Sub季節自由選択()
    End Sub

End Class
