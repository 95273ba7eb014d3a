Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :プリント範囲画面
'   機能説明  :画面定義 (gudt項目Data 他) から項目を作り、入力とファンクションキーを
'              イベントでホストフォームへ渡す
'   備考      :項目のイベントコードは 項目ごとの番号 * 8 + 1 (From) / + 2 (To)
'-------------------------------------------------------------------------------
Public Class Frmプリント範囲
    Inherits Form

#Region "イベント定義"
    ''' <summary>
    ''' OnShown raises ShownGo and then Disp_New_Go, and sub中止 raises Disp_New_Go again after it
    ''' resets the items.
    ''' </summary>
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    ''' <summary>
    ''' Carries the function key number 1 to 24 after sub機能キー has checked Fkey.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    ''' <summary>
    ''' TxtIn, Lost, Got and Txtchg carry the item event code from fncCode, not the text box Tag.
    ''' </summary>
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    ''' <summary>
    ''' The radio events carry the button's position 1 to 8 and fire only for the button becoming
    ''' checked; the check box events fire on both check and uncheck.
    ''' </summary>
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
    Public WithEvents CntHP As New CntHP
    Public WithEvents CntFP As New CntFP
    ''' <summary>
    ''' Indexed by key number 1 to 24, so element 0 is unused; sub機能キー ignores keys set False here,
    ''' and subFkey_Function greys out their labels.
    ''' </summary>
    Public Fkey(24) As Boolean
    ''' <summary>
    ''' While True, txt_Validating skips fnc入力Check; F1 and F3 set it, and only the end of sub中止
    ''' sets it back to False.
    ''' </summary>
    Public mblnChk_Cancel As Boolean
    ''' <summary>
    ''' Set by fnc入力Check; while True, txt_Enter leaves the error message on screen instead of the
    ''' item memo.
    ''' </summary>
    Public mblnERR_On As Boolean
    ''' <summary>
    ''' Copied from the module on Load and replaced by sub担当者変更 when a valid staff code is entered.
    ''' </summary>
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

    ''' <summary>
    ''' These radio buttons must stay Public because subGroup_Set finds them by name through
    ''' reflection (rbn group_position), and the default GetField sees only public fields; renaming
    ''' one breaks group creation at run time.
    ''' </summary>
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

    '項目番号 (gudt項目Data の添字) 順のテキストボックス
    Private mtxtFrom() As WelvolorTextBox.WelvolorTextBox
    ''' <summary>
    ''' Both arrays are indexed by item number 1 to 23, the same index as gudt項目Data, and element 0
    ''' is Nothing.
    ''' </summary>
    Private mtxtTo() As WelvolorTextBox.WelvolorTextBox
    '項目ごとのイベントコード番号 (店舗 49, 部門 57, 仕入先 81, メーカー 89, 季節 105)
    Private Shared ReadOnly mintCode() As Integer = {0, 6, 1, 2, 14, 15, 7, 10, 11, 9, 16, 17, 18, 19, 20, 21, 22, 23, 12, 13, 3, 4, 5, 8}
#End Region

    Public Sub New()
        MyBase.New()

        ' Built in the constructor after the field initializers have made the text boxes; the
        ' order must match the item numbers in gudt項目Data and in mintCode.
        mtxtFrom = New WelvolorTextBox.WelvolorTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        mtxtTo = New WelvolorTextBox.WelvolorTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo, txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
        Me.ClientSize = New Size(1020, 680)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        ' KeyPreview lets OnKeyDown and OnKeyUp see function keys and Shift while a text box has
        ' focus.
        Me.KeyPreview = True
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)

    End Sub

#Region "画面作成"
    '-------------------------------------------------------------------------------
    '   機能      :画面作成
    '   機能説明  :Flag 0 以外の項目を表示。Flag 10/11 の店舗・部門・仕入先・メーカー・季節は自由選択
    '-------------------------------------------------------------------------------
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim intI As Integer
        Dim lbl As Label
        Dim btn As Button

        glngIni担当者 = ModSK2512_Main.glngIni担当者

        ' All 23 items get their Tag and initial text, including hidden Flag 0 items; the Tag is
        ' item * 10 + 1 or + 2, so item 7 From is 71.
        For intI = 1 To 23
            With gudt項目Data(intI)
                mtxtFrom(intI).Tag = intI * 10 + 1
                mtxtTo(intI).Tag = intI * 10 + 2
                mtxtFrom(intI).Text = fnc初期値(intI, False)
                mtxtTo(intI).Text = fnc初期値(intI, True)
                If .mintFlag = 0 Then Continue For

                lbl = New Label
                lbl.Text = .mstrName.Trim
                lbl.TextAlign = ContentAlignment.MiddleRight
                ' The caption label is right-aligned in the 160 pixels that end 5 pixels left of
                ' the From box.
                lbl.SetBounds(.mintPosX - 165, .mintPosY, 160, 20)
                Me.Controls.Add(lbl)
                subText_Set(mtxtFrom(intI), intI, .mintPosX)

                ' A free selection item gets a read-only From box 200 pixels wide with a select
                ' button to its right, and its To box is never added.
                If fnc自由選択(intI) IsNot Nothing Then
                    mtxtFrom(intI).ReadOnly = True
                    mtxtFrom(intI).Width = 200
                    btn = New Button
                    btn.Text = "選択"
                    btn.Tag = intI
                    btn.SetBounds(.mintPosX + 205, .mintPosY, 60, 22)
                    AddHandler btn.Click, AddressOf btn選択_Click
                    Me.Controls.Add(btn)
                ' A range item gets a tilde label 5 pixels after the From box and a To box 30
                ' pixels after it.
                ElseIf .mintToTxtFlag = 1 Then
                    lbl = New Label
                    lbl.Text = "～"
                    lbl.SetBounds(mtxtFrom(intI).Right + 5, .mintPosY, 20, 20)
                    Me.Controls.Add(lbl)
                    subText_Set(mtxtTo(intI), intI, mtxtFrom(intI).Right + 30)
                End If
            End With
        Next

        '自由選択 (部門・仕入先・メーカー) の一覧
        If fnc自由選択(6) IsNot Nothing Then
            Dim dtb As New DataTable
            gobjBumon.mintKaisya = gintIni会社
            gobjBumon.FncBUMON_DataTable_Get_1(dtb, 0, 9999, 0, 9999, 0, 9999)
            gFrm部門選択.subList_Set(dtb)
        End If
        If fnc自由選択(7) IsNot Nothing Then subMaster_Set(gFrm仕入選択, "SELECT SIIRE, SIIRE_NM FROM SIIRE WHERE KAISYA = :KAISYA ORDER BY SIIRE")
        If fnc自由選択(8) IsNot Nothing Then subMaster_Set(gFrmメーカー選択, "SELECT MAKER, MAKER_NM FROM MAKER WHERE KAISYA = :KAISYA ORDER BY MAKER")

        ' Check box groups use bases 110 and 120 and radio groups use 10, 20 and 30, which
        ' btnGroup_CheckedChanged later splits apart.
        For intI = 1 To 2
            subGroup_Set(gudtチェックボックス項目Data(intI), 100 + intI * 10)
        Next
        For intI = 1 To 3
            subGroup_Set(gudtラジオボックス項目Data(intI), intI * 10)
        Next

        ' Label clicks go through the same sub機能キー path as the keyboard, because FP_Click already
        ' carries the shifted key number.
        AddHandler CntFP.FP_Click, AddressOf sub機能キー

    End Sub

    Private Sub subText_Set(ByVal txt As WelvolorTextBox.WelvolorTextBox, ByVal intI As Integer, ByVal intX As Integer)

        With gudt項目Data(intI)
            '期間は yyyy/MM/dd の 2 バイト分を加える
            txt.mintWelvolorMaxByte = .mintWelvolorMaxByte + IIf(.mintNoteFlag = 2, 2, 0)
            ' Width is max(bytes, 4) * 9 + 12 pixels: 8 bytes gives 84, a date item of 8 + 2 bytes
            ' gives 102, and anything under 4 bytes gives 48.
            txt.SetBounds(intX, .mintPosY, Math.Max(txt.mintWelvolorMaxByte, 4) * 9 + 12, 22)
            txt.TabIndex = .mintIndex
            txt.TabStop = .mintTabStop <> 0
            ' These handlers are attached only for boxes placed on the form, so hidden items raise
            ' no events.
            AddHandler txt.Enter, AddressOf txt_Enter
            AddHandler txt.Validating, AddressOf txt_Validating
            AddHandler txt.TextChanged, AddressOf txt_TextChanged
            AddHandler txt.KeyDown, AddressOf txt_KeyDown
            Me.Controls.Add(txt)
        End With

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :初期値 (品番は文字の範囲)
    '-------------------------------------------------------------------------------
    Private Function fnc初期値(ByVal intI As Integer, ByVal blnTo As Boolean) As String

        If fnc自由選択(intI) IsNot Nothing Then Return ""
        With gudt項目Data(intI)
            ' Item 16 takes its string initial values, the other items take the Long values
            ' converted to text, and free selection items start empty.
            If intI = 16 Then Return IIf(blnTo, .mstrInitTo, .mstrInitFrom).Trim
            Return CStr(IIf(blnTo, .mlngInitTo, .mlngInitFrom))
        End With

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :自由選択フォーム (Flag 10/11 の店舗・部門・仕入先・メーカー・季節、それ以外 Nothing)
    '-------------------------------------------------------------------------------
    Private Function fnc自由選択(ByVal intI As Integer) As Frm自由選択

        ' Only items 1, 6, 7, 8 and 19 with Flag 10 or 11 return a form, and any other item with
        ' those flags stays an ordinary text box.
        If gudt項目Data(intI).mintFlag <> 10 And gudt項目Data(intI).mintFlag <> 11 Then Return Nothing
        Select Case intI
            Case 1 : Return gFrm店舗選択
            Case 6 : Return gFrm部門選択
            Case 7 : Return gFrm仕入選択
            Case 8 : Return gFrmメーカー選択
            Case 19 : Return gFrm季節選択
        End Select
        Return Nothing

    End Function

    Private Sub subMaster_Set(ByVal frm As Frm自由選択, ByVal strSQL As String)

        Dim dtb As New DataTable
        ' The company code is bound to :KAISYA by name, and the query runs on mcnnMate, which must
        ' be set before Load.
        Using cmd As New OracleCommand(strSQL, mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            Using dad As New OracleDataAdapter(cmd)
                dad.Fill(dtb)
            End Using
        End Using
        frm.subList_Set(dtb)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :チェックボックス・ラジオボックスのグループ作成 (グループ Flag 1 のとき)
    '   機能説明  :intBase 10/20/30 ラジオ 1-3、110/120 チェック 1-2
    '-------------------------------------------------------------------------------
    Private Sub subGroup_Set(ByVal udt As チェックボックス項目Data, ByVal intBase As Integer)

        Dim gbx As GroupBox
        Dim btn As ButtonBase
        Dim intI As Integer

        ' A group whose Flag is not 1 is not built, so its radio buttons are never put on the
        ' form.
        If udt.mintFlag <> 1 Then Exit Sub
        gbx = New GroupBox
        gbx.Text = udt.mstrGbxNm.Trim
        gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
        For intI = 1 To 8
            ' Field names are built from the position, so position 3 reads mblnchkNm3Flag,
            ' mstrchkNm3, mintchkNm3_X and mintchkNm3_Y; renaming those fields breaks this at run
            ' time.
            If fnc項目値(udt, "mblnchkNm" & intI & "Flag") = False Then Continue For
            If intBase < 100 Then
                ' Radio groups reuse the existing fields, so base 20 at position 5 gives rbn2_5,
                ' while check box groups get a new CheckBox on every call.
                btn = Me.GetType.GetField("rbn" & intBase \ 10 & "_" & intI).GetValue(Me)
                AddHandler CType(btn, RadioButton).CheckedChanged, AddressOf btnGroup_CheckedChanged
            Else
                btn = New CheckBox
                AddHandler CType(btn, CheckBox).CheckedChanged, AddressOf btnGroup_CheckedChanged
            End If
            btn.Text = fnc項目値(udt, "mstrchkNm" & intI)
            btn.Location = New Point(fnc項目値(udt, "mintchkNm" & intI & "_X"), fnc項目値(udt, "mintchkNm" & intI & "_Y"))
            btn.AutoSize = True
            ' The Tag is base plus position, so radio group 2 position 5 is 25 and check box group
            ' 1 position 3 is 113.
            btn.Tag = intBase + intI
            gbx.Controls.Add(btn)
        Next
        Me.Controls.Add(gbx)

    End Sub

    Private Function fnc項目値(ByVal udt As チェックボックス項目Data, ByVal strField As String) As Object
        ' Returns the named field as an Object, and the late binding of Option Strict Off lets
        ' callers compare it with False or use it as a coordinate.
        Return GetType(チェックボックス項目Data).GetField(strField).GetValue(udt)
    End Function
#End Region

#Region "イベント処理"
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)

        ' The base handlers run first, and then the host gets ShownGo and Disp_New_Go, in that
        ' order.
        MyBase.OnShown(e)
        RaiseEvent Frmプリント範囲_ShownGo()
        RaiseEvent Frmプリント範囲_Disp_New_Go()

    End Sub

    '終了 (F1・閉じる) は入力エラーがあっても閉じる
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)

        ' Cancel is reset before the base call, so the FormClosing handlers that the base call
        ' raises can still cancel.
        e.Cancel = False
        MyBase.OnFormClosing(e)

    End Sub

    Private Sub btnGroup_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' Tag and Checked are read late-bound: Tag 25 gives group 2 and Rbn2Chg(5), and a radio
        ' raises only when checked because the sibling it unchecks also fires CheckedChanged.
        Dim intTag As Integer = CInt(sender.Tag)
        Select Case intTag \ 10
            Case 1 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn1Chg(intTag Mod 10)
            Case 2 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn2Chg(intTag Mod 10)
            Case 3 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn3Chg(intTag Mod 10)
            Case 11 : RaiseEvent Frmプリント範囲_Chk1Chg(intTag Mod 10)
            Case 12 : RaiseEvent Frmプリント範囲_Chk2chg(intTag Mod 10)
        End Select

    End Sub

    '項目のイベントコード
    Private Function fncCode(ByVal sender As Object) As Integer
        ' Tag 72 is item 7, To: mintCode(7) is 10, so the code is 10 * 8 + 2 = 82.
        Return mintCode(CInt(sender.Tag) \ 10) * 8 + CInt(sender.Tag) Mod 10
    End Function

    Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)

        'エラーで戻ったときはエラーのメッセージを残す
        If mblnERR_On = False Then
            CntFP.mcntFPstrMsg = gudt項目Data(CInt(sender.Tag) \ 10).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
        End If
        RaiseEvent Frmプリント範囲_Got(fncCode(sender))

    End Sub

    Private Sub txt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' A failed check sets e.Cancel so focus stays in the box, but Lost is raised either way.
        If mblnChk_Cancel = False Then
            e.Cancel = Not fnc入力Check(sender)
        End If
        RaiseEvent Frmプリント範囲_Lost(fncCode(sender))

    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Also fires when the code sets Text, as in Load, sub中止, the date reformat and the select
        ' button.
        RaiseEvent Frmプリント範囲_Txtchg(fncCode(sender))
    End Sub

    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        ' Enter raises TxtIn and then moves to the next tab stop in forward order, wrapping
        ' around, which runs Validating on the box being left.
        If e.KeyCode = Keys.Enter Then
            RaiseEvent Frmプリント範囲_TxtIn(fncCode(sender))
            Me.SelectNextControl(sender, True, True, False, True)
            e.Handled = True
        End If

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :自由選択ボタン
    '   機能説明  :項目にフォーカスを移して (Got) から一覧を開き、選んだコードを表示する
    '-------------------------------------------------------------------------------
    Private Sub btn選択_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim intI As Integer = CInt(sender.Tag)
        ' Focus moves first, so Enter raises Got with this item's code before the list opens; the
        ' returned code is written whatever the dialog result.
        mtxtFrom(intI).Focus()
        fnc自由選択(intI).ShowDialog(Me)
        mtxtFrom(intI).Text = fnc自由選択(intI).fnc選択コード()

    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        ' Key numbers run 1 to 12 for F1-F12 and 13 to 24 with Shift, so Shift+F1 is 13 and F5 is
        ' Keys.F5 - Keys.F1 + 1 = 5.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            sub機能キー(e.KeyCode - Keys.F1 + 1 + IIf(e.Shift, 12, 0))
            e.Handled = True
        ElseIf e.KeyCode = Keys.ShiftKey And CntFP.mintShift = 0 Then
            subShift_Disp(12)
        End If
        MyBase.OnKeyDown(e)

    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)

        ' Releasing Shift returns the labels to keys 1-12.
        If e.KeyCode = Keys.ShiftKey Then subShift_Disp(0)
        MyBase.OnKeyUp(e)

    End Sub

    Private Sub subShift_Disp(ByVal intShift As Integer)

        ' The shift must be set before the labels are redrawn and re-enabled, because both read
        ' mintShift.
        CntFP.mintShift = intShift
        CntFP.cntsubFP_Disp(1)
        subFkey_Function()

    End Sub
#End Region

#Region "ファンクションキー"
    '-------------------------------------------------------------------------------
    '   機能      :ファンクションキー有効・無効 (Fkey)
    '-------------------------------------------------------------------------------
    Public Sub subFkey_Function()

        Dim intI As Integer
        For intI = 1 To 12
            ' Label n is enabled from Fkey(n + shift), so label 3 with Shift held uses Fkey(15).
            CntFP.lblF(intI).Enabled = Fkey(intI + CntFP.mintShift)
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :ファンクションキー処理
    '   機能説明  :有効なキーを Out で渡す。3 中止、13 担当者変更は画面で処理する。
    '              実行キーの前に入力中の項目をチェックする
    '-------------------------------------------------------------------------------
    Private Sub sub機能キー(ByVal intKey As Integer)

        ' A disabled key does nothing, whether it came from the keyboard or a label click.
        If Fkey(intKey) = False Then Exit Sub
        ' F1 and F3 turn off validation so leaving a box does not block them; other keys check the
        ' active box first, but Out is raised whatever the result, and mblnERR_On records it.
        If intKey = 1 Or intKey = 3 Then
            mblnChk_Cancel = True
        ElseIf TypeOf Me.ActiveControl Is WelvolorTextBox.WelvolorTextBox Then
            fnc入力Check(Me.ActiveControl)
        End If
        ' The host gets Out before the form's own handling of 3 and 13 runs.
        RaiseEvent Frmプリント範囲_Out(intKey)
        Select Case intKey
            Case 3
                sub中止()
            Case 13
                sub担当者変更()
        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :中止
    '   機能説明  :全項目を初期値に戻し、エラーを消して Disp_New_Go を渡す
    '-------------------------------------------------------------------------------
    Private Sub sub中止()

        Dim intI As Integer

        ' Validation stays off while the texts are reset and is turned back on only after
        ' Disp_New_Go, so host handlers run without checks.
        mblnChk_Cancel = True
        mblnERR_On = False
        For intI = 1 To 23
            mtxtFrom(intI).Text = fnc初期値(intI, False)
            mtxtTo(intI).Text = fnc初期値(intI, True)
        Next
        ' Clears the selections in the 部門, 仕入, メーカー and 季節 forms.
        gFrm部門選択.subSEL_Clear()
        gFrm仕入選択.subSEL_Clear()
        gFrmメーカー選択.subSEL_Clear()
        gFrm季節選択.subSEL_Clear()
        RaiseEvent Frmプリント範囲_Disp_New_Go()
        mblnChk_Cancel = False

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :担当者変更
    '   機能説明  :担当者マスタにある担当者コードなら glngIni担当者 とヘッダーへ
    '-------------------------------------------------------------------------------
    Private Sub sub担当者変更()

        ' The prompt shows the current code, and Cancel or a blank entry returns an empty string,
        ' which exits with no message.
        Dim strCd As String = InputBox("担当者コードを入力してください。", Me.Text, Format(glngIni担当者, "0")).Trim

        If strCd = "" Then Exit Sub
        gobjTanto.mintKaisya = gintIni会社
        ' At most nine digits are allowed, so CLng cannot overflow, and non-numeric input falls
        ' through to the not-registered message.
        If System.Text.RegularExpressions.Regex.IsMatch(strCd, "^[0-9]{1,9}$") Then
            gobjTanto.mlngCd = CLng(strCd)
            If gobjTanto.fncTanto_Check() Then
                glngIni担当者 = gobjTanto.mlngCd
                ' The header shows the code as five digits, so 42 becomes 00042.
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
                CntFP.mcntFPstrMsg = gobjTanto.mstrTanto_Name
                CntFP.cntsubFP_Disp(5)
                Exit Sub
            End If
        End If
        ' Reached for non-numeric input and for codes that fncTanto_Check rejects.
        CntFP.mcntFPstrMsg = "担当者 " & strCd & " は登録されていません。"
        CntFP.cntsubFP_Disp(5)

    End Sub
#End Region

#Region "入力チェック"
    '-------------------------------------------------------------------------------
    '   機能      :入力チェック
    '   返り値    :True 正常 / False エラー (メッセージ表示・mblnERR_On)
    '   機能説明  :数値と範囲 (InitFrom～InitTo)、期間は日付 (8 桁は yyyy/MM/dd に)、From <= To
    '-------------------------------------------------------------------------------
    Private Function fnc入力Check(ByVal txt As Object) As Boolean

        ' The item number comes from the Tag, so the same check serves both the From and To boxes.
        Dim intI As Integer = CInt(txt.Tag) \ 10
        Dim varFrom As Object
        Dim varTo As Object

        ' Free selection items are always accepted, since their box is read-only and filled from
        ' the list.
        If fnc自由選択(intI) IsNot Nothing Then Return True
        ' Eight digits are reformatted before parsing, so 12345678 becomes 1234/56/78, which
        ' fnc項目Check then rejects as an invalid date.
        If gudt項目Data(intI).mintNoteFlag = 2 And System.Text.RegularExpressions.Regex.IsMatch(txt.Text.Trim, "^[0-9]{8}$") Then
            txt.Text = Format(CLng(txt.Text.Trim), "0000/00/00")
        End If
        ' Both boxes are evaluated, but only the sender's own value must be valid, and From > To
        ' is an error only when both are valid; a From of 50 with a To of 10 fails.
        varFrom = fnc項目Check(intI, mtxtFrom(intI).Text)
        varTo = fnc項目Check(intI, mtxtTo(intI).Text)
        If IIf(txt Is mtxtFrom(intI), varFrom, varTo) Is Nothing OrElse _
           (gudt項目Data(intI).mintToTxtFlag = 1 AndAlso varFrom IsNot Nothing AndAlso varTo IsNot Nothing AndAlso varFrom > varTo) Then
            CntFP.mcntFPstrMsg = gudt項目Data(intI).mstrNoteContents.Trim & "の入力に誤りがあります。"
            CntFP.cntsubFP_Disp(5)
            ' The flag makes txt_Enter keep this message when focus returns to the box.
            mblnERR_On = True
            Return False
        End If
        mblnERR_On = False
        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :項目値チェック
    '   返り値    :比較する値 (品番 文字、期間 yyyyMMdd、他 数値)、誤りは Nothing
    '-------------------------------------------------------------------------------
    Private Function fnc項目Check(ByVal intI As Integer, ByVal strText As String) As Object

        Dim dtm As Date
        strText = strText.Trim
        ' Item 16 accepts any text, including an empty one, and is compared as a string.
        If intI = 16 Then Return strText
        If gudt項目Data(intI).mintNoteFlag = 2 Then
            ' A date must match yyyy/MM/dd exactly and is returned as a yyyyMMdd Long, so dates
            ' compare by number.
            If Date.TryParseExact(strText, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, dtm) Then Return CLng(Format(dtm, "yyyyMMdd"))
            Return Nothing
        End If
        ' An empty or non-numeric entry returns Nothing, and up to 15 digits always fit in a Long.
        If Not System.Text.RegularExpressions.Regex.IsMatch(strText, "^[0-9]{1,15}$") Then Return Nothing
        ' The range is InitFrom to InitTo inclusive, so with 0 to 999 the entry 1000 is rejected.
        If CLng(strText) < gudt項目Data(intI).mlngInitFrom Or CLng(strText) > gudt項目Data(intI).mlngInitTo Then Return Nothing
        Return CLng(strText)

    End Function
#End Region

#Region "自由選択"
    '-------------------------------------------------------------------------------
    '   機能      :店舗自由選択
    '   機能説明  :店舗マスタを店舗選択の一覧へ (未選択)
    '-------------------------------------------------------------------------------
    Public Sub Sub店舗自由選択()

        Dim dtb As New DataTable
        gobjTenpo.mintKaisya = gintIni会社
        ' The store list is replaced only when the data table fetch reports success.
        If gobjTenpo.FncTENPO_DataTable_Get(dtb) Then gFrm店舗選択.subList_Set(dtb)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :季節自由選択
    '   機能説明  :季節マスタを季節選択の一覧へ (未選択)
    '-------------------------------------------------------------------------------
    Public Sub Sub季節自由選択()

        ' Uses the same company-bound query path as the 仕入先 and メーカー lists.
        subMaster_Set(gFrm季節選択, "SELECT KISETU, KISETU_NM FROM KISETU WHERE KAISYA = :KAISYA ORDER BY KISETU")

    End Sub
#End Region

End Class
