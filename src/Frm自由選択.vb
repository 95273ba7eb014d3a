Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :自由選択 (チェックリスト) フォーム
'   機能説明  :マスタのコード・名称を一覧にし、チェックしたコードを選択とする
'   備考      :店舗・部門・仕入先・メーカー・季節で共通
'-------------------------------------------------------------------------------
Public Class Frm自由選択
    Inherits Form

    ''' <summary>
    ''' List entries are added in the same order as mintCd is filled, so list index i always shows
    ''' code mintCd(i); the check state and the code are paired only through this shared index.
    ''' </summary>
    Protected lst選択 As New CheckedListBox
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so the subclasses' count properties return 0
    ''' and no index is valid until subList_Set has run.
    ''' </summary>
    Protected mintCd() As Integer = New Integer() {}

    ''' <summary>
    ''' The close button's DialogResult of OK makes a click, or Enter through AcceptButton, end
    ''' ShowDialog with OK. The list is added before the bottom-docked button so that docking lays
    ''' the button out first and the Fill list takes only the area above it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim btnOK As New Button
        btnOK.Text = "閉じる"
        btnOK.Dock = DockStyle.Bottom
        btnOK.DialogResult = DialogResult.OK
        lst選択.Dock = DockStyle.Fill
        ' With CheckOnClick a single click toggles the check box instead of first only selecting
        ' the row.
        lst選択.CheckOnClick = True
        Me.Controls.Add(lst選択)
        Me.Controls.Add(btnOK)
        Me.AcceptButton = btnOK
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Size = New Size(300, 400)
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :一覧セット
    '   機能説明  :dtb の 1列目 コード・2列目 名称 を未選択で一覧にする
    '-------------------------------------------------------------------------------
    Public Sub subList_Set(ByVal dtb As DataTable)

        ' Rebuilds the list and mintCd together from the table, so earlier checks are discarded.
        ' For rows (3, "A") and (12, "B"), mintCd becomes {3, 12} and the items read "3 A" and "12
        ' B", all unchecked. An empty table gives ReDim mintCd(-1), a zero-length array, and an
        ' empty list. Column 0 must convert with CInt, so a null or non-numeric code throws.
        Dim intI As Integer
        lst選択.Items.Clear()
        ReDim mintCd(dtb.Rows.Count - 1)
        For intI = 0 To dtb.Rows.Count - 1
            mintCd(intI) = CInt(dtb.Rows(intI).Item(0))
            lst選択.Items.Add(Format(mintCd(intI), "0") & " " & CStr(dtb.Rows(intI).Item(1)), False)
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :選択クリア
    '-------------------------------------------------------------------------------
    Public Sub subSEL_Clear()

        ' Leaves the items and mintCd in place and only clears the checks, so the codes stay valid
        ' for later reads.
        Dim intI As Integer
        For intI = 0 To lst選択.Items.Count - 1
            lst選択.SetItemChecked(intI, False)
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :選択したコード (表示用 "1,3")
    '-------------------------------------------------------------------------------
    Public Function fnc選択コード() As String

        ' CheckedIndices are visited in ascending list order and each index is mapped back through
        ' mintCd. With mintCd {5, 1, 3} and rows 0 and 2 checked, the result is "5,3"; with
        ' nothing checked it is "". The IIf puts a comma before every code except the first.
        Dim strCd As String = ""
        Dim intI As Integer
        For Each intI In lst選択.CheckedIndices
            strCd = strCd & IIf(strCd = "", "", ",") & Format(mintCd(intI), "0")
        Next
        Return strCd

    End Function

    ''' <summary>
    ''' Shared by the subclasses' indexed properties; intI must lie between 0 and the list count
    ''' minus 1, otherwise GetItemChecked throws.
    ''' </summary>
    Protected Function fnc選択(ByVal intI As Integer) As Boolean
        Return lst選択.GetItemChecked(intI)
    End Function

End Class

'-------------------------------------------------------------------------------
'   機能      :店舗選択
'-------------------------------------------------------------------------------
Public Class Frm店舗選択
    Inherits Frm自由選択

    ''' <summary>
    ''' One row's check state and code, as returned by mudtTENPO_SET.
    ''' </summary>
    Public Structure TENPO_SET
        Dim blnTSEL As Boolean
        Dim intCd As Integer
    End Structure

    Public Sub New()
        MyBase.New()
        Me.Text = "店舗選択"
    End Sub

    ''' <summary>
    ''' Number of rows loaded by the last subList_Set, for use as the loop bound 0 to mintTenpo_Max
    ''' - 1.
    ''' </summary>
    Public ReadOnly Property mintTenpo_Max() As Integer
        Get
            Return mintCd.Length
        End Get
    End Property

    Public ReadOnly Property mudtTENPO_SET(ByVal intI As Integer) As TENPO_SET
        Get
            ' A fresh value is built on each read, so it shows the check state at the moment of
            ' reading rather than a stored copy; an index outside mintCd throws.
            Dim udt As TENPO_SET
            udt.blnTSEL = fnc選択(intI)
            udt.intCd = mintCd(intI)
            Return udt
        End Get
    End Property

End Class

'-------------------------------------------------------------------------------
'   機能      :部門選択
'-------------------------------------------------------------------------------
Public Class Frm部門選択
    Inherits Frm自由選択

    ''' <summary>
    ''' Same pairing as in the store form: the check state and code of one row.
    ''' </summary>
    Public Structure BUMON_SET
        Dim blnBSEL As Boolean
        Dim intCd As Integer
    End Structure

    Public Sub New()
        MyBase.New()
        Me.Text = "部門選択"
    End Sub

    ''' <summary>
    ''' Row count from the last subList_Set, 0 before it.
    ''' </summary>
    Public ReadOnly Property mintBumon_Max() As Integer
        Get
            Return mintCd.Length
        End Get
    End Property

    Public ReadOnly Property mudtBUMON_SET(ByVal intI As Integer) As BUMON_SET
        Get
            ' Read live from the list on each access, like the store version.
            Dim udt As BUMON_SET
            udt.blnBSEL = fnc選択(intI)
            udt.intCd = mintCd(intI)
            Return udt
        End Get
    End Property

End Class

'-------------------------------------------------------------------------------
'   機能      :仕入先選択
'-------------------------------------------------------------------------------
Public Class Frm仕入選択
    Inherits Frm自由選択

    ''' <summary>
    ''' Check state and code of one supplier row.
    ''' </summary>
    Public Structure Siire_SET
        Dim blnSEL As Boolean
        Dim intCd As Integer
    End Structure

    Public Sub New()
        MyBase.New()
        Me.Text = "仕入先選択"
    End Sub

    ''' <summary>
    ''' Row count from the last subList_Set, 0 before it.
    ''' </summary>
    Public ReadOnly Property mintSiire_Max() As Integer
        Get
            Return mintCd.Length
        End Get
    End Property

    Public ReadOnly Property mudtSiire_SET(ByVal intI As Integer) As Siire_SET
        Get
            ' Built from the current check state at each read; the index must be within the loaded
            ' rows.
            Dim udt As Siire_SET
            udt.blnSEL = fnc選択(intI)
            udt.intCd = mintCd(intI)
            Return udt
        End Get
    End Property

End Class

'-------------------------------------------------------------------------------
'   機能      :メーカー選択
'-------------------------------------------------------------------------------
Public Class Frmメーカー選択
    Inherits Frm自由選択

    ''' <summary>
    ''' Check state and code of one maker row.
    ''' </summary>
    Public Structure maker_SET
        Dim blnSEL As Boolean
        Dim intCd As Integer
    End Structure

    Public Sub New()
        MyBase.New()
        Me.Text = "メーカー選択"
    End Sub

    ''' <summary>
    ''' Row count from the last subList_Set, 0 before it.
    ''' </summary>
    Public ReadOnly Property mintmaker_Max() As Integer
        Get
            Return mintCd.Length
        End Get
    End Property

    Public ReadOnly Property mudtmaker_SET(ByVal intI As Integer) As maker_SET
        Get
            ' Built from the current check state at each read; the index must be within the loaded
            ' rows.
            Dim udt As maker_SET
            udt.blnSEL = fnc選択(intI)
            udt.intCd = mintCd(intI)
            Return udt
        End Get
    End Property

End Class

'-------------------------------------------------------------------------------
'   機能      :シーズン選択
'-------------------------------------------------------------------------------
Public Class Frm季節選択
    Inherits Frm自由選択

    ''' <summary>
    ''' Check state and code of one season row.
    ''' </summary>
    Public Structure KISETU_SET
        Dim blnSEL As Boolean
        Dim intCd As Integer
    End Structure

    Public Sub New()
        MyBase.New()
        Me.Text = "シーズン選択"
    End Sub

    ''' <summary>
    ''' Row count from the last subList_Set, 0 before it.
    ''' </summary>
    Public ReadOnly Property mintKisetu_Max() As Integer
        Get
            Return mintCd.Length
        End Get
    End Property

    Public ReadOnly Property mudtKISETU_SET(ByVal intI As Integer) As KISETU_SET
        Get
            ' Built from the current check state at each read; the index must be within the loaded
            ' rows.
            Dim udt As KISETU_SET
            udt.blnSEL = fnc選択(intI)
            udt.intCd = mintCd(intI)
            Return udt
        End Get
    End Property

End Class
