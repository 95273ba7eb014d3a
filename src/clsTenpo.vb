Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :店舗マスタクラス
'   機能説明  :店舗一覧の取得 (店舗自由選択)
'   備考      :
'-------------------------------------------------------------------------------
Public Class clsTenpo

    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    Public mintKaisya As Integer

    '-------------------------------------------------------------------------------
    '   機能      :店舗一覧取得
    '   返り値    :True 取得OK / False 取得不可
    '   機能説明  :dtb に会社の店舗 (TENPO, TENPO_NM) を店舗順に
    '-------------------------------------------------------------------------------
    Public Function FncTENPO_DataTable_Get(ByVal dtb As DataTable) As Boolean

        Try
            Using cmd As New OracleCommand("SELECT TENPO, TENPO_NM FROM TENPO WHERE KAISYA = :KAISYA ORDER BY TENPO", mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
                Using dad As New OracleDataAdapter(cmd)
                    ' Fill appends to the caller's table, so rows from an earlier call remain
                    ' unless the caller clears them. TENPO and TENPO_NM columns are added if the
                    ' table lacks them.
                    dad.Fill(dtb)
                End Using
            End Using
            ' Also True when the company has no stores; dtb then gains no rows.
            Return True
        Catch ex As Exception
            ' Any database error gives False, and the exception is discarded.
            Return False
        End Try

    End Function

End Class
