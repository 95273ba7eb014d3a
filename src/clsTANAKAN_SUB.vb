Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

Namespace clsTANAKAN_SUB

    '-------------------------------------------------------------------------------
    '   機能      :在庫(棚) 抽出セットクラス
    '   機能説明  :仕入期間・店舗・季節で仕入れた商品を端末別ワークテーブルへセット
    '   備考      :条件句は呼出し元が組み立てたものをそのまま連結する
    '-------------------------------------------------------------------------------
    Public Class mclsTANAKAN_SUB

        ''' <summary>
        ''' The three fields key the work rows. Both the delete and the insert use all three, so one
        ''' terminal's rows are replaced and other terminals' rows are untouched.
        ''' </summary>
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintTNMTNO As Integer

        '-------------------------------------------------------------------------------
        '   機能      :SK2512 用ワークセット
        '   返り値    :True 正常 / False 異常
        '   機能説明  :会社・店舗・端末のワークを消し、仕入明細から商品をセット
        '              strTENPO 例 "IN ( 0 , 1 , 3 )"、strSSDate 例 " BETWEEN 20261201 AND 20261231"
        '-------------------------------------------------------------------------------
        Public Function FncTANAKAN_SET_SK2512_Go(ByVal strTENPO As String, ByVal strKISETU As String, ByVal strSSDate As String) As Boolean

            Dim strSQL As String

            Try
                ' Deleting first means a repeated call for the same key gives the same rows, not
                ' duplicates. The global connection must already be open, because ExecuteNonQuery
                ' does not open it.
                Using cmd As New OracleCommand("DELETE FROM TANAKAN_WK WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND TNMTNO = :TNMTNO", gobjCommDB.mcnnMate)
                    cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
                    cmd.Parameters.AddWithValue("TENPO", mintTENPO)
                    cmd.Parameters.AddWithValue("TNMTNO", mintTNMTNO)
                    cmd.ExecuteNonQuery()
                End Using

                ' DISTINCT gives one work row per product even when many purchase lines hold it.
                ' The join with SHOHIN drops purchase lines whose product is not in the product
                ' table.
                strSQL = "INSERT INTO TANAKAN_WK (KAISYA, TENPO, TNMTNO, SHOHIN)" & _
                         " SELECT DISTINCT :KAISYA, :TENPO, :TNMTNO, S.SHOHIN FROM SIIRE_MEISAI S, SHOHIN H" & _
                         " WHERE H.KAISYA = S.KAISYA AND H.SHOHIN = S.SHOHIN AND S.KAISYA = :KAISYA"
                ' Each fragment is appended after the column name exactly as given, so it must
                ' begin with an operator. For example, "IN ( 0 , 1 , 3 )" yields " AND S.TENPO IN
                ' ( 0 , 1 , 3 )". A blank or all-space fragment adds no filter.
                If Trim(strTENPO) <> "" Then strSQL = strSQL & " AND S.TENPO " & strTENPO
                If Trim(strKISETU) <> "" Then strSQL = strSQL & " AND H.KISETU " & strKISETU
                If Trim(strSSDate) <> "" Then strSQL = strSQL & " AND S.SS_DATE " & strSSDate

                Using cmd As New OracleCommand(strSQL, gobjCommDB.mcnnMate)
                    ' These values fill the select list as well as the company condition. The
                    ' TENPO written to each work row is always mintTENPO, not the stores matched
                    ' by strTENPO.
                    cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
                    cmd.Parameters.AddWithValue("TENPO", mintTENPO)
                    cmd.Parameters.AddWithValue("TNMTNO", mintTNMTNO)
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                ' An exception from either statement is caught and reported only as False, and its
                ' message is discarded.
                Return False
            End Try

        End Function

    End Class

End Namespace
