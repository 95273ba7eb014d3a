Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :部門マスタクラス
'   機能説明  :部門チェック・部門一覧の取得
'   備考      :
'-------------------------------------------------------------------------------
Public Class clsBumon

    ''' <summary>
    ''' fncBumon_Check needs this connection already open, since ExecuteScalar does not open it.
    ''' </summary>
    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    Public mintKaisya As Integer
    Public mintCd As Integer
    Public mstrBumon_Name As String

    '-------------------------------------------------------------------------------
    '   機能      :部門チェック
    '   返り値    :True 部門あり / False 部門なし
    '   機能説明  :mintKaisya・mintCd の部門名を mstrBumon_Name へ
    '-------------------------------------------------------------------------------
    Public Function fncBumon_Check() As Boolean

        ' ExecuteScalar returns Nothing when no row matches and DBNull when the name is null; both
        ' give False and leave mstrBumon_Name at its previous value. Database errors are not
        ' caught and reach the caller.
        Dim obj As Object
        Using cmd As New OracleCommand("SELECT BUMON_NM FROM BUMON WHERE KAISYA = :KAISYA AND BUMON = :BUMON", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("BUMON", mintCd)
            obj = cmd.ExecuteScalar()
        End Using
        If obj Is Nothing OrElse IsDBNull(obj) Then Return False
        mstrBumon_Name = CStr(obj)
        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :部門一覧取得
    '   返り値    :True 取得OK / False 取得不可
    '   機能説明  :dtb に大分類・分類・部門の範囲の部門 (BUMON, BUMON_NM) を部門順に
    '-------------------------------------------------------------------------------
    Public Function FncBUMON_DataTable_Get_1(ByVal dtb As DataTable, _
                                             ByVal int大分類From As Integer, ByVal int大分類To As Integer, _
                                             ByVal int分類From As Integer, ByVal int分類To As Integer, _
                                             ByVal int部門From As Integer, ByVal int部門To As Integer) As Boolean

        ' Fill appends to dtb rather than clearing it, so pass a fresh table. The three ranges are
        ' inclusive and combined with AND. The result has the code in column 0 and the name in
        ' column 1, the layout Frm自由選択.subList_Set reads. Any exception is reported only as False.
        Try
            Using cmd As New OracleCommand("SELECT BUMON, BUMON_NM FROM BUMON WHERE KAISYA = :KAISYA" & _
                                           " AND DAIBUNRUI BETWEEN :DAI_FROM AND :DAI_TO" & _
                                           " AND BUNRUI BETWEEN :BUN_FROM AND :BUN_TO" & _
                                           " AND BUMON BETWEEN :BUMON_FROM AND :BUMON_TO ORDER BY BUMON", mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
                cmd.Parameters.AddWithValue("DAI_FROM", int大分類From)
                cmd.Parameters.AddWithValue("DAI_TO", int大分類To)
                cmd.Parameters.AddWithValue("BUN_FROM", int分類From)
                cmd.Parameters.AddWithValue("BUN_TO", int分類To)
                cmd.Parameters.AddWithValue("BUMON_FROM", int部門From)
                cmd.Parameters.AddWithValue("BUMON_TO", int部門To)
                Using dad As New OracleDataAdapter(cmd)
                    dad.Fill(dtb)
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
