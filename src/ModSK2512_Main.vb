Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :SK2512 ルーティング別売上構成表 共通モジュール
'   機能説明  :フォーム・クラス間で共有する変数・構造体
'   備考      :
'-------------------------------------------------------------------------------
Public Module ModSK2512_Main

#Region "構造体定義"
    '-------------------------------------------------------------------------------
    '   機能      :各項目定義 (画面定義Xmlの項目レコード)
    '-------------------------------------------------------------------------------
    Public Structure 項目Data
        ''' <summary>
        ''' One record per screen item; gudt項目Data holds 24 of them, indexes 0 to 23. The initial
        ''' range is kept both as the strings mstrInitFrom and mstrInitTo and as the Long values
        ''' mlngInitFrom and mlngInitTo.
        ''' </summary>
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintWelvolorMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    '-------------------------------------------------------------------------------
    '   機能      :チェックボックス・ラジオボックス定義 (同じ項目構成)
    '-------------------------------------------------------------------------------
    Public Structure チェックボックス項目Data
        ''' <summary>
        ''' A group box's position and size followed by eight fixed slots, each a flag, an X and Y
        ''' position and a name; the slots are addressed by field name, not by index, so a ninth
        ''' option needs new fields.
        ''' </summary>
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        Dim mblnchkNm1Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mstrchkNm1 As String
        Dim mblnchkNm2Flag As Boolean
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mstrchkNm2 As String
        Dim mblnchkNm3Flag As Boolean
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mstrchkNm3 As String
        Dim mblnchkNm4Flag As Boolean
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mstrchkNm4 As String
        Dim mblnchkNm5Flag As Boolean
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mstrchkNm5 As String
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm6 As String
        Dim mblnchkNm7Flag As Boolean
        Dim mintchkNm7_X As Integer
        Dim mintchkNm7_Y As Integer
        Dim mstrchkNm7 As String
        Dim mblnchkNm8Flag As Boolean
        Dim mintchkNm8_X As Integer
        Dim mintchkNm8_Y As Integer
        Dim mstrchkNm8 As String
    End Structure

    '-------------------------------------------------------------------------------
    '   機能      :帳票ヘッダー定義
    '-------------------------------------------------------------------------------
    Public Structure 帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty fixed header name slots in one record; gudt帳票ヘッダー項目Data holds five such records,
        ''' indexes 0 to 4.
        ''' </summary>
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    '-------------------------------------------------------------------------------
    '   機能      :起動パラメータ(Command)
    '-------------------------------------------------------------------------------
    Public Structure CommandData
        ''' <summary>
        ''' One startup argument string; gudtCommandData holds six of them, indexes 0 to 5.
        ''' </summary>
        Dim mstrCommand As String
    End Structure

    '-------------------------------------------------------------------------------
    '   機能      :明細項目
    '-------------------------------------------------------------------------------
    Public Structure ItemData
        Dim intBUMON As Integer
    End Structure
#End Region

#Region "変数定義"
    Public Const gstrPGMID As String = "SK2512"
    Public Const gstrName As String = "SK2512"
    Public Const gstrVER As String = "Ver 1.0.0"

    '--- 共通クラス・フォーム ---
    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTenpo
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSystm As New clsSystm
    Public gobj日付管理 As New cls日付管理
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>
    ''' A separate, unopened connection object. clsCommDB.pfcDBOpen replaces its own mcnnMate with a
    ''' new object, so any field meant to use the open connection must be assigned from gobjCommDB
    ''' after pfcDBOpen has returned True.
    ''' </summary>
    Public mcnnMate As New OracleConnection

    '--- 初期設定 ---
    Public gstrAPL_PATH As String
    ''' <summary>
    ''' gintIni会社, gintIni店舗 and gintIni端末 are read directly by Frm集計明細 when it binds KAISYA, TENPO
    ''' and TNMTNO, so they must be set before a summary runs.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer

    '--- システム ---
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gint処理タイプ As Integer

    '--- 画面定義 ---
    Public gudt項目Data(23) As 項目Data
    ''' <summary>
    ''' An upper bound of n gives n + 1 elements: three check box groups (0 to 2) and four radio
    ''' groups (0 to 3), both using the same record type.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As チェックボックス項目Data
    Public gudtラジオボックス項目Data(3) As チェックボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    Public gudtCommandData(5) As CommandData
    Public gHeaderTitle As String
    Public gstrPrinterNm As String
    Public gintPrintType As Integer

    '--- データ ---
    Public gdtbMain As New DataTable
    Public gdtbBumon_Sub As New DataTable
    Public gItemData As ItemData
    Public gstrTENPO As String
    Public gstrKISETU As String
    Public GstrSSDate As String
    Public gdecUkeiT As Decimal
    Public gdecSoriT As Decimal
    ''' <summary>
    ''' Seven elements each, indexes 0 to 6.
    ''' </summary>
    Public gdecUkeiS(6) As Decimal
    Public gdecSoriS(6) As Decimal

    '--- ランク処理 (未使用ルーチン用) ---
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gstrNameT As String
    Public gstrNameY As String
    Public gintRank_A As Integer
    Public gintRank_B As Integer
    Public gdecTU_Kosu As Decimal
    Public gdecTU_URkei As Decimal
    Public gdecTS_Kosu As Decimal
    Public gdecTS_Ukei As Decimal
    Public gdecTZ_Kosu As Decimal
    Public gdecTZ_Ukei As Decimal
    Public gdecTA_ritu As Decimal
    Public gdecTA_kin As Decimal
    ''' <summary>
    ''' Seventeen counters, indexes 0 to 16.
    ''' </summary>
    Public gintZone_Count(16) As Integer

    '--- ファンクションキー色 ---
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

End Module
