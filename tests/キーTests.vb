Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :終了・中止・担当者・設定キーのテスト (F1, F3, Shift+F1, Shift+F5)
'-------------------------------------------------------------------------------
Public Class キーTests

    <Fact>
    Public Sub ShiftF1はマスタにある担当者だけに変える()

        mstrInput = "99"
        subRun(Sub()
                   subKey(Keys.F1 Or Keys.Shift)
                   Assert.Equal("00001", mdlg.CntHP.mcntHP_NAME(8))
                   Assert.Equal("担当者 99 は登録されていません。", mdlg.CntFP.Controls(0).Text)
                   mstrInput = "2"
                   subKey(Keys.F1 Or Keys.Shift)
                   Assert.Equal("00002", mdlg.CntHP.mcntHP_NAME(8))
               End Sub)

    End Sub

    <Fact>
    Public Sub F1は担当者と最後のCSVフォルダーを初期設定に書き次の起動で使う()

        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "SK2512_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(strDir)
        subデータ作成()
        mstrInput = "2"
        mstrSave_File = IO.Path.Combine(strDir, "a.CSV")
        subRun(Sub()
                   subKey(Keys.F1 Or Keys.Shift)
                   sub条件入力()
                   subKey(Keys.F8)
               End Sub)
        Dim strXml As String = IO.File.ReadAllText(mstr初期設定, Shift_JIS)
        Assert.Contains("<Xml担当者>00002</Xml担当者>", strXml)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & strDir & "</XmlCSV_WRITE_PATHLast>", strXml)
        subRun(Sub() Assert.Equal("00002", mdlg.CntHP.mcntHP_NAME(8)), False)

    End Sub

    <Fact>
    Public Sub F3は入力を起動時の値に戻しエラーを消す()

        Dim strStart As String = Nothing
        subRun(Sub()
                   strStart = mdlg.txt年月日From.Text
                   sub自由選択(19, 1)
                   mdlg.txt年月日From.Focus()
                   mdlg.txt年月日From.Text = "2026/99/99"
                   subKey(Keys.F8)
                   Assert.True(mdlg.mblnERR_On)
                   subKey(Keys.F3)
                   Assert.False(mdlg.mblnERR_On)
                   Assert.Equal(strStart, mdlg.txt年月日From.Text)
                   Assert.Equal("", mdlg.gFrm季節選択.fnc選択コード)
               End Sub)

    End Sub

    <Fact>
    Public Sub ShiftF5で選んだプリンターを表示し画面定義に残しF6で使う()

        Dim strFile As String = mstrAPL & "INI/SK2512_ﾙｰﾃｨﾝｸﾞ別売上構成表.xml"
        Dim intJobs As Integer = 帳票Tests.fnc完了ジョブ数()
        subデータ作成()
        mstrPrinter = "PDF"
        subRun(Sub()
                   subKey(Keys.F5 Or Keys.Shift)
                   Assert.Equal("PDF", mdlg.CntHP.mcntHP_NAME(11))
               End Sub)
        Try
            Assert.Contains("<Xmlプリンター>PDF</Xmlプリンター>", IO.File.ReadAllText(strFile, Shift_JIS))
            subRun(Sub()
                       Assert.Equal("PDF", gstrPrinterNm)
                       sub条件入力()
                       subKey(Keys.F6)
                   End Sub)
            For intI As Integer = 1 To 40
                If 帳票Tests.fnc完了ジョブ数() > intJobs Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.Equal(intJobs + 1, 帳票Tests.fnc完了ジョブ数())
        Finally
            IO.File.Delete(strFile)
        End Try

    End Sub

End Class
