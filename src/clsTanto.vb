Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :担当者マスタクラス
'   機能説明  :担当者の存在チェック (担当者変更)
'   備考      :
'-------------------------------------------------------------------------------
Public Class clsTanto

    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    Public mintKaisya As Integer
    ''' <summary>
    ''' mintKaisya and mlngCd are the inputs that select the staff row. mstrTanto_Name is the output
    ''' and is written only on success.
    ''' </summary>
    Public mlngCd As Long
    Public mstrTanto_Name As String

    '-------------------------------------------------------------------------------
    '   機能      :担当者チェック
    '   返り値    :True 担当者あり / False 担当者なし
    '   機能説明  :mintKaisya・mlngCd の担当者名を mstrTanto_Name へ
    '-------------------------------------------------------------------------------
    Public Function fncTanto_Check() As Boolean

        Dim obj As Object
        Using cmd As New OracleCommand("SELECT TANTO_NM FROM TANTO WHERE KAISYA = :KAISYA AND TANTO = :TANTO", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("TANTO", mlngCd)
            ' ExecuteScalar returns the first column of the first row, so only one name is read
            ' even if several rows match.
            obj = cmd.ExecuteScalar()
        End Using
        ' Nothing means no row. DBNull means the row exists but its name is null. Both count as
        ' not found and leave mstrTanto_Name as it was.
        If obj Is Nothing OrElse IsDBNull(obj) Then Return False
        mstrTanto_Name = CStr(obj)
        Return True

    End Function

End Class
