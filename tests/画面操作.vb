Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Imports System.Reflection

'-------------------------------------------------------------------------------
'   機能      :テスト用 画面操作
'   機能説明  :プログラムを Main から動かし、プリント範囲画面が出たらテストの操作をして F1 で終える。
'              その間に開くメッセージボックス・ファイル選択・入力・自由選択・設定には利用者として答える
'-------------------------------------------------------------------------------
Public Module 画面操作

    Public mstrMsg As New List(Of String)           '表示されたメッセージボックス
    Public mstrSave_File As String                  'ファイル選択へ入れるファイル名 (Nothing はキャンセル)
    Public mstrInput As String                      '入力ボックスへ入れる値
    Public mintSelect() As Integer = {}             '自由選択でチェックするコード
    Public mstrPrinter As String                    '設定で選ぶプリンター
    Public mact帳票 As Action(Of Form)              '帳票 (プレビュー) が開いたときの確認
    Public mdlg As Frmプリント範囲
    Public ReadOnly mstrAPL As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly mstr初期設定 As String = mstrAPL & "INI/初期設定.xml"
    Public ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private mbyt初期設定() As Byte

    Const NonPublic As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    '-------------------------------------------------------------------------------
    '   機能      :プログラム実行 (出荷時の初期設定で)
    '-------------------------------------------------------------------------------
    Public Sub subRun(ByVal act As Action, Optional ByVal bln初期設定 As Boolean = True)

        Dim exErr As Exception = Nothing
        If mbyt初期設定 Is Nothing Then mbyt初期設定 = IO.File.ReadAllBytes(mstr初期設定)
        If bln初期設定 Then IO.File.WriteAllBytes(mstr初期設定, mbyt初期設定)
        mstrMsg.Clear()
        Dim th As New Threading.Thread(
            Sub()
                Try
                    GetType(ModSK2512_Main).TypeInitializer.Invoke(Nothing, Nothing)
                    mdlg = gFrmプリント範囲
                    Using tmr As New Timer With {.Interval = 100}
                        AddHandler tmr.Tick, AddressOf tmr_Tick
                        tmr.Start()
                        AddHandler mdlg.Shown, Sub() mdlg.BeginInvoke(
                            Sub()
                                Try
                                    act()
                                Catch ex As Exception
                                    exErr = ex
                                End Try
                                subKey(Keys.F1)
                            End Sub)
                        mFrmSK2512.Main()
                    End Using
                Catch ex As Exception
                    exErr = ex
                End Try
            End Sub)
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()
        Assert.True(th.Join(180000), "プログラムが終わらない")
        If exErr IsNot Nothing Then Throw New Exception("画面操作", exErr)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :キー入力 (Keys.F8、Keys.F1 Or Keys.Shift など)
    '-------------------------------------------------------------------------------
    Public Sub subKey(ByVal key As Keys)
        GetType(Form).GetMethod("OnKeyDown", NonPublic).Invoke(mdlg, New Object() {New KeyEventArgs(key)})
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :自由選択 (項目の 選択 ボタンを押して codes をチェック)
    '-------------------------------------------------------------------------------
    Public Sub sub自由選択(ByVal intItem As Integer, ByVal ParamArray intCodes() As Integer)

        mintSelect = intCodes
        For Each ctl As Control In mdlg.Controls
            If TypeOf ctl Is Button AndAlso Equals(ctl.Tag, intItem) Then CType(ctl, Button).PerformClick()
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :開いた画面に答える
    '-------------------------------------------------------------------------------
    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As EventArgs)

        Dim frms As New List(Of Form)
        For Each frm As Form In Application.OpenForms
            frms.Add(frm)
        Next
        For Each frm As Form In frms
            Select Case True
                Case frm.GetType.Name = "MessageBoxForm"
                    mstrMsg.Add(frm.GetType.GetField("msgbox_text", NonPublic).GetValue(frm))
                    frm.Close()
                Case frm.GetType.Name = "DialogForm"
                    For Each ctl As Control In frm.Controls
                        If ctl.GetType Is GetType(ComboBox) AndAlso CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then ctl.Text = mstrSave_File
                    Next
                    For Each ctl As Control In frm.Controls
                        If TypeOf ctl Is Button AndAlso ctl.Text = IIf(mstrSave_File Is Nothing, "Cancel", "Save") Then CType(ctl, Button).PerformClick()
                    Next
                Case TypeOf frm Is Frm自由選択
                    Dim lst As CheckedListBox = GetType(Frm自由選択).GetField("lst選択", NonPublic).GetValue(frm)
                    Dim intCd() As Integer = GetType(Frm自由選択).GetField("mintCd", NonPublic).GetValue(frm)
                    For intI As Integer = 0 To intCd.Length - 1
                        lst.SetItemChecked(intI, Array.IndexOf(mintSelect, intCd(intI)) >= 0)
                    Next
                    frm.Close()
                Case TypeOf frm Is mFrmRptPrint
                    If frm.Visible And Not Equals(frm.Tag, "確認") Then
                        frm.Tag = "確認"
                        If mact帳票 IsNot Nothing Then mact帳票(frm)
                        frm.Close()
                    End If
                Case frm.AcceptButton IsNot Nothing And frm.GetType Is GetType(Form)
                    For Each ctl As Control In frm.Controls
                        If TypeOf ctl Is TextBox Then ctl.Text = mstrInput
                    Next
                    CType(frm.AcceptButton, Button).PerformClick()
                Case TypeOf frm Is FrmSK2512_設定
                    For Each ctl As Control In frm.Controls
                        If TypeOf ctl Is ListControl Then ctl.Text = mstrPrinter
                    Next
                    CType(frm.AcceptButton, Button).PerformClick()
            End Select
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :データベース (スタンドイン) へ SQL 実行
    '-------------------------------------------------------------------------------
    Public Sub subSQL(ByVal ParamArray strSQL() As String)

        Dim strCnn As String = System.Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(mstr初期設定, Shift_JIS), "<Xmlオラクル>(.*)</Xmlオラクル>").Groups(1).Value
        Using cnn As New OracleConnection(strCnn)
            cnn.Open()
            For Each str As String In strSQL
                Using cmd As New OracleCommand(str, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using

    End Sub

End Module
