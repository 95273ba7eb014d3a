Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :集計明細
'   機能説明  :売上明細を gPara基本 の条件と自由選択で絞り込み、intGroup 順に集計して
'              gudtOutTable_1 へ (グループ列 "G" & 列名、集計列 取得_明細)
'   備考      :gblnTanaJanFlag True は在庫セットのワーク (会社・店舗・端末) の商品だけ
'-------------------------------------------------------------------------------
Public Class Frm集計明細
    Inherits Form

    ''' <summary>
    ''' One entry per criterion index in mstrCol. blnWhereFlag adds a WHERE condition, lngFrom and
    ''' lngTo give its inclusive BETWEEN range, and intGroup gives its position in GROUP BY, with -1
    ''' (set by subPara_new) meaning not grouped.
    ''' </summary>
    Public Structure Para基本
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim intGroup As Integer
    End Structure

    Public Structure Para取得
        Dim blnGetFlag As Boolean
    End Structure

    ''' <summary>
    ''' The command from fnc集計SQL is bound to this connection, so it must be assigned before the
    ''' form is shown.
    ''' </summary>
    Public gcnnMate As OracleConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer
    Public gblnTanaJanFlag As Boolean
    ''' <summary>
    ''' Set True by sub集計 when the query fails or 中止 was pressed; the caller reads it after the form
    ''' closes to know whether gudtOutTable_1 can be used.
    ''' </summary>
    Public gblnCancel As Boolean
    ''' <summary>
    ''' Only indexes 1 to 30 are read by fnc集計SQL; index 0 is initialized but never matched.
    ''' </summary>
    Public gPara基本(30) As Para基本
    ''' <summary>
    ''' Only element 51 is read here, as the switch for the sum columns.
    ''' </summary>
    Public gPara取得(51) As Para取得
    ''' <summary>
    ''' Elements 2 and 4 select the sum columns listed in mstr明細; the other elements have no column.
    ''' </summary>
    Public gPara明細(4) As Para取得
    Public gstrHINBANFrom As String
    Public gstrHINBANTo As String
    ''' <summary>
    ''' Replaced by a new table on every run, so a reference taken from an earlier run keeps that
    ''' run's rows.
    ''' </summary>
    Public gudtOutTable_1 As New DataTable

    ''' <summary>
    ''' Each free selection is a code array, a count limiting how many of its elements are used, and
    ''' a flag that switches the criterion from a range to an IN list; see fnc自由選択.
    ''' </summary>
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

    'gPara基本 の添字の列 (1 売上日, 3 店舗, 4 大分類, 5 分類, 6 部門, 7 仕入先, 8 メーカー, 9 クラス, 10 商品,
    '11 担当者, 12 得意先, 15 レポート, 19 委託, 20 レジ, 26 品番, 27 カラー, 28 サイズ, 29 季節, 30 品区分)
    Private Shared ReadOnly mstrCol() As String = {"", "U.URI_DATE", "", "U.TENPO", "B.DAIBUNRUI", "B.BUNRUI", "H.BUMON", "H.SIIRE", _
        "H.MAKER", "H.CLASS_CD", "U.SHOHIN", "U.TANTO", "U.TOKUI", "", "", "U.REPORT", "", "", "", "H.ITAKU", "U.REGI", _
        "", "", "", "", "", "H.HINBAN", "H.COLOR_CD", "H.SIZE_CD", "H.KISETU", "H.HINKUBN"}
    'gPara取得 51 全売上、gPara明細 2 売上金額 4 原価金額
    Private Shared ReadOnly mstr明細() As String = {"", "", "URKEI", "", "DKEI"}

    ''' <summary>
    ''' Set only by the 中止 button; sub集計 can see it only while Application.DoEvents processes
    ''' pending clicks.
    ''' </summary>
    Private mblnCancel As Boolean
    Private mlbl As New Label
    Private WithEvents mbtn中止 As New Button

    ''' <summary>
    ''' With no control box, the form closes only through sub集計 setting DialogResult.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "集計明細"
        Me.ClientSize = New Size(320, 100)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ControlBox = False
        mlbl.SetBounds(20, 20, 280, 20)
        mlbl.Text = "集計中です。"
        mbtn中止.SetBounds(120, 60, 80, 26)
        mbtn中止.Text = "中止"
        Me.Controls.Add(mlbl)
        Me.Controls.Add(mbtn中止)
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :パラメータ初期化
    '-------------------------------------------------------------------------------
    Public Sub subPara_new()

        ' ReDim without Preserve replaces all three arrays, so every flag becomes False and every
        ' range 0; intGroup is then set to -1 so no column is grouped until a caller sets it. Call
        ' this before filling criteria for a new run, since the fields keep their values between
        ' showings.
        Dim intI As Integer
        ReDim gPara基本(30)
        ReDim gPara取得(51)
        ReDim gPara明細(4)
        For intI = 0 To 30
            gPara基本(intI).intGroup = -1
        Next
        gstrHINBANFrom = ""
        gstrHINBANTo = ""
        mudtTENPO_SET = New Integer() {} : mintTENPO_Free_MAX = 0 : mblnTenpoFree = False
        mudtBUMON_SET = New Integer() {} : mintBUMON_Free_MAX = 0 : mblnBumonFree = False
        mudtSIIRE_SET = New Integer() {} : mintSIIRE_Free_MAX = 0 : mblnSiireFree = False
        mudtMAKER_SET = New Integer() {} : mintMAKER_Free_MAX = 0 : mblnMakerFree = False
        mudtKISETU_SET = New Integer() {} : mintKISETU_Free_MAX = 0 : mblnKisetuFree = False

    End Sub

    Private Sub mbtn中止_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtn中止.Click
        mblnCancel = True
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :表示のたびに集計を実行する (Shown は最初の表示だけのため)
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)

        ' BeginInvoke queues sub集計 until the current visibility change has finished, so the form
        ' and its label are on screen before the blocking query starts. Hiding the form also
        ' raises this event but runs nothing.
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then Me.BeginInvoke(New MethodInvoker(AddressOf sub集計))

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :集計実行
    '-------------------------------------------------------------------------------
    Private Sub sub集計()

        ' Both flags are reset before each run. Refresh and DoEvents paint the label and let an
        ' already queued click on 中止 skip the query. Fill blocks the UI thread, so a click during
        ' the query is seen only by the second DoEvents; it then marks the run cancelled even
        ' though the table was filled.
        mblnCancel = False
        gblnCancel = False
        Me.Refresh()
        Application.DoEvents()
        If mblnCancel = False Then
            Try
                ' Created before the query so that a failure leaves an empty table instead of the
                ' previous result.
                gudtOutTable_1 = New DataTable
                Using cmd As OracleCommand = fnc集計SQL()
                    Using dad As New OracleDataAdapter(cmd)
                        dad.Fill(gudtOutTable_1)
                    End Using
                End Using
            Catch ex As Exception
                MsgBox(ex.Message)
                gblnCancel = True
            End Try
        End If
        Application.DoEvents()
        If mblnCancel Then gblnCancel = True
        'キーから開いたとき Mono は Close では閉じないため DialogResult で閉じる
        Me.DialogResult = DialogResult.OK

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :集計SQL 作成
    '   返り値    :パラメータ付きのコマンド
    '-------------------------------------------------------------------------------
    Private Function fnc集計SQL() As OracleCommand

        Dim cmd As New OracleCommand("", gcnnMate)
        Dim strSelect As String = ""
        Dim strGroup As String = ""
        Dim strWhere As String = " WHERE U.KAISYA = :KAISYA"
        Dim intFree() As Integer
        Dim intI As Integer
        Dim intJ As Integer
        Dim intG As Integer

        ' Added once but referred to twice in the SQL text when gblnTanaJanFlag is set, because
        ' the TANAKAN_WK subquery also uses :KAISYA.
        cmd.Parameters.AddWithValue("KAISYA", gintIni会社)

        'グループ (intGroup 0, 1, … の順)
        For intG = 0 To 30
            ' The outer loop walks group positions and the inner loop criteria, so columns appear
            ' in ascending intGroup order. With gPara基本(6).intGroup = 0 and gPara基本(3).intGroup =
            ' 1, the select list starts "H.BUMON AS GBUMON, U.TENPO AS GTENPO, " and the grouping
            ' is "H.BUMON, U.TENPO". Entries sharing a position come in index order; -1 never
            ' matches.
            For intI = 1 To 30
                If gPara基本(intI).intGroup = intG And mstrCol(intI) <> "" Then
                    strSelect = strSelect & mstrCol(intI) & " AS G" & mstrCol(intI).Substring(2) & ", "
                    strGroup = strGroup & IIf(strGroup = "", "", ", ") & mstrCol(intI)
                End If
            Next
        Next

        '集計項目
        If gPara取得(51).blnGetFlag Then
            ' Sum columns are added only when gPara取得(51) is set; with gPara明細(2) and (4) both set
            ' this adds SUM(U.URKEI) AS URIALL_URKEI and SUM(U.DKEI) AS URIALL_DKEI.
            For intJ = 0 To 4
                If gPara明細(intJ).blnGetFlag And mstr明細(intJ) <> "" Then
                    strSelect = strSelect & "SUM(U." & mstr明細(intJ) & ") AS URIALL_" & mstr明細(intJ) & ", "
                End If
            Next
        End If

        '条件 (自由選択はチェックしたコード、品番は文字の範囲)
        For intI = 1 To 30
            ' Criteria without a flag or without a column are skipped.
            If gPara基本(intI).blnWhereFlag = False Or mstrCol(intI) = "" Then Continue For
            intFree = fnc自由選択(intI)
            If intFree IsNot Nothing Then
                ' The list always starts with :F{i}_0 bound to -1, so the IN list has at least one
                ' element even when no code was checked. For index 6 with codes {10, 20} the text
                ' is "H.BUMON IN (:F6_0, :F6_1, :F6_2)" with values -1, 10 and 20.
                strWhere = strWhere & " AND " & mstrCol(intI) & " IN (:F" & intI & "_0"
                cmd.Parameters.AddWithValue("F" & intI & "_0", -1)
                For intJ = 0 To intFree.Length - 1
                    strWhere = strWhere & ", :F" & intI & "_" & intJ + 1
                    cmd.Parameters.AddWithValue("F" & intI & "_" & intJ + 1, intFree(intJ))
                Next
                strWhere = strWhere & ")"
            Else
                ' Index 26 (品番) takes its bounds from the strings gstrHINBANFrom and gstrHINBANTo,
                ' so it compares as text; every other criterion uses the Long lngFrom and lngTo.
                ' Both bounds are inclusive.
                strWhere = strWhere & " AND " & mstrCol(intI) & " BETWEEN :F" & intI & " AND :T" & intI
                cmd.Parameters.AddWithValue("F" & intI, IIf(intI = 26, gstrHINBANFrom, gPara基本(intI).lngFrom))
                cmd.Parameters.AddWithValue("T" & intI, IIf(intI = 26, gstrHINBANTo, gPara基本(intI).lngTo))
            End If
        Next
        ' Limits rows to products listed in the work table for the company, store and terminal
        ' taken from the startup settings.
        If gblnTanaJanFlag Then
            strWhere = strWhere & " AND U.SHOHIN IN (SELECT W.SHOHIN FROM TANAKAN_WK W" & _
                       " WHERE W.KAISYA = :KAISYA AND W.TENPO = :TENPO AND W.TNMTNO = :TNMTNO)"
            cmd.Parameters.AddWithValue("TENPO", gintIni店舗)
            cmd.Parameters.AddWithValue("TNMTNO", gintIni端末)
        End If

        ' TrimEnd removes the ", " left after the last select item. At least one group or sum
        ' column must be requested, because an empty select list makes the statement invalid and
        ' that error ends in the message box of sub集計. GROUP BY and ORDER BY share one list; with
        ' no groups the sums cover all matching rows in a single row.
        cmd.CommandText = "SELECT " & strSelect.TrimEnd(","c, " "c) & _
                          " FROM URIAGE U INNER JOIN SHOHIN H ON H.KAISYA = U.KAISYA AND H.SHOHIN = U.SHOHIN" & _
                          " LEFT JOIN BUMON B ON B.KAISYA = H.KAISYA AND B.BUMON = H.BUMON" & strWhere & _
                          IIf(strGroup = "", "", " GROUP BY " & strGroup & " ORDER BY " & strGroup)
        Return cmd

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :自由選択のコード (自由選択でない項目は Nothing)
    '-------------------------------------------------------------------------------
    Private Function fnc自由選択(ByVal intI As Integer) As Integer()

        ' Only indexes 3, 6, 7, 8 and 29 can be free selections, and only while their flag is set;
        ' Nothing tells fnc集計SQL to use the BETWEEN range instead. A set flag with no codes
        ' returns an empty array, giving an IN list holding only the -1 entry.
        Select Case intI
            Case 3 : If mblnTenpoFree Then Return fncCopy(mudtTENPO_SET, mintTENPO_Free_MAX)
            Case 6 : If mblnBumonFree Then Return fncCopy(mudtBUMON_SET, mintBUMON_Free_MAX)
            Case 7 : If mblnSiireFree Then Return fncCopy(mudtSIIRE_SET, mintSIIRE_Free_MAX)
            Case 8 : If mblnMakerFree Then Return fncCopy(mudtMAKER_SET, mintMAKER_Free_MAX)
            Case 29 : If mblnKisetuFree Then Return fncCopy(mudtKISETU_SET, mintKISETU_Free_MAX)
        End Select
        Return Nothing

    End Function

    Private Function fncCopy(ByVal intSET() As Integer, ByVal intMax As Integer) As Integer()

        ' The copy length is the smaller of the count and the array length: a count of 5 with 3
        ' codes copies 3, and a count of 0 gives Dim intCopy(-1), an empty array. The caller's
        ' array is not modified.
        Dim intCopy(Math.Min(intMax, intSET.Length) - 1) As Integer
        Array.Copy(intSET, intCopy, intCopy.Length)
        Return intCopy

    End Function

End Class
