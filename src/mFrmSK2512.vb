' Builds a department sales-composition report. Load reads shared settings, opens or shares the
' database connection and turns a screen-definition XML into global item, check-box, radio and
' header tables. Shown then hands control to the shared print-range dialog, whose events call the
' handlers here. A function key checks the input and seeds a main table with one row per
' department. It then sets filters on the detail-aggregation form, shows it, and folds the rows it
' returns into sales and gross-profit columns for seven item-class bands. The sorted table goes to
' the report form for preview, print or PDF, or is written as CSV with a total row and a share
' row.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

''' <summary>
''' Startup form launched by Main. The report logic runs through handlers attached to the global
''' print-range dialog. The form's own fields hold only the screen definition, the raw command line
''' and a few per-session flags, while the connection, item tables and main table live in globals
''' shared with other modules and forms.
''' </summary>
Public Class mFrmSK2512


#Region "変数定義"
    ''' <summary>
    ''' Path relative to the application folder. subXml_画面定義_Read prefixes gstrAPL_PATH to it, and
    ''' Shown passes the same relative value to the print-range dialog. The leading backslash is
    ''' needed because Application.StartupPath has no trailing separator.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\SK2512_ﾙｰﾃｨﾝｸﾞ別売上構成表.xml"
    ''' <summary>
    ''' Set to True only when Load opened the connection itself through pfcDBOpen. FormClosed closes
    ''' the connection only in that case, so a connection that was already open when Load ran is
    ''' left open.
    ''' </summary>
    Dim mblnDBOpen As Boolean           'データベースオープンStatus

    Dim mstrXml画面定義_File As String
    ''' <summary>
    ''' The same encoding is used to read the definition file and to write the default one, so a
    ''' file written by subXML_NoFile is read back with its Japanese labels intact.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Each member is one comma-separated record. subXml_to_項目Data splits each record and copies
    ''' its fields by position into the global tables that the dialog and the filter code read.
    ''' </summary>
    Public mXml画面定義 As XmlData

    ''' <summary>
    ''' A single serializer instance serves both Deserialize in the reader and Serialize when the
    ''' default file is written, so both use the same element layout.
    ''' </summary>
    Dim serializer As System.Xml.Serialization.XmlSerializer = _
                           New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' XmlSerializer maps each field of this structure to an element of the same name. Renaming or
    ''' reordering a field therefore changes what an existing definition file must contain. Fields
    ''' declared with Dim in a Structure are public, which the serializer requires.
    ''' </summary>
    Structure XmlData
        ''' <summary>
        ''' Header record that names the field order of the item records (Dummy, Name, Flag, Key,
        ''' PosX and so on). It is written to the file but is not one of the records
        ''' subXml_to_項目Data splits.
        ''' </summary>
        Dim Xml名称 As String
        Dim Xmlタイトル As String

        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String

        ''' <summary>
        ''' These four date items go to item slots 20 to 23. The flag of slot 21 decides whether
        ''' Fncデータ取得実行 adds a sale-date filter.
        ''' </summary>
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String

        ''' <summary>
        ''' Check-box and radio records use their own layout. After the ignored first field come the
        ''' flag, group caption, X, Y, width and height, then eight groups of flag, X, Y and
        ''' caption.
        ''' </summary>
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String

        ''' <summary>
        ''' Three radio groups go to radio slots 1 to 3. sub条件把握 reads groups 1 and 3 as ranking
        ''' axes and group 2 as a period type.
        ''' </summary>
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String

        ''' <summary>
        ''' Header records A to D are parsed into report-header slots 1 to 4 in that order.
        ''' fncCSV_Write_Title builds the CSV column titles from A (group names) and B (per-column
        ''' labels).
        ''' </summary>
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        ''' <summary>
        ''' A non-blank value is shown in header slot 11 and copied to gstrPrinterNm. A blank value
        ''' leaves both unchanged.
        ''' </summary>
        Dim Xmlプリンター As String
    End Structure
    ''' <summary>
    ''' Fncデータ取得実行 resets this counter, adds the number of aggregation output rows, and then
    ''' replaces it with the final main-table row count. A zero count triggers the no-data message.
    ''' </summary>
    Dim mdecRec_Cnt As Decimal
    Dim mdecRec_Cnt_M As Decimal
    Dim mdecRec_Cnt_T As Decimal
    '-------------------------------------------------------------------------------
    '   機能      :手入力関数
    '   返り値    :なし
    '   機能説明  :
    '   備考      :Send
    '-------------------------------------------------------------------------------
    Private mTxtBox As WelvolorTextBox.WelvolorTextBox
    ''' <summary>
    ''' Holds the raw command-line text captured in Load. The last step of subXml_to_項目Data splits
    ''' it on commas into gudtCommandData.
    ''' </summary>
    Private mintTag As Integer          '項目数
    Private mstrCommand As String       'Command項目
    ''' <summary>
    ''' Item number from the last gFrmプリント範囲_Got call. A repeated focus event for the same item
    ''' returns early, so work tied to entering an item runs once per change of item.
    ''' </summary>
    Private mintBakGot_e As Integer


    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    ''' <summary>
    ''' Becomes True the first time item 105 gets focus and is not reset anywhere in this form. The
    ''' season free-selection dialog therefore opens automatically only once per session.
    ''' </summary>
    Private mblnkisetFree_Get As Boolean = False

#End Region


    '-------------------------------------------------------------------------------
    '   機能      :MainProgram 
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    <System.STAThread()> _
    Public Shared Sub Main()
        ' Application.Run keeps the message loop alive until this form closes. Shown closes it
        ' when the print-range dialog returns, so that moment ends the program.
        System.Windows.Forms.Application.Run(New mFrmSK2512)
    End Sub

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub


    '*******************************************************************************
    '*******************************************************************************

    '-------------------------------------------------------------------------------
    '   機能      :終了
    '   返り値    :なし
    '   機能説明  :処理終了
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub mFrmSK2512_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The session's staff number, level and last CSV path are written back into the shared
        ' settings object before psb共通終了 runs, so that call sees this session's values. Staff 123,
        ' for example, is stored as "00123" and level 2 as "2".
        ModSK2512_Main.gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ModSK2512_Main.gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        ModSK2512_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()

        ' The connection is closed only when this form opened it. A connection handed in already
        ' open belongs to whoever opened it.
        If mblnDBOpen = True Then
            ModSK2512_Main.gobjCommDB.mcnnMate.Close()
        End If


        ' The global references are dropped last, after the connection they share has been closed.
        ' gFrmプリント範囲_Lost checks gFrmプリント範囲 for Nothing before using it.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :起動時処理
    '   返り値    :なし
    '   機能説明  :共通クラス作成・初期処理呼出し
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub mFrmSK2512_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Const PGNAME As String = "mFrmSK2512.Load"

        '--- PG環境設定 ---
        gstrAPL_PATH = Application.StartupPath                              'Apl_PATH設定
        gobjCommDB.mstrPATH = gstrAPL_PATH                                  'Xml初期設定読込PATH
        ' The settings path must be set before pfc共通開始, and the Xml初期設定 values copied below are
        ' read only after this call. On failure, End stops the process at once, so FormClosed does
        ' not run and nothing is written back.
        If gobjCommDB.pfc共通開始(Nothing) = False Then            'PG環境取得に失敗
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' If the module-level connection is closed, a new one is opened through gobjCommDB and
        ' copied to the module variable. Otherwise the already-open module connection is handed to
        ' gobjCommDB. Either way both names end up on one connection.
        If mcnnMate.State = ConnectionState.Closed Then                     'データベースの接続チェック
            If gobjCommDB.pfcDBOpen() = False Then                          'データベースの接続
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate                              'PG(mdl)設定
                mblnDBOpen = True
            End If
        Else
            gobjCommDB.mcnnMate = mcnnMate                                  'clsCommDB設定
            mblnDBOpen = False
        End If


        ' Every helper object and form gets the same connection, so every query in this session
        ' goes through it. These assignments must come after the open/share step above, or the
        ' helpers would hold the previous value.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate


        ' The same gobjCommDB instance is shared, so message lookups and the CSV/PDF file-dialog
        ' state are common to this form, the helper objects and the dialog.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '--- システム日付取得 ---
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time
        ' Each setting is stored as text. CInt and CLng throw on a blank or non-numeric value, and
        ' Load has no handler here, so a damaged settings file stops startup at this point.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast

        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)

        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)

        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター

        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)

        ' This must be captured before the XML read on the following lines, because
        ' subXml_to_項目Data ends by splitting mstrCommand into gudtCommandData.
        mstrCommand = Microsoft.VisualBasic.Command()

        '---Xmlファイル設定 ---
        Call subXml_画面定義_Read()
        ' The system master is cleared, the company is set in slot 0, and the record is fetched.
        ' The fiscal-start and closing-day values in slot 0 are then copied to globals and to the
        ' date manager.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' The date manager receives the week start, fiscal start and closing day.
        ' gFrmプリント範囲_Disp_New_Go later asks it for the month range shown in the date boxes.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' These lines overwrite the start date and time taken from the database clock above with
        ' the local clock, as yyyyMMdd and HHmmss integers. For example, 14:05:09 becomes 140509.
        gintSTART_Date = CInt(Format(Now, "yyyyMMdd"))
        gintSTART_Time = CInt(Format(Now, "HHmmss"))

        ' The main table's columns are built once, here. Later runs only clear rows. Calling
        ' subMainDataTable_Set a second time would try to add columns that already exist.
        Call subMainDataTable_Set()

    End Sub

#Region "イベント処理"

   
    '-------------------------------------------------------------------------------
    '   機能      :開始処理
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub FrmSK2512_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim intI As Integer

        '*****************  ここから変更不可  ********************
        'Handlerの生成
        AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
        ' Form.Shown fires only the first time a form is displayed, so each handler is attached
        ' once. Every dialog event with a matching name is routed to the public handlers of this
        ' form.
        AddHandler gFrmプリント範囲.Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
        AddHandler gFrmプリント範囲.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
        AddHandler gFrmプリント範囲.Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
        AddHandler gFrmプリント範囲.Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
        AddHandler gFrmプリント範囲.Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
        AddHandler gFrmプリント範囲.Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

        '項目設定
        gFrmプリント範囲.mstr画面定義_File = mstr画面定義_File
        'コマンドデータ数
        ReDim gFrmプリント範囲.gudtCommandData(gudtCommandData.Length)
        ' The ReDim on the line before is replaced at once by this assignment. The dialog's field
        ' then refers to the same array object as the module global, so later writes through
        ' either name are seen by both. The same applies to the check, radio and item tables
        ' below.
        gFrmプリント範囲.gudtCommandData = gudtCommandData
        'チェックボックスデータ数
        ReDim gFrmプリント範囲.gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
        gFrmプリント範囲.gudtチェックボックス項目Data = gudtチェックボックス項目Data
        'ラジオボックスデータ数
        ReDim gFrmプリント範囲.gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
        gFrmプリント範囲.gudtラジオボックス項目Data = gudtラジオボックス項目Data
        'テキスト項目
        ReDim gFrmプリント範囲.gudt項目Data(gudt項目Data.Length)
        gFrmプリント範囲.gudt項目Data = gudt項目Data

        ' Slot 0 is the title record, and its Memo1 field is padded with spaces, hence TrimEnd.
        ' For the window caption both full-width and ASCII spaces are removed and the program ID
        ' is placed in front.
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

        'タイトル表示
        gFrmプリント範囲.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")


        'ヘッダーコントロール項目Name設定
        gFrmプリント範囲.CntHP.mcntHP_Init()
        ' Header-panel slots 0 to 8 hold the title, name, version and store/terminal/staff pairs.
        ' Slot 8 is set again after the function keys, with zero padding.
        gFrmプリント範囲.CntHP.mcntHP_NAME(0) = gHeaderTitle  'タイトル
        gFrmプリント範囲.CntHP.mcntHP_NAME(1) = gstrName '変更NG
        gFrmプリント範囲.CntHP.mcntHP_NAME(2) = gstrVER '変更NG
        gFrmプリント範囲.CntHP.mcntHP_NAME(3) = "店舗番号:" '変更NG
        gFrmプリント範囲.CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0") '変更NG
        gFrmプリント範囲.CntHP.mcntHP_NAME(5) = "端末番号:" '変更NG
        gFrmプリント範囲.CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0") '変更NG
        gFrmプリント範囲.CntHP.mcntHP_NAME(7) = "担当者:" '変更NG
        gFrmプリント範囲.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0") '変更NG


        'プリンター表示
        If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
            ' Only a non-blank printer name from the definition is shown. Otherwise slot 11 keeps
            ' whatever mcntHP_Init left there.
            gFrmプリント範囲.CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
        End If

        gFrmプリント範囲.CntHP.mcntHP_Disp()


        'ファンクションキー項目設定
        gFrmプリント範囲.CntFP.mcntFP_Init()
        ' Each key index has an enable flag, a key label, a button caption and two colours. Keys
        ' 3, 9, 12, 13 and 17 are defined here with their flag off.
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(0) = True
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(1) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(1) = "F1"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(1) = "終了"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(1) = Color.LightCoral
        gFrmプリント範囲.CntFP.mcntFPcolFColor(1) = Color.Black

        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(3) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(3) = "F3"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(3) = "中止"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(3) = Color.LightPink
        gFrmプリント範囲.CntFP.mcntFPcolFColor(3) = Color.Red
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(5) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(5) = "F5"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(5) = "表示"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(5) = gcolB表示
        gFrmプリント範囲.CntFP.mcntFPcolFColor(5) = gcolF表示

        '印字
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(6) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(6) = "F6"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(6) = "即印字"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(6) = gcolB即印字
        gFrmプリント範囲.CntFP.mcntFPcolFColor(6) = gcolF即印字

        '-----******----- PDF設定(2013/01/17) -----******-----
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(7) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(7) = "F7"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
        gFrmプリント範囲.CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(8) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(8) = "F8"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
        gFrmプリント範囲.CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(9) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(9) = "F9"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(9) = "再分析"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
        gFrmプリント範囲.CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ


        '実行
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(12) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(12) = "F12"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(12) = "実行"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(12) = Color.White
        gFrmプリント範囲.CntFP.mcntFPcolFColor(12) = Color.Black

        '担当者
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(13) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(13) = "F1 "
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(13) = "担当者"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(13) = Color.LightGray
        gFrmプリント範囲.CntFP.mcntFPcolFColor(13) = Color.Black
        '設定
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(17) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(17) = "F5 "
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(17) = "設定"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(17) = Color.LightGray
        gFrmプリント範囲.CntFP.mcntFPcolFColor(17) = Color.Black
        ' This copies the defined flags into the dialog's live Fkey array for keys 1 to 24. The
        ' lines after the header refresh then overwrite some of them.
        For intI = 1 To 24
            gFrmプリント範囲.Fkey(intI) = gFrmプリント範囲.CntFP.mcntFPintF_FUNC(intI)
        Next

        gFrmプリント範囲.CntFP.cntsubFP_Disp(1)

        'エラー発生による移動の場合FLAGをおろす
        gFrmプリント範囲.mblnChk_Cancel = False

        'タイトル表示(Frmプリント範囲)
        gFrmプリント範囲.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
        gFrmプリント範囲.CntHP.mcntHP_Disp()


        'ファンクション表示ON
        gFrmプリント範囲.Fkey(1) = True
        gFrmプリント範囲.Fkey(3) = True
        gFrmプリント範囲.Fkey(5) = True
        gFrmプリント範囲.Fkey(6) = True
        gFrmプリント範囲.Fkey(7) = True
        gFrmプリント範囲.Fkey(8) = True
        gFrmプリント範囲.Fkey(12) = False
        gFrmプリント範囲.Fkey(13) = True
        gFrmプリント範囲.Fkey(17) = True
        '----------------------------------------------------------

        '  ファンクションキー表示
        gFrmプリント範囲.subFkey_Function()

        '  Command処理
        Call subCommand_処理()

        '  開始処理
        gFrmプリント範囲.ShowDialog()
        ' ShowDialog above blocks for the whole session; closing this form afterwards ends
        ' Application.Run and with it the program. Mono ignores Close on a disabled form, so the
        ' designer's Enabled = False is lifted first.
        Me.Enabled = True
        Me.Close()

    End Sub

#End Region

    '---------------------------------------------------------------------------
    '   機能      :起動パラメータ(Command)
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subCommand_処理()

        ' Only the first comma field of the command line is used. A blank field gives type 0;
        ' otherwise Val reads the leading number, so "12abc" gives 12 and "abc" gives 0.
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrCommand)
        End If

    End Sub

#Region "XML処理"

    '-------------------------------------------------------------------------------
    '   機能      :Xml画面定義読込
    '   返り値    :なし
    '------------------------------------------------------------------------------
    Private Sub subXml_画面定義_Read()

        ' Application.StartupPath has no trailing backslash, so it is joined directly to the
        ' relative path that starts with one.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' An existing file is deserialized and parsed. A missing file is first created from the
        ' built-in defaults, and those defaults are then parsed in the same way.
        If IO.File.Exists(mstrXml画面定義_File) Then
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                ' The parse step is inside the Try as well. A non-numeric or missing field in any
                ' record, not only an XML syntax error, lands in the Catch below.
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                sr.Close()
                Call subXml_to_項目Data()
            Catch oExcept As Exception
                ' On failure, message 90 is shown if found, the reader is closed on this path too,
                ' and the form is asked to close.
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                Me.Close()

            End Try
        Else
            ' subXML_NoFile fills mXml画面定義 and writes it to disk. subXml_to_項目Data then reads the
            ' in-memory copy, so the new file is not read back in this session.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If

    End Sub

    Private Sub subXML_NoFile()

        ' Field positions used by every item record, counted from 0: Dummy, Name, Flag, Key, PosX,
        ' PosY, Index, Tabs, Home, Order, Note, NoteContents, ToTxtFlag, InitFrom, InitTo,
        ' MaxByte, CopyFlag, Memo1, Memo2. The trailing comma adds an empty element that is never
        ' read.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,WelvolorMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,ﾙｰﾃｨﾝｸﾞ別売上構成表                                        ,                  ,"
        ' Worked example: Flag "0010" becomes 10 in slot 1. Because it is not 1, its ToTxtFlag
        ' becomes 0. When gintIni処理店舗 is 99999, flag 10 makes the filter code use the list of
        ' selected stores instead of the From/To boxes.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0010,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,対象日付*:     ,0000,001,0220,0185,0000,0000,0900,00000,0002,日付                  ,000000001,0000000000000,0000088888888,0000000007,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0315,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0365,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        ' Slot 13 stores InitFrom 70 and InitTo 90 as Long values. sub条件把握 reads the same pair of
        ' text boxes as gintRank_A and gintRank_B for the rank thresholds.
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0520,0000,0000,0999,00001,0001,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' This is the only record whose InitFrom is blank and whose InitTo is letters. That is why
        ' sub各項目定義変換処理 keeps slot 16 as strings: CLng would throw on either value.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        ' Season uses flag 10 like the store record. Slot 19 therefore takes the selected-season
        ' list path in both sub集計明細_共通項目作成 and subTanakan_季節.
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0010,021,0220,0160,0002,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        ' Both period records have flag 1. The flag of slot 21 (the second one) switches on the
        ' sale-date filter in Fncデータ取得実行.
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0001,001,0220,0215,0003,0001,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0001,001,0220,0265,0004,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        ' Check-box layout example: flag 0, caption, X 220, Y 430, width 590, height 62, followed
        ' by eight entries of flag, X, Y and caption. CInt accepts leading zeros such as "062".
        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' The full-width space before Dummy ends up in element 0, which the radio parser never
        ' reads, so it does not shift any field.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        ' Seven group names follow Dummy. fncCSV_Write_Title reads entries 1 to 7 of this record
        ' as the titles of the seven column pairs.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,中国ＯＲＧ,韓国ＯＲＧ,ＱＯＥＭ,国内ＯＲＧ,ＯＥＭ,Ｖ／ＢＵＹ,Ｕ／ＢＵＹ,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,アイテム区分,,売上,粗利,売上,粗利,売上,粗利,売上,粗利,売上,粗利,売上,粗利,売上,粗利,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,ｱｲﾃﾑ,ｱｲﾃﾑ名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,分類小計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xmlプリンター = ""

        '--- Xmlファイル書込み ----
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' The file is overwritten (append False) using Shift_JIS. This write is not inside a Try,
        ' so a failure such as a read-only folder propagates out of Load.
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :初期設定・Xml項目設定
    '   返り値    :なし
    '------------------------------------------------------------------------------
    Private Sub subXml_to_項目Data()

        Dim strX() As String

        gudt項目Data(0).mintHome = 14

        ' The slot numbers are fixed: 0 title, 1 store through 19 season, 20 to 23 dates. Other
        ' methods refer to these indices directly, for example 1 for store, 6 for department, 16
        ' for 品番, 19 for season and 21 for the sale date.
        strX = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strX, 0)

        strX = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strX, 1)
        strX = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strX, 2)
        strX = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strX, 3)
        strX = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strX, 4)
        strX = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strX, 5)
        strX = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strX, 6)
        strX = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strX, 7)
        strX = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strX, 8)
        strX = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strX, 9)
        strX = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strX, 10)
        strX = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strX, 11)
        strX = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strX, 12)
        strX = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strX, 13)
        strX = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strX, 14)
        strX = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strX, 15)
        strX = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strX, 16)

        strX = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strX, 17)
        strX = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strX, 18)
        strX = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strX, 19)

        strX = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strX, 20)
        strX = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strX, 21)
        strX = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strX, 22)
        strX = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strX, 23)

        ' Check-box and radio slots start at 1. The dialog and sub条件把握 rely on this numbering.
        strX = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strX, 1)
        strX = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strX, 2)

        strX = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strX, 1)
        strX = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strX, 2)
        strX = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strX, 3)

        ' Header records go to slots 1 to 4 in A to D order. fncCSV_Write_Title reads slot 1 as
        ' group names and slot 2 as column labels.
        strX = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strX, 1)
        strX = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strX, 2)
        strX = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strX, 3)
        strX = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strX, 4)

        gstrPrinterNm = mXml画面定義.Xmlプリンター


        ' The command line is parsed last. With an empty command line, Split returns one empty
        ' string, so command slot 1 becomes "" and subCommand_処理 sets the process type to 0.
        strX = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strX)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :チェックボックス項目データ作成
    '   返り値    :なし
    '------------------------------------------------------------------------------
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal int As Integer)

        ' The fields are positional: element 0 is ignored, 1 to 6 are the group settings, and
        ' entry k (1 to 8) uses elements 3+4k to 6+4k. A record with fewer than 39 elements throws
        ' IndexOutOfRangeException.
        gudtチェックボックス項目Data(int).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(int).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(int).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(int).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(int).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(int).mintSizeHeight = CInt(strData(6))
        ' CBool accepts numeric text here, so "1" gives True and "0" gives False. Any other
        ' non-numeric text that is not True or False throws.
        gudtチェックボックス項目Data(int).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(int).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(int).mintchkNm1_Y = CInt(strData(9))
        ' Entry captions are trimmed, but the group caption in element 2 is kept as written,
        ' including padding.
        gudtチェックボックス項目Data(int).mstrchkNm1 = strData(10).Trim
        gudtチェックボックス項目Data(int).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(int).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(int).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(int).mstrchkNm2 = strData(14).Trim
        gudtチェックボックス項目Data(int).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(int).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(int).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(int).mstrchkNm3 = strData(18).Trim
        gudtチェックボックス項目Data(int).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(int).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(int).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(int).mstrchkNm4 = strData(22).Trim
        gudtチェックボックス項目Data(int).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(int).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(int).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(int).mstrchkNm5 = strData(26).Trim
        gudtチェックボックス項目Data(int).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(int).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(int).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(int).mstrchkNm6 = strData(30).Trim
        gudtチェックボックス項目Data(int).mblnchkNm7Flag = CBool(strData(31))
        gudtチェックボックス項目Data(int).mintchkNm7_X = CInt(strData(32))
        gudtチェックボックス項目Data(int).mintchkNm7_Y = CInt(strData(33))
        gudtチェックボックス項目Data(int).mstrchkNm7 = strData(34).Trim
        gudtチェックボックス項目Data(int).mblnchkNm8Flag = CBool(strData(35))
        gudtチェックボックス項目Data(int).mintchkNm8_X = CInt(strData(36))
        gudtチェックボックス項目Data(int).mintchkNm8_Y = CInt(strData(37))
        gudtチェックボックス項目Data(int).mstrchkNm8 = strData(38).Trim

    End Sub

    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal int As Integer)

        ' Same positional layout and bounds as the check-box parser, written into the radio table.
        gudtラジオボックス項目Data(int).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(int).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(int).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(int).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(int).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(int).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(int).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(int).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(int).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(int).mstrchkNm1 = strData(10).Trim
        gudtラジオボックス項目Data(int).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(int).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(int).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(int).mstrchkNm2 = strData(14).Trim
        gudtラジオボックス項目Data(int).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(int).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(int).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(int).mstrchkNm3 = strData(18).Trim
        gudtラジオボックス項目Data(int).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(int).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(int).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(int).mstrchkNm4 = strData(22).Trim
        gudtラジオボックス項目Data(int).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(int).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(int).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(int).mstrchkNm5 = strData(26).Trim
        gudtラジオボックス項目Data(int).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(int).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(int).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(int).mstrchkNm6 = strData(30).Trim
        gudtラジオボックス項目Data(int).mblnchkNm7Flag = CBool(strData(31))
        gudtラジオボックス項目Data(int).mintchkNm7_X = CInt(strData(32))
        gudtラジオボックス項目Data(int).mintchkNm7_Y = CInt(strData(33))
        gudtラジオボックス項目Data(int).mstrchkNm7 = strData(34).Trim
        gudtラジオボックス項目Data(int).mblnchkNm8Flag = CBool(strData(35))
        gudtラジオボックス項目Data(int).mintchkNm8_X = CInt(strData(36))
        gudtラジオボックス項目Data(int).mintchkNm8_Y = CInt(strData(37))
        gudtラジオボックス項目Data(int).mstrchkNm8 = strData(38).Trim

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :各項目データ作成
    '   返り値    :なし
    '------------------------------------------------------------------------------
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal int As Integer)

        ' Converts one item record into slot int; a missing field or non-numeric number field
        ' throws and is caught by the reader's handler.
        gudt項目Data(int).mstrName = strData(1)
        ' Flag decides how the filter code treats the item: 0 means skip, 1 means From/To boxes,
        ' and 10 or 11 means the free-selection list for the items that support it.
        gudt項目Data(int).mintFlag = CInt(strData(2))
        gudt項目Data(int).mintKey = CInt(strData(3))
        gudt項目Data(int).mintPosX = CInt(strData(4))
        gudt項目Data(int).mintPosY = CInt(strData(5))
        gudt項目Data(int).mintIndex = CInt(strData(6))
        gudt項目Data(int).mintTabStop = CInt(strData(7))
        gudt項目Data(int).mintHome = CInt(strData(8))
        gudt項目Data(int).mintOrder = CInt(strData(9))
        gudt項目Data(int).mintNoteFlag = CInt(strData(10))
        gudt項目Data(int).mstrNoteContents = strData(11)

        ' ToTxtFlag is kept only when Flag is exactly 1. For flag 10 it is forced to 0. When it is
        ' not 1, the filter code uses the From value for both ends of the range.
        If gudt項目Data(int).mintFlag = 1 Then
            gudt項目Data(int).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(int).mintToTxtFlag = 0
        End If

        ' Slot 16 keeps its range as strings and trims only the To value. Every other slot
        ' converts with CLng, so "0000000099999" becomes 99999, while a blank or letter value
        ' there would throw.
        If int = 16 Then
            gudt項目Data(int).mstrInitFrom = strData(13)
            gudt項目Data(int).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(int).mlngInitFrom = CLng(strData(13))
            gudt項目Data(int).mlngInitTo = CLng(strData(14))
        End If
        gudt項目Data(int).mintWelvolorMaxByte = CInt(strData(15))
        gudt項目Data(int).mintCopyFlag = CInt(strData(16))
        ' Memo1 is stored untrimmed. Shown applies TrimEnd when it uses the title record's Memo1.
        gudt項目Data(int).mstrMemo1 = strData(17)
        gudt項目Data(int).mstrMemo2 = strData(18)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :Command項目Data取得
    '   返り値    :なし
    '   機能説明  :
    '   備考      :Command,
    '-------------------------------------------------------------------------------
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim ii As Integer
        ' Up to five comma fields are copied into command slots 1 to 5, and extra fields are
        ' ignored. Slots with no matching field keep their earlier contents.
        For ii = 0 To strData.GetUpperBound(0)
            Select Case ii
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next

    End Sub

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal int As Integer)

        ' All thirty positions are read, so each header record needs at least 31 comma-separated
        ' elements. Trailing empty fields count, which is why the defaults end in long runs of
        ' commas.
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm10 = strData(10)

        gudt帳票ヘッダー項目Data(int).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm20 = strData(20)

        gudt帳票ヘッダー項目Data(int).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(int).mstrHeaderNm30 = strData(30)

    End Sub

#End Region

#Region "イベント処理 "
    '-------------------------------------------------------------------------------
    '   機能      :各項目イベント処理 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub

    ''' <summary>
    ''' Runs when the dialog reports it is shown. The title is restored in the header panel and the
    ''' cursor starts in the store From box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            'タイトル表示
            gFrmプリント範囲.CntHP.mcntHP_NAME(0) = gHeaderTitle
            gFrmプリント範囲.CntHP.mcntHP_Disp()

            .txt店舗From.Focus()
        End With

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : Disp_New_Go() プリント範囲 
    '   返り値    :なし
    '   機能説明  : 起動時/[F8]終了時
    '               キャンセル時
    '               初期データ設定
    '------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Disp_New_Go()

        ' Start and end are both set to the run date before the date manager computes its ranges.
        ' The month start and end are then read back from it.
        gobj日付管理.mintStartDate = gintSTART_Date
        gobj日付管理.mintEndDate = gintSTART_Date
        gobj日付管理.Fnc日付範囲取得()
        gobj日付管理.Fnc年月範囲取得()

        ' Integer dates are shown with slashes after the fourth and sixth digits. For example,
        ' 12345678 becomes "1234/56/78". Both period pairs get the same month range.
        gFrmプリント範囲.txt年月日From.Text = Format(gobj日付管理.mintStart月日付, "0000/00/00")
        gFrmプリント範囲.txt年月日２From.Text = Format(gobj日付管理.mintStart月日付, "0000/00/00")

        gFrmプリント範囲.txt年月日To.Text = Format(gobj日付管理.mintEnd月日付, "0000/00/00")
        gFrmプリント範囲.txt年月日２To.Text = Format(gobj日付管理.mintEnd月日付, "0000/00/00")

        With gFrmプリント範囲
            ' When the store setting is 99999 and the store item flag is 1, the cursor goes to the
            ' store box. With any other flag, such as the default 10, focus goes to the date box
            ' and the free store selection opens. Otherwise the cursor goes to the single date
            ' box.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else

                    .txt年月日From.Focus()
                    Call .Sub店舗自由選択()

                End If
            Else
                .txt日付From.Focus()
            End If
        End With

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :各項目イベント処理 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        With gFrmプリント範囲

            Select Case e

            End Select
        End With

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 各項目イベント処理
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)


        ' A lost-focus event after FormClosed has set the dialog reference to Nothing is ignored.
        If gFrmプリント範囲 Is Nothing = True Then Exit Sub
        With gFrmプリント範囲

            If .mblnChk_Cancel = False Then
                Select Case e

                End Select
            End If
            ' The cancel flag is cleared on every call, so a cancel set elsewhere suppresses at
            ' most one lost-focus check.
            .mblnChk_Cancel = False
        End With

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :各項目イベント処理 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :各項目イベント処理 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e

            Case 1
            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 各項目イベント処理
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 各項目イベント処理
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)


        Select Case e

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select


    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 各項目イベント処理
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select


    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 各項目イベント処理
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        ' The same item regaining focus does not repeat the work below. Only a move to a different
        ' item passes through.
        If mintBakGot_e = e Then
            Exit Sub
        End If
        mintBakGot_e = e

        With gFrmプリント範囲

            Select Case e
                Case 49                 '店舗

                Case 57                 '部門
                Case 81                 '仕入先
                Case 89                 'メーカー

                Case 75

                Case 82

                Case 105                '季節
                    ' The season free-selection dialog opens the first time item 105 gets focus.
                    ' The flag is then set, and later visits do not open it again.
                    If mblnkisetFree_Get = False Then
                        Call .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If
            End Select
        End With

    End Sub

#End Region


    Private Sub subＣＳＶ書出処理()

        Dim intRetCode As Integer

        With gobjCommDB
            ' Message 26 is placed in the status area before the save dialog. The status is then
            ' replaced according to the outcome.
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' The last-used folder is offered when the setting equals 1; otherwise the fixed CSV
        ' folder is used.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' The file name is the title with full-width and ASCII spaces removed, then an underscore,
        ' the program ID and ".csv". For example, the title "売上 構成表" gives "売上構成表_" followed by
        ' the ID and ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        intRetCode = gobjCommDB.mintCSV_Write_Status
        Select Case intRetCode
            Case 0  'OK
                ' The header lines are written before the data lines. If either step fails, no
                ' success message is shown and the last-path setting is not updated.
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' Only a completed write records the chosen folder. FormClosed later
                        ' stores this value in the settings.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1  'キャンセル
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 2  '書き込み不可
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

    End Sub

#Region " CＳＶ書込みヘッダー行 "
    '-------------------------------------------------------------------------------
    '   機能      :CＳＶ書込みヘッダー行
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Function fncCSV_Write_Head() As Boolean

        Dim strCSV_Line As String

        ' The first line is the cleaned title with the program ID in parentheses. A CR LF is
        ' appended inside the text itself.
        strCSV_Line = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        ' This is the only CSV write that passes False as the second argument; every later line
        ' passes True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strCSV_Line) = True Then

            If fncCSV_Write_Title() = True Then

                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function

    Private Function fncCSV_Write_Title() As Boolean

        ' Group names from header A fill strTitle(1) to strTitle(7). Index 0 of the array is not
        ' used.
        Const int各項目数 As Integer = 7
        Dim strTitle(int各項目数) As String
        Dim int As Integer
        Dim strCSV_Line As String

        int = 1
        strTitle(1) = gudt帳票ヘッダー項目Data(int).mstrHeaderNm1
        strTitle(2) = gudt帳票ヘッダー項目Data(int).mstrHeaderNm2
        strTitle(3) = gudt帳票ヘッダー項目Data(int).mstrHeaderNm3
        strTitle(4) = gudt帳票ヘッダー項目Data(int).mstrHeaderNm4
        strTitle(5) = gudt帳票ヘッダー項目Data(int).mstrHeaderNm5
        strTitle(6) = gudt帳票ヘッダー項目Data(int).mstrHeaderNm6
        strTitle(7) = gudt帳票ヘッダー項目Data(int).mstrHeaderNm7


        ' The title line is built from header B. It starts with label 1, then an empty column,
        ' then fourteen columns pairing group k with B labels 2k+1 and 2k+2. This gives the same
        ' sixteen columns as each data line.
        int = 2
        strCSV_Line = gudt帳票ヘッダー項目Data(int).mstrHeaderNm1 & ","
        strCSV_Line = strCSV_Line & "" & ","

        ' With the default definition, the first two amount columns read as group 1's name joined
        ' with ":" to 売上, then to 粗利.
        strCSV_Line = strCSV_Line & strTitle(1) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm3 & ","
        strCSV_Line = strCSV_Line & strTitle(1) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm4 & ","
        strCSV_Line = strCSV_Line & strTitle(2) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm5 & ","
        strCSV_Line = strCSV_Line & strTitle(2) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm6 & ","
        strCSV_Line = strCSV_Line & strTitle(3) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm7 & ","
        strCSV_Line = strCSV_Line & strTitle(3) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm8 & ","

        strCSV_Line = strCSV_Line & strTitle(4) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm9 & ","
        strCSV_Line = strCSV_Line & strTitle(4) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm10 & ","
        strCSV_Line = strCSV_Line & strTitle(5) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm11 & ","
        strCSV_Line = strCSV_Line & strTitle(5) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm12 & ","
        strCSV_Line = strCSV_Line & strTitle(6) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm13 & ","
        strCSV_Line = strCSV_Line & strTitle(6) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm14 & ","
        strCSV_Line = strCSV_Line & strTitle(7) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm15 & ","
        strCSV_Line = strCSV_Line & strTitle(7) & ":" & gudt帳票ヘッダー項目Data(int).mstrHeaderNm16 & ","

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strCSV_Line) = True Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function
#End Region

#Region "CSV書込み "
    '-------------------------------------------------------------------------------
    '   機能      :CSV書込み 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Function fncCSV_Write_Item() As Boolean

        Dim int最大行数 As Integer
        Dim intI As Integer

        Dim strCSV_Line As String

        Dim rowWork As DataRow

        ' The grand totals and the seven per-band totals are reset before the loop, because
        ' FncCSV_Total_Write and FncCSV_Kousei_Write read them afterwards.
        int最大行数 = gdtbMain.Rows.Count
        intI = 0

        gdecUkeiT = 0
        gdecSoriT = 0
        For intI = 0 To 6
            gdecUkeiS(intI) = 0
            gdecSoriS(intI) = 0
        Next

        With gFrmプリント範囲

            ' The progress bar maximum is the last row index and the position is the current row
            ' index, so the bar fills as rows are written.
            .CntFP.mcntFPintPbar(0) = int最大行数 - 1 '全体件数
            .CntFP.mcntFPintPbar(1) = 0

            fncCSV_Write_Item = True

            For intI = 0 To int最大行数 - 1

                .CntFP.mcntFPintPbar(1) = intI
                .CntFP.cntsubFP_Disp(6)
                rowWork = gdtbMain.Rows(intI)

                strCSV_Line = ""
                ' Amounts are converted with CInt before formatting. Halves round to even (1234.5
                ' gives 1234, 1235.5 gives 1236), and values beyond the Int32 range throw.
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("BUMON")), "#0") & ","
                strCSV_Line = strCSV_Line & CStr(rowWork.Item("NAME")) & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("URKEI0")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("SORI0")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("URKEI1")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("SORI1")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("URKEI2")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("SORI2")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("URKEI3")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("SORI3")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("URKEI4")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("SORI4")), "#0") & ","

                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("URKEI5")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("SORI5")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("URKEI6")), "#0") & ","
                strCSV_Line = strCSV_Line & Format(CInt(rowWork.Item("SORI6")), "#0") & ","

                ' The totals are accumulated from the unrounded Decimal values. The total line can
                ' therefore differ slightly from the sum of the rounded values printed above it.
                gdecUkeiT = gdecUkeiT + CDec(rowWork.Item("URKEI0")) + CDec(rowWork.Item("URKEI1")) _
                        + CDec(rowWork.Item("URKEI2")) + CDec(rowWork.Item("URKEI3")) + CDec(rowWork.Item("URKEI4")) _
                        + CDec(rowWork.Item("URKEI5")) + CDec(rowWork.Item("URKEI6"))

                gdecSoriT = gdecSoriT + CDec(rowWork.Item("SORI0")) + CDec(rowWork.Item("SORI1")) _
                        + CDec(rowWork.Item("SORI2")) + CDec(rowWork.Item("SORI3")) + CDec(rowWork.Item("SORI4")) _
                        + CDec(rowWork.Item("SORI5")) + CDec(rowWork.Item("SORI6"))

                ' Band totals run in parallel with the grand totals. Slot n of each array matches
                ' the URKEIn and SORIn columns.
                gdecUkeiS(0) = gdecUkeiS(0) + CDec(rowWork.Item("URKEI0"))
                gdecUkeiS(1) = gdecUkeiS(1) + CDec(rowWork.Item("URKEI1"))
                gdecUkeiS(2) = gdecUkeiS(2) + CDec(rowWork.Item("URKEI2"))
                gdecUkeiS(3) = gdecUkeiS(3) + CDec(rowWork.Item("URKEI3"))
                gdecUkeiS(4) = gdecUkeiS(4) + CDec(rowWork.Item("URKEI4"))

                gdecUkeiS(5) = gdecUkeiS(5) + CDec(rowWork.Item("URKEI5"))
                gdecUkeiS(6) = gdecUkeiS(6) + CDec(rowWork.Item("URKEI6"))

                gdecSoriS(0) = gdecSoriS(0) + CDec(rowWork.Item("SORI0"))
                gdecSoriS(1) = gdecSoriS(1) + CDec(rowWork.Item("SORI1"))
                gdecSoriS(2) = gdecSoriS(2) + CDec(rowWork.Item("SORI2"))
                gdecSoriS(3) = gdecSoriS(3) + CDec(rowWork.Item("SORI3"))
                gdecSoriS(4) = gdecSoriS(4) + CDec(rowWork.Item("SORI4"))

                gdecSoriS(5) = gdecSoriS(5) + CDec(rowWork.Item("SORI5"))
                gdecSoriS(6) = gdecSoriS(6) + CDec(rowWork.Item("SORI6"))

                ' The first failed write stops the loop and returns False. FncCSV_Write has
                ' already shown the message.
                If FncCSV_Write(strCSV_Line) = False Then
                    fncCSV_Write_Item = False
                    GoTo Err_Proc
                End If


            Next intI

        End With


        ' The total line must follow all data rows, and the share line must follow the total,
        ' because both read the sums completed by the loop.
        If FncCSV_Total_Write() = False Then
            fncCSV_Write_Item = False
            GoTo Err_Proc
        End If

        If FncCSV_Kousei_Write() = False Then
            fncCSV_Write_Item = False
            GoTo Err_Proc
        End If

        Exit Function

Err_Proc:

        Exit Function

    End Function

    Private Function FncCSV_Total_Write() As Boolean

        Dim blnRetCode As Boolean
        Dim strCSV_Line As String

        blnRetCode = True
        strCSV_Line = ""
        ' The department column is left empty and ＴＴＬ goes in the name column, so the sums line up
        ' under the same fourteen amount columns as the data rows.
        strCSV_Line = strCSV_Line & "" & ","
        strCSV_Line = strCSV_Line & "ＴＴＬ" & ","
        strCSV_Line = strCSV_Line & Format(gdecUkeiS(0), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecSoriS(0), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecUkeiS(1), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecSoriS(1), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecUkeiS(2), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecSoriS(2), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecUkeiS(3), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecSoriS(3), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecUkeiS(4), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecSoriS(4), "#0") & ","

        strCSV_Line = strCSV_Line & Format(gdecUkeiS(5), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecSoriS(5), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecUkeiS(6), "#0") & ","
        strCSV_Line = strCSV_Line & Format(gdecSoriS(6), "#0") & ","

        If FncCSV_Write(strCSV_Line) = False Then
            blnRetCode = False
        End If

        Return blnRetCode

    End Function

    Private Function FncCSV_Kousei_Write() As Boolean

        Dim blnRetCode As Boolean
        Dim int As Integer
        Dim strCSV_Line As String
        Dim decWk As Decimal

        blnRetCode = True
        strCSV_Line = ""
        strCSV_Line = strCSV_Line & "" & ","
        strCSV_Line = strCSV_Line & "構成比" & ","

        ' For each band the line gets two percentages: the sales share and the gross-profit share.
        ' With a zero band total or a zero grand total, 0.00 is written instead of dividing.
        For int = 0 To 6
            If gdecUkeiS(int) = 0 Or gdecUkeiT = 0 Then
                decWk = 0
            Else
                ' Worked example: band sales 250 out of 1000 gives 25.00. A band gross profit of
                ' -50 out of 200 gives -25.00, since negative values are not excluded.
                decWk = (gdecUkeiS(int) / gdecUkeiT) * 100
            End If
            strCSV_Line = strCSV_Line & Format(decWk, "0.00") & ","

            If gdecSoriS(int) = 0 Or gdecSoriT = 0 Then
                decWk = 0
            Else
                decWk = (gdecSoriS(int) / gdecSoriT) * 100
            End If
            strCSV_Line = strCSV_Line & Format(decWk, "0.00") & ","

        Next int

        If FncCSV_Write(strCSV_Line) = False Then
            blnRetCode = False
        End If

        Return blnRetCode

    End Function

#End Region

    '-------------------------------------------------------------------------------
    '   機能      :CＳＶ書出し
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        ' The result starts as True and becomes False only when the shared writer reports failure.
        ' Message 20 is shown first in that case.
        FncCSV_Write = True

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            FncCSV_Write = False
        End If

    End Function

#Region "メインデータテーブルデータセット処理 "
    '-------------------------------------------------------------------------------
    '   機能      : 部門をメインデータテーブルにセットする処理
    '   返り値    :なし
    '   機能説明  : [F1]初期処理実行時/[]
    '               
    '------------------------------------------------------------------------------
    Private Sub subdtbbumon_sub_To_dtbMain_Syori()

        Dim int最大行数 As Integer
        Dim intI As Integer

        Dim rowBumon As DataRow
        Dim rowMain As DataRow

        ' One main row is added per department master row, so every department appears even with
        ' no sales. A BUMON that appears twice in the master would break the primary key of
        ' gdtbMain, and Rows.Add would throw.
        int最大行数 = gdtbBumon_Sub.Rows.Count

        '行数分処理をする
        For intI = 0 To int最大行数 - 1

            'dtbの行を作業用のrowBumonに格納
            rowBumon = gdtbBumon_Sub.Rows(intI)
            'dtbMainテーブルに新しいレコードを作成
            rowMain = gdtbMain.NewRow()
            'rowBumonの値をrowMainにセット
            rowMain.Item("BUMON") = CInt(rowBumon.Item("BUMON"))
            ' DataColumn lookup falls back to a case-insensitive match, so "Name" reaches the NAME
            ' column. Amount columns take their default of 0, so the later additions start from
            ' zero.
            rowMain.Item("Name") = CStr(rowBumon.Item("BUMON_NM"))
            'rowMainをdtbMainに追加
            gdtbMain.Rows.Add(rowMain)

        Next         'Loop

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :<>
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subdtbData_To_dtbMain_Syori(ByVal Type As Integer)
        Dim intI As Integer
        Dim int最大行数 As Integer
        With gFrm集計明細
            ' Only type 0 is handled. It reads rows from gudtOutTable_1 of the aggregation form,
            ' and any other type does nothing.
            Select Case Type
                Case 0
                    int最大行数 = .gudtOutTable_1.Rows.Count
                    For intI = 0 To int最大行数 - 1
                        Call subRowData_Syori(Type, .gudtOutTable_1.Rows(intI))
                    Next
            End Select
        End With

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :<>
    '   返り値    :なし
    '   機能説明  :メイン処理----
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dRow As DataRow)

        Dim rowFind As DataRow
        Dim AryKey(0) As Object

        ' The department code goes into gItemData, which is shared state. subMain_Insert reads it
        ' from there instead of from a parameter.
        gItemData.intBUMON = CInt(dRow.Item("GBUMON"))

        AryKey(0) = gItemData.intBUMON
        ' Rows.Find works because BUMON is the primary key of gdtbMain. A department missing from
        ' the master gets a new row instead of being dropped.
        rowFind = gdtbMain.Rows.Find(AryKey)

        'メインに追加
        If rowFind Is Nothing Then
            'メインにない ---> 追加
            Call subMain_Insert(intType, dRow)
        Else
            '部門追加
            Call subMain_Update(rowFind, dRow)

        End If

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :<>
    '   返り値    :なし
    '   機能説明  :メインデータに追加
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subMain_Insert(ByVal intType As Integer, ByVal dRow As DataRow)
        Dim rowMain As DataRow
        rowMain = gdtbMain.NewRow()


        ' The name is set only when the department check succeeds. Otherwise the NAME column keeps
        ' its default empty string.
        rowMain.Item("BUMON") = gItemData.intBUMON
        gobjBumon.mintKaisya = gintIni会社
        gobjBumon.mintCd = gItemData.intBUMON
        If gobjBumon.fncBumon_Check = True Then
            rowMain.Item("NAME") = gobjBumon.mstrBumon_Name
        End If

        ' The amounts are added before the row is attached to the table, so the new row enters
        ' gdtbMain already holding the first output row's values.
        Call subMain_Update(rowMain, dRow)
        gdtbMain.Rows.Add(rowMain)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :<>
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subMain_Update(ByVal rowFind As DataRow, ByVal dRow As DataRow)

        Dim decUriKin As Decimal
        Dim intHkKbn As Integer
        Dim decWk_HKin As Decimal


        ' Gross profit is URIALL_URKEI minus URIALL_DKEI for this output row. CDec throws if
        ' either field is DBNull.
        decWk_HKin = CDec(dRow.Item("URIALL_URKEI")) - CDec(dRow.Item("URIALL_DKEI"))
        decUriKin = CDec(dRow.Item("URIALL_URKEI"))


        ' The item-class code picks the band by its tens digit. Codes 1 to 9 go to band 0, 10 to
        ' 19 to band 1, and so on up to 60 to 69 for band 6.
        intHkKbn = CInt(dRow.Item("GHINKUBN"))

        Select Case intHkKbn

            ' Worked example: class 23 with sales 5000 and URIALL_DKEI 3200 adds 5000 to URKEI2
            ' and 1800 to SORI2. Class 0, negative codes and codes of 70 or more match no case and
            ' change nothing.
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                rowFind.Item("URKEI0") = CDec(rowFind.Item("URKEI0")) + decUriKin
                rowFind.Item("SORI0") = CDec(rowFind.Item("SORI0")) + decWk_HKin

            Case 10, 11, 12, 13, 14, 15, 16, 17, 18, 19
                rowFind.Item("URKEI1") = CDec(rowFind.Item("URKEI1")) + decUriKin
                rowFind.Item("SORI1") = CDec(rowFind.Item("SORI1")) + decWk_HKin

            Case 20, 21, 22, 23, 24, 25, 26, 27, 28, 29
                rowFind.Item("URKEI2") = CDec(rowFind.Item("URKEI2")) + decUriKin
                rowFind.Item("SORI2") = CDec(rowFind.Item("SORI2")) + decWk_HKin

            Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                rowFind.Item("URKEI3") = CDec(rowFind.Item("URKEI3")) + decUriKin
                rowFind.Item("SORI3") = CDec(rowFind.Item("SORI3")) + decWk_HKin

            Case 40, 41, 42, 43, 44, 45, 46, 47, 48, 49
                rowFind.Item("URKEI4") = CDec(rowFind.Item("URKEI4")) + decUriKin
                rowFind.Item("SORI4") = CDec(rowFind.Item("SORI4")) + decWk_HKin

            Case 50, 51, 52, 53, 54, 55, 56, 57, 58, 59
                rowFind.Item("URKEI5") = CDec(rowFind.Item("URKEI5")) + decUriKin
                rowFind.Item("SORI5") = CDec(rowFind.Item("SORI5")) + decWk_HKin

            Case 60, 61, 62, 63, 64, 65, 66, 67, 68, 69
                rowFind.Item("URKEI6") = CDec(rowFind.Item("URKEI6")) + decUriKin
                rowFind.Item("SORI6") = CDec(rowFind.Item("SORI6")) + decWk_HKin

        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : PG/Controlデータセット処理
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subMainDataTable_Set()

        Dim Aryprimary_key(0) As DataColumn

        ' Clear removes rows only and keeps existing columns. That is why this method adds the
        ' columns unconditionally and must run only once per table.
        gdtbMain.Clear()

        ' Columns.Add returns the new column, which is stored directly as the single primary-key
        ' column used by Rows.Find.
        Aryprimary_key(0) = gdtbMain.Columns.Add("BUMON", GetType(Integer))
        gdtbMain.Columns("BUMON").DefaultValue = 0
        gdtbMain.PrimaryKey = Aryprimary_key

        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""


        ' Each band has a sales column and a gross-profit column, both Decimal with default 0. The
        ' code that adds to them relies on new rows starting at 0 and not DBNull.
        gdtbMain.Columns.Add("URKEI0", GetType(Decimal))
        gdtbMain.Columns("URKEI0").DefaultValue = 0
        gdtbMain.Columns.Add("SORI0", GetType(Decimal))
        gdtbMain.Columns("SORI0").DefaultValue = 0

        gdtbMain.Columns.Add("URKEI1", GetType(Decimal))
        gdtbMain.Columns("URKEI1").DefaultValue = 0
        gdtbMain.Columns.Add("SORI1", GetType(Decimal))
        gdtbMain.Columns("SORI1").DefaultValue = 0

        gdtbMain.Columns.Add("URKEI2", GetType(Decimal))
        gdtbMain.Columns("URKEI2").DefaultValue = 0
        gdtbMain.Columns.Add("SORI2", GetType(Decimal))
        gdtbMain.Columns("SORI2").DefaultValue = 0

        gdtbMain.Columns.Add("URKEI3", GetType(Decimal))
        gdtbMain.Columns("URKEI3").DefaultValue = 0
        gdtbMain.Columns.Add("SORI3", GetType(Decimal))
        gdtbMain.Columns("SORI3").DefaultValue = 0

        gdtbMain.Columns.Add("URKEI4", GetType(Decimal))
        gdtbMain.Columns("URKEI4").DefaultValue = 0
        gdtbMain.Columns.Add("SORI4", GetType(Decimal))
        gdtbMain.Columns("SORI4").DefaultValue = 0

        gdtbMain.Columns.Add("URKEI5", GetType(Decimal))
        gdtbMain.Columns("URKEI5").DefaultValue = 0
        gdtbMain.Columns.Add("SORI5", GetType(Decimal))
        gdtbMain.Columns("SORI5").DefaultValue = 0

        gdtbMain.Columns.Add("URKEI6", GetType(Decimal))
        gdtbMain.Columns("URKEI6").DefaultValue = 0
        gdtbMain.Columns.Add("SORI6", GetType(Decimal))
        gdtbMain.Columns("SORI6").DefaultValue = 0


    End Sub

#End Region


    '-------------------------------------------------------------------------------
    '   機能      :各項目イベント処理 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' Handles function keys from the dialog: 17 settings, 1 end, 5 preview, 6 immediate print,
        ' 7 PDF, 8 CSV. The report form is created once per call, shown at most once and disposed
        ' after it closes.
        Dim frm As New mFrmRptPrint
        Dim intRet As Integer
        Dim blnRetCode As Boolean

        With gFrmプリント範囲

            ' The progress bar is reset to 0 out of 20 and the status message is cleared before
            ' any key is handled.
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""

            .CntFP.cntsubFP_Disp(5)
            ' Key 17 opens the settings form, key 1 exits, and keys 5, 6 and 7 fetch data and then
            ' open the report form with print type 1, 2 or 3. Key 8 fetches data and writes CSV.
            Select Case e
                Case 17 '設定
                    Dim subfrm As FrmSK2512_設定
                    subfrm = New FrmSK2512_設定
                    subfrm.ShowDialog()
                    subfrm.Dispose()
                    subfrm = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case 1
                    ' The staff number is taken from the dialog before both forms close, so
                    ' FormClosed writes the dialog's value back to the settings.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                Case 5  '表示

                    ' Every output key first runs the input check and then the data fetch. The
                    ' report form opens only if both succeed, and it reads gintPrintType to choose
                    ' the output.
                    If fnc実行条件チェック() = True Then

                        blnRetCode = Fncデータ取得実行()
                        If blnRetCode = True Then
                            gintPrintType = 1
                            frm.ShowDialog()
                            frm.Dispose()
                            frm = Nothing
                        End If

                    End If

                Case 6


                    If fnc実行条件チェック() = True Then
                        blnRetCode = Fncデータ取得実行()

                        If blnRetCode = True Then
                            ' Print type 2 is the immediate print. Messages 24 and 25 are shown
                            ' before and after the report form runs.
                            gintPrintType = 2

                            With gobjCommDB
                                If .FncGET_MSG(24, 24) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The status panel is repainted explicitly so the message appears
                            ' before the modal report form takes over the UI thread.
                            gFrmプリント範囲.CntFP.Refresh()

                            frm.ShowDialog()
                            frm.Dispose()
                            frm = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        End If
                    End If

                Case 7       'PDF


                    ' For PDF, the fetch happens first and the file dialog second. The report form
                    ' opens with type 3 only when fncPDFFile_Out returns status 0.
                    If fnc実行条件チェック() = True Then
                        blnRetCode = Fncデータ取得実行()

                        If blnRetCode = True Then

                            With gobjCommDB
                                If .FncGET_MSG(28, 28) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)


                            intRet = fncPDFFile_Out()

                            If intRet = 0 Then

                                gintPrintType = 3
                                frm.ShowDialog()
                                frm.Dispose()
                                frm = Nothing
                            End If
                        Else
                            ' When the fetch fails, the status message is cleared so no stale text
                            ' from the fetch stays on screen.
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)

                        End If
                    End If

                Case 8  'CSV書出し
                    blnRetCode = False
                    ' For CSV, blnRetCode starts at False, so a failed input check skips the
                    ' export the same way a failed fetch does.
                    If fnc実行条件チェック() = True Then
                        blnRetCode = Fncデータ取得実行()
                    End If
                    If blnRetCode = True Then
                        Call subＣＳＶ書出処理()

                        .CntFP.mcntFPstrMsg = ""
                        .CntFP.cntsubFP_Disp(5)
                    End If

            End Select
        End With


        e = 0

    End Sub

    '----------------------------------------------------------------------------
    ' 機能      : 各実行条件チェック
    ' 返り値    : ture   実行条件に合致している場合
    '           : False  実行条件に合致していない場合
    ' 機能説明  : 
    ' 備考      : 
    '----------------------------------------------------------------------------
    Private Function fnc実行条件チェック() As Boolean
        ' The result is True unless the dialog's error flag is set. In that case message 17 goes
        ' to the status area and False is returned.
        fnc実行条件チェック = True

        With gFrmプリント範囲

            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

        End With
    End Function


    ' 機能      : 項目に関する事項を把握する処理
    ' 返り値    : 
    '-------------------------------------------------------------------------------
    Private Sub sub条件把握()
        ' All three types are reset to 0 first. If no button in a group is checked, that type
        ' stays 0 and the matching caption variable keeps its old text.
        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0
        With gFrmプリント範囲

            ' The tests are independent Ifs, so if more than one button were checked, the last
            ' checked one in the list would win.
            If .rbn1_1.Checked Then
                gintRbn1_Type = 1
                gstrNameT = .rbn1_1.Text
            End If
            If .rbn1_2.Checked Then
                gintRbn1_Type = 2
                gstrNameT = .rbn1_2.Text
            End If
            If .rbn1_3.Checked Then
                gintRbn1_Type = 3
                gstrNameT = .rbn1_3.Text
            End If
            If .rbn1_4.Checked Then
                gintRbn1_Type = 4
                gstrNameT = .rbn1_4.Text
            End If
            If .rbn1_5.Checked Then
                gintRbn1_Type = 5
                gstrNameT = .rbn1_5.Text
            End If
            If .rbn1_6.Checked Then
                gintRbn1_Type = 6
                gstrNameT = .rbn1_6.Text
            End If
            If .rbn1_7.Checked Then
                gintRbn1_Type = 7
                gstrNameT = .rbn1_7.Text
            End If
            If .rbn1_8.Checked Then
                gintRbn1_Type = 8
                gstrNameT = .rbn1_8.Text
            End If

            If .rbn2_1.Checked Then
                gintRbn2_Type = 1
            End If
            If .rbn2_2.Checked Then
                gintRbn2_Type = 2
            End If
            If .rbn2_3.Checked Then
                gintRbn2_Type = 3
            End If
            If .rbn2_4.Checked Then
                gintRbn2_Type = 4
            End If
            If .rbn2_5.Checked Then
                gintRbn2_Type = 5
            End If
            If .rbn2_6.Checked Then
                gintRbn2_Type = 6
            End If
            If .rbn2_7.Checked Then
                gintRbn2_Type = 7
            End If
            If .rbn2_8.Checked Then
                gintRbn2_Type = 8
            End If

            If .rbn3_1.Checked Then
                gintRbn3_Type = 1
                gstrNameY = .rbn3_1.Text
            End If
            If .rbn3_2.Checked Then
                gintRbn3_Type = 2
                gstrNameY = .rbn3_2.Text
            End If
            If .rbn3_3.Checked Then
                gintRbn3_Type = 3
                gstrNameY = .rbn3_3.Text
            End If
            If .rbn3_4.Checked Then
                gintRbn3_Type = 4
                gstrNameY = .rbn3_4.Text
            End If
            If .rbn3_5.Checked Then
                gintRbn3_Type = 5
                gstrNameY = .rbn3_5.Text
            End If
            If .rbn3_6.Checked Then
                gintRbn3_Type = 6
                gstrNameY = .rbn3_6.Text
            End If
            If .rbn3_7.Checked Then
                gintRbn3_Type = 7
                gstrNameY = .rbn3_7.Text
            End If
            If .rbn3_8.Checked Then
                gintRbn3_Type = 8
                gstrNameY = .rbn3_8.Text
            End If


            ' The two range boxes become the A and B rank percentages. CInt throws if either box
            ' is blank or non-numeric.
            gintRank_A = CInt(.txt委託From.Text)
            gintRank_B = CInt(.txt委託To.Text)
        End With


    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :たてランク処理 
    '   返り値    :なし
    '   機能説明  : ソート並替＆ｶﾗﾑﾃﾞｰﾀUpdate
    '------------------------------------------------------------------------------
    Private Sub subたてランク処理()

        Dim decGenData As Decimal
        Dim decSou As Decimal
        Dim decItemSou As Decimal
        Dim decRank_A_Kin As Decimal
        Dim decRank_B_Kin As Decimal

        Dim int As Integer
        Dim int行数 As Integer

        Dim rowWork As DataRow
        Dim strSort As String
        Dim dtbSUB As DataTable

        strSort = ""

        ' Radio group 1 chooses the sort columns and the total to rank against. Each case sorts by
        ' the chosen measure descending, with a second measure to break ties.
        Select Case gintRbn1_Type

            Case 1      '売上数
                strSort = " U_KOSU DESC , U_URKEI DESC　"
                decItemSou = gdecTU_Kosu

            Case 2      '売上額
                strSort = " U_URKEI DESC , U_KOSU DESC "
                decItemSou = gdecTU_URkei

            Case 3      '仕入数
                strSort = " S_KOSU DESC , S_UKEI DESC "
                decItemSou = gdecTS_Kosu

            Case 4      '仕入額
                strSort = " S_UKEI DESC , S_KOSU DESC "
                decItemSou = gdecTS_Ukei

            Case 5      '在庫数
                strSort = " Z_KOSU DESC , Z_UKEI DESC "
                decItemSou = gdecTZ_Kosu

            Case 6      '在庫額
                strSort = " Z_UKEI DESC , Z_KOSU DESC "
                decItemSou = gdecTZ_Ukei

            Case 7      '粗利益(率or額)
                strSort = " A_RITU DESC , A_KIN  DESC "
                decItemSou = gdecTA_ritu
            Case 8      '粗利益額
                strSort = " A_KIN  DESC　, A_RITU DESC "
                decItemSou = gdecTA_kin

        End Select

        ' The thresholds are fractions of the chosen total. For example, a total of 1000 with A 70
        ' and B 90 gives 700 and 900.
        decRank_A_Kin = decItemSou * gintRank_A / 100
        decRank_B_Kin = decItemSou * gintRank_B / 100
       
        '-------------------------------
        '   データソート
        '--------------------------------
        Dim dtbv As DataView
        ' The rows are copied in sorted order into a clone, and gdtbMain is then pointed at the
        ' clone. The old table object is emptied, so anything still holding it sees no rows.
        dtbv = gdtbMain.DefaultView
        dtbSUB = gdtbMain.Clone

        dtbv.Sort = strSort
        For Each drv As DataRowView In dtbv
            dtbSUB.ImportRow(drv.Row)
        Next
        gdtbMain.Clear()
        gdtbMain = dtbSUB


        decSou = 0
        decGenData = 0

        int行数 = gdtbMain.Rows.Count

        ''項目値による設定
        For int = 0 To int行数 - 1

            rowWork = gdtbMain.Rows(int)

            '集計数値
            Select Case gintRbn1_Type
                Case 1      '売上数
                    decGenData = CDec(rowWork.Item("U_KOSU"))

                Case 2      '売上額
                    decGenData = CDec(rowWork.Item("U_URKEI"))

                Case 3      '仕入数
                    decGenData = CDec(rowWork.Item("S_KOSU"))

                Case 4      '仕入額
                    decGenData = CDec(rowWork.Item("S_UKEI"))

                Case 5      '在庫数
                    decGenData = CDec(rowWork.Item("Z_KOSU"))

                Case 6      '在庫額
                    decGenData = CDec(rowWork.Item("Z_UKEI"))

                Case 7      '粗利益(率or額)
                    decGenData = CDec(rowWork.Item("A_RITU"))

                Case 8     '粗利益額
                    decGenData = CDec(rowWork.Item("A_KIN"))

            End Select

            'ランクセット

            If decGenData = 0 Then
                ' A zero value is ranked 0 and is not added to the running total, so it does not
                ' move the thresholds for the rows after it.
                rowWork.Item("T_RANKU") = 0
                Continue For
            End If

            ' For type 7 the code counts rows instead of summing values. With a total of 100, A 70
            ' and B 90, rows 1 to 9 get rank 3, rows 10 to 29 get rank 2, and later rows get rank
            ' 1.
            If gintRbn1_Type = 7 Then
                decSou = decSou + 1
                If decSou < decItemSou - decRank_B_Kin Then
                    rowWork.Item("T_RANKU") = 3
                ElseIf decSou < decItemSou - decRank_A_Kin Then
                    rowWork.Item("T_RANKU") = 2
                Else
                    rowWork.Item("T_RANKU") = 1
                End If
            Else
                ' Worked example with thresholds 700 and 900: values 400, 250, 200 and 150 give
                ' running totals 400, 650, 850 and 1000, and therefore ranks 3, 3, 2 and 1.
                decSou = decSou + decGenData
                If decSou < decRank_A_Kin Then
                    rowWork.Item("T_RANKU") = 3
                ElseIf decSou < decRank_B_Kin Then
                    rowWork.Item("T_RANKU") = 2
                Else
                    rowWork.Item("T_RANKU") = 1
                End If
            End If

        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :よこランク処理 
    '   返り値    :なし
    '   機能説明  : ソート並替＆ｶﾗﾑﾃﾞｰﾀUpdate
    '------------------------------------------------------------------------------
    Private Sub subよこランク処理()

        Dim decGenData As Decimal
        Dim decSou As Decimal
        Dim decItemSou As Decimal
        Dim decRank_A_kin As Decimal
        Dim decRank_B_kin As Decimal

        Dim int As Integer
        Dim int行数 As Integer

        Dim rowWork As DataRow
        Dim strSort As String

        Dim dtbSub As DataTable

        strSort = ""

        ' Same method as the vertical ranking, but driven by radio group 3 and writing Y_RANKU.
        Select Case gintRbn3_Type

            Case 1      '売上数
                strSort = " U_KOSU DESC , U_URKEI DESC　"
                decItemSou = gdecTU_Kosu

            Case 2      '売上額
                strSort = " U_URKEI DESC , U_KOSU DESC "
                decItemSou = gdecTU_URkei

            Case 3      '仕入数
                strSort = " S_KOSU DESC , S_UKEI DESC "
                decItemSou = gdecTS_Kosu

            Case 4      '仕入額
                strSort = " S_UKEI DESC , S_KOSU DESC "
                decItemSou = gdecTS_Ukei

            Case 5      '在庫数
                strSort = " Z_KOSU DESC , Z_UKEI DESC "
                decItemSou = gdecTZ_Kosu

            Case 6      '在庫額
                strSort = " Z_UKEI DESC , Z_KOSU DESC "
                decItemSou = gdecTZ_Ukei

            Case 7      '粗利益(率or額)
                strSort = " A_RITU DESC , A_KIN DESC  "
                decItemSou = gdecTA_ritu

            Case 8      '粗利益額
                strSort = " A_KIN  DESC　, A_RITU DESC "
                decItemSou = gdecTA_kin

        End Select

        ' The thresholds are computed the same way as in the vertical ranking and use the same A
        ' and B percentages.
        decRank_A_kin = decItemSou * gintRank_A / 100
        decRank_B_kin = decItemSou * gintRank_B / 100

        '-------------------------------
        '   データソート
        '--------------------------------
        Dim dtbv As DataView
        dtbv = gdtbMain.DefaultView
        dtbSub = gdtbMain.Clone

        dtbv.Sort = strSort
        For Each drv As DataRowView In dtbv
            dtbSub.ImportRow(drv.Row)
        Next
        gdtbMain.Clear()
        ' As in the vertical ranking, gdtbMain is replaced by a sorted copy. Both ranking passes
        ' reorder the same global table.
        gdtbMain = dtbSub


        decSou = 0
        decGenData = 0

        int行数 = gdtbMain.Rows.Count

        ''項目値による設定
        For int = 0 To int行数 - 1

            rowWork = gdtbMain.Rows(int)

            '集計数値
            Select Case gintRbn3_Type
                Case 1      '売上数
                    decGenData = CDec(rowWork.Item("U_KOSU"))

                Case 2      '売上額
                    decGenData = CDec(rowWork.Item("U_URKEI"))

                Case 3      '仕入数
                    decGenData = CDec(rowWork.Item("S_KOSU"))

                Case 4      '仕入額
                    decGenData = CDec(rowWork.Item("S_UKEI"))

                Case 5      '在庫数
                    decGenData = CDec(rowWork.Item("Z_KOSU"))

                Case 6      '在庫額
                    decGenData = CDec(rowWork.Item("Z_UKEI"))

                Case 7      '粗利益(率or額)
                    decGenData = CDec(rowWork.Item("A_RITU"))

                Case 8     '粗利益額
                    decGenData = CDec(rowWork.Item("A_KIN"))

            End Select

            'ランクセット
            If decGenData = 0 Then
                rowWork.Item("Y_RANKU") = 0
                Continue For
            End If

            ' For type 7 the order of ranks is the reverse of the vertical pass: early row counts
            ' get rank 1 and later ones rank 3.
            If gintRbn3_Type = 7 Then
                decSou = decSou + 1
                If decSou < decItemSou - decRank_B_kin Then
                    rowWork.Item("Y_RANKU") = 1
                ElseIf decSou < decItemSou - decRank_A_kin Then
                    rowWork.Item("Y_RANKU") = 2
                Else
                    rowWork.Item("Y_RANKU") = 3
                End If
            Else
                ' For the summed types the result matches the vertical pass: a running total below
                ' A gives 3, below B gives 2, and otherwise 1.
                decSou = decSou + decGenData
                If decSou < decRank_A_kin Then
                    rowWork.Item("Y_RANKU") = 3
                ElseIf decSou < decRank_B_kin Then
                    rowWork.Item("Y_RANKU") = 2
                Else
                    rowWork.Item("Y_RANKU") = 1
                End If
            End If


        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :ランクアイテム数
    '   返り値    :なし
    '   機能説明  : ゾーン設定＆ゾーン別件数集計
    '------------------------------------------------------------------------------
    Private Sub subランクアイテム数()

        Dim int As Integer
        Dim int_Rank_T As Integer
        Dim int_Rank_Y As Integer
        Dim rowWork As DataRow

        ' Zone counters 1 to 16 are cleared. Element 0 of gintZone_Count is not used.
        For int = 1 To 16
            gintZone_Count(int) = 0
        Next

        For int = 0 To gdtbMain.Rows.Count - 1
            rowWork = gdtbMain.Rows(int)
            int_Rank_T = CInt(rowWork.Item("T_RANKU"))
            int_Rank_Y = CInt(rowWork.Item("Y_RANKU"))

            ' The zone is (3 − T) × 4 + (3 − Y) + 1. For example, T 2 and Y 1 give zone 7. A rank
            ' outside 0 to 3 on either axis leaves ZONE unset and uncounted.
            Select Case int_Rank_T
                Case 3

                    Select Case int_Rank_Y
                        Case 3
                            rowWork.Item("ZONE") = 1
                            gintZone_Count(1) = gintZone_Count(1) + 1
                        Case 2
                            rowWork.Item("ZONE") = 2
                            gintZone_Count(2) = gintZone_Count(2) + 1
                        Case 1
                            rowWork.Item("ZONE") = 3
                            gintZone_Count(3) = gintZone_Count(3) + 1
                        Case 0
                            rowWork.Item("ZONE") = 4
                            gintZone_Count(4) = gintZone_Count(4) + 1
                    End Select
                Case 2

                    Select Case int_Rank_Y
                        Case 3
                            rowWork.Item("ZONE") = 5
                            gintZone_Count(5) = gintZone_Count(5) + 1
                        Case 2
                            rowWork.Item("ZONE") = 6
                            gintZone_Count(6) = gintZone_Count(6) + 1
                        Case 1
                            rowWork.Item("ZONE") = 7
                            gintZone_Count(7) = gintZone_Count(7) + 1
                        Case 0
                            rowWork.Item("ZONE") = 8
                            gintZone_Count(8) = gintZone_Count(8) + 1
                    End Select
                Case 1

                    Select Case int_Rank_Y
                        Case 3
                            rowWork.Item("ZONE") = 9
                            gintZone_Count(9) = gintZone_Count(9) + 1
                        Case 2
                            rowWork.Item("ZONE") = 10
                            gintZone_Count(10) = gintZone_Count(10) + 1
                        Case 1
                            rowWork.Item("ZONE") = 11
                            gintZone_Count(11) = gintZone_Count(11) + 1
                        Case 0
                            rowWork.Item("ZONE") = 12
                            gintZone_Count(12) = gintZone_Count(12) + 1
                    End Select

                Case 0

                    Select Case int_Rank_Y
                        Case 3
                            rowWork.Item("ZONE") = 13
                            gintZone_Count(13) = gintZone_Count(13) + 1
                        Case 2
                            rowWork.Item("ZONE") = 14
                            gintZone_Count(14) = gintZone_Count(14) + 1
                        Case 1
                            rowWork.Item("ZONE") = 15
                            gintZone_Count(15) = gintZone_Count(15) + 1
                        Case 0
                            rowWork.Item("ZONE") = 16
                            gintZone_Count(16) = gintZone_Count(16) + 1
                    End Select

            End Select

        Next int

    End Sub

#Region "集計明細処理 "
    '-------------------------------------------------------------------------------
    '   機能      :集計明細_共通項目作成 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細


            ' Store filter: it is skipped when the store flag is 0. With the setting at 99999,
            ' flag 10 or 11 uses the selected list. Otherwise the boxes give a range, and From 0
            ' with To 99999 or more means no store filter. Any other setting fixes both ends to
            ' that store.
            If gudt項目Data(1).mintFlag <> 0 Then
                If gintIni処理店舗 = 99999 Then

                    ' Flags 10 and 11 both switch to the free-selection copy. sub店舗_範囲_To_集計 reads
                    ' the selections from the dialog's store-selection form.
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        Call sub店舗_範囲_To_集計()
                    Else

                        ' CLng throws if either box is blank or non-numeric, so both boxes must
                        ' hold numbers when this branch runs.
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And _
                           CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If
                    End If

                Else

                    ' When the setting is not 99999, the text boxes are ignored and the configured
                    ' store becomes both ends of the range.
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            ' Item slots map to aggregation parameters as follows: 4→4, 5→5, 6→6, 7→7, 8→8, 12→9,
            ' 9→10, 11→11, 10→12, 13→19, 14→15, 15→20, 16→26, 17→27, 18→28, 19→29. A full-range
            ' entry leaves the parameter unchanged.
            If gudt項目Data(4).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    ' With ToTxtFlag 1 the filter covers From to To. Otherwise the From value is
                    ' used for both ends, so From 12 and To 30 filter only 12.
                    If gudt項目Data(4).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                    Else
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
                    End If
                End If
            End If

            If gudt項目Data(5).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And _
                    CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(5).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                    Else
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                    End If
                End If
            End If

            If gudt項目Data(6).mintFlag <> 0 Then
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    Call sub部門_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If
            End If

            If gudt項目Data(7).mintFlag <> 0 Then
                If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                    Call sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(7).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                        Else
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        End If
                    End If
                End If
            End If

            If gudt項目Data(8).mintFlag <> 0 Then
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And _
                       CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        End If
                    End If
                End If
            End If

            ' Class uses item slot 12 but aggregation parameter 9, so the two numbers differ here.
            If gudt項目Data(12).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(12).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If
                End If
            End If

            ' The product range limit has thirteen digits and fits in a Long, so CLng holds the
            ' full code.
            If gudt項目Data(9).mintFlag <> 0 Then
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(9).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If
            End If

            If gudt項目Data(11).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(11).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If
                End If
            End If

            If gudt項目Data(10).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If

            If gudt項目Data(13).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                Else
                    .gPara基本(19).blnWhereFlag = True
                    If gudt項目Data(13).mintToTxtFlag = 1 Then
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                    Else
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託From.Text)
                    End If
                End If
            End If

            If gudt項目Data(14).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    If gudt項目Data(14).mintToTxtFlag = 1 Then
                        .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
                    Else
                        .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                        .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(15).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    End If
                End If
            End If

            ' 品番 is compared as text. The range is passed in gstrHINBANFrom and gstrHINBANTo, and
            ' not in lngFrom or lngTo of parameter 26.
            If gudt項目Data(16).mintFlag = 1 Then
                If gFrmプリント範囲.txt品番From.Text.Trim = "" And _
                   gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                Else
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(16).mintToTxtFlag = 1 Then
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If

            If gudt項目Data(17).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(17).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                    Else
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(18).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(18).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                    Else
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(19).mintFlag <> 0 Then
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                    Call sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If
                    End If
                End If
            End If

        End With

    End Sub

    Private Sub sub店舗_範囲_To_集計()

        Dim int As Integer
        Dim int数量 As Integer
        Dim intW店舗_CNT As Integer
        ' The count of stores comes from the dialog's store-selection form, and each of its
        ' entries is tested for its selected flag.
        int数量 = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細

            intW店舗_CNT = -1
            .gPara基本(3).blnWhereFlag = True
            ' The array starts empty with bound -1 and the count at 0. Each selected store grows
            ' it by one with ReDim Preserve, so the count always equals the array length.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For int = 0 To int数量 - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(int).blnTSEL = True Then

                    intW店舗_CNT = intW店舗_CNT + 1
                    .mintTENPO_Free_MAX = intW店舗_CNT + 1

                    ' Worked example: if entries 1 and 3 of five are selected, the array ends with
                    ' their two codes at indices 0 and 1, and the maximum is 2.
                    ReDim Preserve .mudtTENPO_SET(intW店舗_CNT)
                    .mudtTENPO_SET(intW店舗_CNT) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(int).intCd

                End If

            Next
        End With

    End Sub

    Private Sub sub部門_範囲_To_集計()

        Dim int As Integer
        Dim int数量 As Integer
        Dim intW部門_CNT As Integer
        ' This is the department version of the same copy. It also sets parameter 6 active and
        ' marks the department list as free-selected.
        int数量 = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細

            intW部門_CNT = -1
            .gPara基本(6).blnWhereFlag = True

            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            For int = 0 To int数量 - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(int).blnBSEL = True Then

                    intW部門_CNT = intW部門_CNT + 1
                    .mintBUMON_Free_MAX = intW部門_CNT + 1

                    ReDim Preserve .mudtBUMON_SET(intW部門_CNT)
                    .mudtBUMON_SET(intW部門_CNT) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(int).intCd

                End If

            Next
        End With

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :<>
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub sub仕入先_範囲_To_集計()

        Dim int As Integer
        Dim int数量 As Integer
        Dim intW仕入先_CNT As Integer
        ' The supplier version uses parameter 7 and the supplier selection's blnSEL flags.
        int数量 = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細

            intW仕入先_CNT = -1
            .gPara基本(7).blnWhereFlag = True
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True

            For int = 0 To int数量 - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(int).blnSEL = True Then

                    intW仕入先_CNT = intW仕入先_CNT + 1
                    .mintSIIRE_Free_MAX = intW仕入先_CNT + 1

                    ReDim Preserve .mudtSIIRE_SET(intW仕入先_CNT)
                    .mudtSIIRE_SET(intW仕入先_CNT) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(int).intCd

                End If

            Next
        End With
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :<>
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subメーカー_範囲_To_集計()
        Dim int As Integer
        Dim int数量 As Integer
        Dim intWメーカー_CNT As Integer
        ' The maker version uses parameter 8 and the maker selection's blnSEL flags.
        int数量 = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細

            intWメーカー_CNT = -1
            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True


            For int = 0 To int数量 - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(int).blnSEL = True Then

                    intWメーカー_CNT = intWメーカー_CNT + 1
                    .mintMAKER_Free_MAX = intWメーカー_CNT + 1

                    ReDim Preserve .mudtMAKER_SET(intWメーカー_CNT)
                    .mudtMAKER_SET(intWメーカー_CNT) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(int).intCd

                End If

            Next
        End With
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :<>
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub sub季節_範囲_To_集計()

        Dim int As Integer
        Dim int数量 As Integer
        Dim intW季節_CNT As Integer
        ' The season version uses parameter 29. Its list is built from the same selections that
        ' subTanakan_季節 turns into an IN clause.
        int数量 = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細

            intW季節_CNT = -1
            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True


            For int = 0 To int数量 - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(int).blnSEL = True Then

                    intW季節_CNT = intW季節_CNT + 1
                    .mintKISETU_Free_MAX = intW季節_CNT + 1

                    ReDim Preserve .mudtKISETU_SET(intW季節_CNT)
                    .mudtKISETU_SET(intW季節_CNT) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(int).intCd

                End If

            Next
        End With
    End Sub


#End Region

#Region "PDF書込み "
    '-------------------------------------------------------------------------------
    '   機能      :PDF書込み
    '   返り値    :なし
    '   機能説明  :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Function fncPDFFile_Out() As Integer

        Dim intRetCode As Integer

        ' The same file-dialog members used for CSV are filled with a PDF title, name and filter.
        ' The folder is always gstrIniPDF_PATH, with no last-path option.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

 
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' pfcCSV_Write_Main reports its outcome through mintCSV_Write_Status. The code reads that
        ' status right after the call.
        gobjCommDB.pfcCSV_Write_Main()

        intRetCode = gobjCommDB.mintCSV_Write_Status
        ' Status 0 shows message 29. Statuses 1 and 2 and any other value each show their own
        ' message number. The status is returned so the caller opens the report only on 0.
        Select Case intRetCode
            Case 0  'OK

                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)


            Case 1  'キャンセル
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then


                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 2  '書き込み不可
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

        Return intRetCode

    End Function


#End Region

#Region "データ取得実行処理 "
    '-------------------------------------------------------------------------------
    '   機能      : データ取得実行 
    '   返り値    :なし
    '   機能説明  : 
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Function Fncデータ取得実行() As Boolean

        Dim blnRet As Boolean
        Dim lng売日付始 As Long
        Dim lng売日付終 As Long
        Dim strStartDate As String
        Dim strEndDate As String
        Dim strSort As String

        ' The final sort key. After the aggregation rows are folded in, the main table is
        ' reordered by department code.
        strSort = " BUMON "

        blnRet = True

        '　ｸﾘｱｰ
        With gobjCommDB
            If .FncGET_MSG(37, 37) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)


        ' The progress bar has six steps, and each stage of the fetch sets the next position, from
        ' 1 up to 6 when rows are found.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = 6
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 1
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        mdecRec_Cnt = 0

        '追加処理
        gdtbMain.Clear()
        ' Both tables are emptied at the start of each run, so rows from a previous key press do
        ' not add up.
        gdtbBumon_Sub.Clear()
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 2
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        gobjBumon.mintKaisya = gintIni会社

        ' All department master rows in the 0 to 9999 ranges are loaded. If that fails, no later
        ' stage runs.
        blnRet = gobjBumon.FncBUMON_DataTable_Get_1(gdtbBumon_Sub, 0, 9999, 0, 9999, 0, 9999)

        If blnRet = True Then
            subdtbbumon_sub_To_dtbMain_Syori()
        Else
            blnRet = False
        End If

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 3
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        If blnRet = True Then
            ' The slashes are removed and the text is converted with Val and Format "0".
            ' "1234/56/78" becomes "12345678", and an empty box becomes "0".
            strStartDate = Format(Val(Replace(gFrmプリント範囲.txt年月日From.Text, "/", "")), "0")
            strEndDate = Format(Val(Replace(gFrmプリント範囲.txt年月日To.Text, "/", "")), "0")

            ' These two calls fill gstrTENPO and gstrKISETU, which the inventory helper receives
            ' in the next step together with the date clause.
            Call subTanakan_店舗()
            Call subTanakan_季節()

            ' The date clause is built as plain text, for example " BETWEEN 12345678 AND
            ' 12349999", from the two converted boxes.
            GstrSSDate = " BETWEEN " & strStartDate & " AND " & strEndDate

            ' The helper receives company, store and terminal first. Its call result decides
            ' whether the detail aggregation runs.
            Dim objTana_Get As New clsTANAKAN_SUB.mclsTANAKAN_SUB
            With objTana_Get
                .mintKAISYA = gintIni会社
                .mintTENPO = gintIni店舗
                .mintTNMTNO = gintIni端末

                blnRet = .FncTANAKAN_SET_SK2512_Go(gstrTENPO, gstrKISETU, GstrSSDate)

            End With
            objTana_Get = Nothing
        End If


        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 4
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        If blnRet = True Then

            ' subPara_new is called before any flag is set, so each setting below and in
            ' sub集計明細_共通項目作成 applies on top of a fresh parameter set.
            With gFrm集計明細
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 0
                .gblnFrmDisp = True                 'false-->frmへ表示しない

                .gintTanaDate = 0
                .gblnTanaJanFlag = True         '在庫データが0も出力する

                .gPara基本(6).intGroup = 0       'スタート番号
                .gPara基本(30).intGroup = 1

                .gPara取得(51).blnGetFlag = True
                .gPara明細(2).blnGetFlag = True
                .gPara明細(4).blnGetFlag = True

                ' The item filters are added after the fixed settings, and the sale-date filter is
                ' added after them.
                Call sub集計明細_共通項目作成()

                '売日付発生項目有りの場合
                lng売日付始 = CLng(Replace(gFrmプリント範囲.txt年月日２From.Text, "/", ""))
                lng売日付終 = CLng(Replace(gFrmプリント範囲.txt年月日２To.Text, "/", ""))

                ' The sale-date filter applies only when item 21 is enabled. From 0 with To
                ' 99999999 or more means all dates.
                If gudt項目Data(21).mintFlag = 1 Then
                    If lng売日付始 = 0 And _
                       lng売日付終 >= 99999999 Then
                        'すべて
                    Else
                        .gPara基本(1).blnWhereFlag = True
                        .gPara基本(1).lngFrom = lng売日付始
                        .gPara基本(1).lngTo = lng売日付終

                    End If

                End If

                ' The aggregation runs inside this modal dialog, and the code continues once it
                ' closes. A cancel there makes the whole fetch return False.
                .ShowDialog()
                ' Only a completed aggregation adds its output rows to the main table.
                ' gudtOutTable_1 is read right after the dialog closes.
                If .gblnCancel = False Then

                    mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

                    Call subdtbData_To_dtbMain_Syori(0)

                Else
                    blnRet = False
                    'キャンセル

                End If
            End With

        End If

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        If blnRet = True Then
            '--------------------------------
            '    明細データのソート
            '---------------------------------

            Dim dtbv As DataView
            Dim dtbSort As DataTable

            dtbv = gdtbMain.DefaultView
            dtbSort = gdtbMain.Clone

            dtbv.Sort = strSort
            For Each drv As DataRowView In dtbv
                dtbSort.ImportRow(drv.Row)
            Next
            'ソート後のデータテーブルをグローバル変数へ転送
            gdtbMain.Clear()
            gdtbMain = dtbSort

        End If

        If blnRet = True Then

            ' The count includes the department rows seeded from the master, so it is zero only
            ' when the master returned no rows and the aggregation added none.
            mdecRec_Cnt = gdtbMain.Rows.Count

            If mdecRec_Cnt = 0 Then

                With gobjCommDB
                    If .FncGET_MSG(15, 15) Then
                        MsgBox(.mstrMsg_1)
                        ' Focus returns to the store box when it is enabled, and otherwise to the
                        ' date box, so the user can change the range.
                        If gFrmプリント範囲.txt店舗From.Enabled = True Then
                            gFrmプリント範囲.txt店舗From.Focus()
                        Else
                            gFrmプリント範囲.txt日付From.Focus()
                        End If
                        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                    End If
                End With


            Else
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 6
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If

        End If

        ' The status message is cleared on every exit path, and the panel is refreshed before
        ' control returns to the key handler.
        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gFrmプリント範囲.CntFP.Refresh()

        Return blnRet

    End Function
#End Region

    Private Sub subTanakan_店舗()
        '店舗抽出set用店舗選択()
        Dim int数量 As Integer
        Dim int As Integer

        Dim strFROMTEN As String
        Dim strTOTEN As String

        ' The text boxes are converted with Val and Format "0", so "00012" becomes "12" and
        ' non-numeric text becomes "0" before it goes into the clause.
        int数量 = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
        strFROMTEN = Format(Val(gFrmプリント範囲.txt店舗From.Text.Trim), "0")
        strTOTEN = Format(Val(gFrmプリント範囲.txt店舗To.Text.Trim), "0")

        If gudt項目Data(1).mintFlag <> 0 Then

            If gintIni処理店舗 = 99999 Then
                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    ' The list starts with 0, so the clause is never an empty list. With stores 3
                    ' and 7 selected it reads "IN ( 0  , 3 , 7 )".
                    gstrTENPO = "IN ( 0 "

                    For int = 0 To int数量 - 1
                        If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(int).blnTSEL = True Then
                            gstrTENPO = gstrTENPO & " , " & Format(gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(int).intCd, "0")
                        End If
                    Next

                    gstrTENPO = gstrTENPO & " )"
                Else
                    ' Range form, for example " BETWEEN  1 AND 20". When the store flag is 0,
                    ' gstrTENPO is not assigned and keeps its previous value.
                    gstrTENPO = " BETWEEN  " & strFROMTEN & " AND " & strTOTEN

                End If
            Else

                ' A fixed store setting yields an equality clause such as " = 12", and the boxes
                ' are ignored.
                gstrTENPO = " = " & gintIni処理店舗

            End If

        End If
    End Sub
    Private Sub subTanakan_季節()

        Dim int数量 As Integer
        Dim int As Integer
        Dim strFROM季 As String
        Dim strTO季 As String

        ' Same pattern as the store clause, but there is no single-store setting: the season flag
        ' alone chooses between the list and the range.
        int数量 = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
        strFROM季 = Format(Val(gFrmプリント範囲.txt季節From.Text.Trim), "0")
        strTO季 = Format(Val(gFrmプリント範囲.txt季節To.Text.Trim), "0")


        If gudt項目Data(19).mintFlag <> 0 Then

            If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                ' The list again starts with 0. With seasons 2 and 5 selected the clause reads "IN
                ' ( 0  , 2 , 5 )".
                gstrKISETU = "IN ( 0 "

                For int = 0 To int数量 - 1
                    If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(int).blnSEL = True Then
                        gstrKISETU = gstrKISETU & " , " & Format(gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(int).intCd, "0")
                    End If
                Next

                gstrKISETU = gstrKISETU & " )"
            Else
                ' Range form built from the converted boxes. When the season flag is 0, gstrKISETU
                ' keeps its previous value.
                gstrKISETU = " BETWEEN  " & strFROM季 & " AND " & strTO季

            End If

        End If
    End Sub

End Class
