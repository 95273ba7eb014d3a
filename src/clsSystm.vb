Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :システムマスタクラス
'   機能説明  :会社のシステムレコード (期首月・締日) 取得
'   備考      :
'-------------------------------------------------------------------------------
Public Class clsSystm

    Public mcnnMate As OracleConnection
    ''' <summary>
    ''' Holds one record at index 0. The caller puts the company number in mintKAISYA there, and
    ''' fncシステム_get writes the start month and closing day back into the same element.
    ''' </summary>
    Public mudtSYSTM(0) As SYSTM

    Public Structure SYSTM
        Dim mintKAISYA As Integer
        Dim mintHAJIME As Integer      '期首月
        Dim mintSIME As Integer        '締日
    End Structure

    '-------------------------------------------------------------------------------
    '   機能      :クリア
    '-------------------------------------------------------------------------------
    Public Sub subシステム_Clear_All()

        ' ReDim without Preserve recreates the one-element array, so the company number and both
        ' loaded values go back to 0 and must be set again before the next get.
        ReDim mudtSYSTM(0)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :システムレコード取得
    '   返り値    :True 取得OK / False レコードなし
    '   機能説明  :mudtSYSTM(0).mintKAISYA の期首月・締日
    '-------------------------------------------------------------------------------
    Public Function fncシステム_get() As Boolean

        Dim dtb As New DataTable
        ' The company number is bound as a parameter rather than joined into the SQL text.
        Using cmd As New OracleCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtSYSTM(0).mintKAISYA)
            Using dad As New OracleDataAdapter(cmd)
                dad.Fill(dtb)
            End Using
        End Using
        ' When no company row matches, mintHAJIME and mintSIME keep their earlier values.
        If dtb.Rows.Count = 0 Then Return False
        ' Only the first row is read if several match. CInt throws on a DBNull column, and nothing
        ' here catches it.
        mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0).Item("HAJIME"))
        mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0).Item("SIME"))
        Return True

    End Function

End Class
