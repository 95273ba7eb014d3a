Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

'-------------------------------------------------------------------------------
'   機能      :共通処理クラス
'   機能説明  :初期設定Xml読込・書込、データベース接続、システム日付、メッセージ取得、
'              CSV/PDF ファイル選択・書込
'   備考      :
'-------------------------------------------------------------------------------
Public Class clsCommDB

    '初期設定ファイル (mstrPATH の下)
    Const mstr初期設定_File As String = "\INI\初期設定.xml"

    ''' <summary>
    ''' The relative file path is joined by plain concatenation, so mstrPATH must be set before
    ''' pfc共通開始 or psb共通終了 and should not end in a path separator.
    ''' </summary>
    Public mstrPATH As String
    ''' <summary>
    ''' Replaced by a new object in pfcDBOpen; references taken before that call point to the old,
    ''' unopened connection.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String

    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer

    Public Xml初期設定 As XmlData初期設定

    ''' <summary>
    ''' Shared by the settings file and CSV output, so both are read and written as Shift_JIS.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData初期設定))

    '-------------------------------------------------------------------------------
    '   機能      :初期設定 (要素名はフィールド名)
    '-------------------------------------------------------------------------------
    Public Structure XmlData初期設定
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim Xml下代表示 As String
    End Structure

    '-------------------------------------------------------------------------------
    '   機能      :共通開始
    '   返り値    :True 初期設定読込OK / False 初期設定なし・読込不可
    '   機能説明  :mstrPATH\INI の初期設定を Xml初期設定 へ読込む
    '-------------------------------------------------------------------------------
    Public Function pfc共通開始(ByVal objFrm As Object) As Boolean

        ' Any failure, such as a missing file or malformed XML, returns False and leaves Xml初期設定
        ' unchanged. Settings absent from the file come out as Nothing in the structure.
        Try
            Using sr As New System.IO.StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(sr), XmlData初期設定)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :共通終了
    '   機能説明  :Xml初期設定 を初期設定ファイルへ書込む
    '-------------------------------------------------------------------------------
    Public Sub psb共通終了()

        ' Overwrites the file with the current Xml初期設定; errors are not caught and reach the
        ' caller.
        Using sw As New System.IO.StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
        End Using

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :データベース接続
    '   返り値    :True 接続OK / False 接続不可
    '-------------------------------------------------------------------------------
    Public Function pfcDBOpen() As Boolean

        ' The connection string comes from Xmlオラクル, so pfc共通開始 must have succeeded first. On
        ' failure mcnnMate still holds the new, unopened connection.
        Try
            mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :システム日付取得
    '   機能説明  :データベースの日付(yyyyMMdd)・時刻(HHmmss)
    '-------------------------------------------------------------------------------
    Public Function pfcGetSysdate() As Boolean

        ' Uses the database server's clock. Both values are digit strings converted with CInt, so
        ' a time string "093015" becomes 93015 with the leading zero lost. Requires an open
        ' mcnnMate; it returns True or throws.
        Dim dtb As New DataTable
        Using cmd As New OracleCommand("SELECT TO_CHAR(CURRENT_TIMESTAMP, 'YYYYMMDD') AS SDATE, " & _
                                       "TO_CHAR(CURRENT_TIMESTAMP, 'HH24MISS') AS STIME FROM DUAL", mcnnMate)
            Using dad As New OracleDataAdapter(cmd)
                dad.Fill(dtb)
            End Using
        End Using
        mintSYSDATE = CInt(dtb.Rows(0).Item("SDATE"))
        mintSYSDATE_Time = CInt(dtb.Rows(0).Item("STIME"))
        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :メッセージ取得
    '   返り値    :True 取得OK / False メッセージなし
    '   機能説明  :メッセージ番号 intFrom～intTo の最初のメッセージを mstrMsg_1 へ
    '-------------------------------------------------------------------------------
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean

        ' Messages are sorted by number and only the first is kept, so the lowest number in the
        ' inclusive range wins. mstrMsg_1 is cleared first, so on False it is "".
        Dim dtb As New DataTable
        mstrMsg_1 = ""
        Try
            Using cmd As New OracleCommand("SELECT MSG_TEXT FROM MSG WHERE MSG_NO BETWEEN :MSG_FROM AND :MSG_TO ORDER BY MSG_NO", mcnnMate)
                cmd.Parameters.AddWithValue("MSG_FROM", intFrom)
                cmd.Parameters.AddWithValue("MSG_TO", intTo)
                Using dad As New OracleDataAdapter(cmd)
                    dad.Fill(dtb)
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try
        If dtb.Rows.Count = 0 Then Return False
        mstrMsg_1 = CStr(dtb.Rows(0).Item("MSG_TEXT"))
        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :CSV(PDF)書出しファイル選択
    '   機能説明  :mintCSV_Write_Status 0 OK / 1 キャンセル / 2 書込み不可 / 9 エラー
    '-------------------------------------------------------------------------------
    Public Sub pfcCSV_Write_Main()

        ' Every path sets mintCSV_Write_Status, and mstrCSV_Write_File_Name stays "" when the
        ' dialog is cancelled.
        mstrCSV_Write_File_Name = ""
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            ' The case-insensitive suffix test keeps "out.CSV" as it is when the check string is
            ' ".csv", while "out" becomes "out.csv".
            If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
            End If
            Try
                ' OpenOrCreate creates an empty file when absent and leaves existing content
                ' untouched; opening for write confirms the location is writable before status 0
                ' is reported.
                Using fs As New System.IO.FileStream(mstrCSV_Write_File_Name, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
                End Using
            Catch ex As Exception
                mintCSV_Write_Status = 2
                Exit Sub
            End Try
            ' Storing the folder makes the next dialog open there.
            mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
            mintCSV_Write_Status = 0
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :CSV 1行書込み (Shift_JIS)
    '   返り値    :True 書込みOK / False 書込み不可
    '   機能説明  :blnAppend False で新しいファイルを始める
    '-------------------------------------------------------------------------------
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strLine As String) As Boolean

        Try
            ' Each call opens and closes the file. The first line of a new file is written with
            ' blnAppend False to truncate it, later lines with True. mstrCSV_Write_File_Name must
            ' first be set by pfcCSV_Write_Main with status 0.
            Using sw As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                sw.WriteLine(strLine)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
