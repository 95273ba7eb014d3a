Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :プリント範囲画面のテスト (画面定義・月度範囲・自由選択・入力チェック)
'-------------------------------------------------------------------------------
Public Class プリント範囲Tests

    <Theory>
    <InlineData(20, 20261215, 20261121, 20261220)>
    <InlineData(20, 20261225, 20261221, 20270120)>
    <InlineData(0, 20261215, 20261201, 20261231)>
    <InlineData(31, 20260215, 20260201, 20260228)>
    Public Sub 月度範囲は締日で区切る(ByVal int締日 As Integer, ByVal intDate As Integer, ByVal intStart As Integer, ByVal intEnd As Integer)

        Dim obj As New cls日付管理
        obj.mint締日 = int締日
        obj.mintStartDate = intDate
        obj.mintEndDate = intDate
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Assert.Equal(intStart, obj.mintStart月日付)
        Assert.Equal(intEnd, obj.mintEnd月日付)

    End Sub

    <Fact>
    Public Sub 画面定義のFlag0は隠しFlag1は範囲付きで出し店舗一覧を読む()

        Dim strFile As String = mstrAPL & "INI/SK2512_ﾙｰﾃｨﾝｸﾞ別売上構成表.xml"
        IO.File.Delete(strFile)
        subRun(Sub()
               End Sub)
        Dim strXml As String = IO.File.ReadAllText(strFile, Shift_JIS)
        IO.File.WriteAllText(strFile, strXml.Replace("部門*:      　 ,0000,", "部門*:      　 ,0001,"), Shift_JIS)
        subデータ作成()
        Try
            subRun(Sub()
                       Assert.False(mdlg.Controls.Contains(mdlg.txt大分類From))
                       Assert.Equal("0", mdlg.txt大分類From.Text)
                       Assert.True(mdlg.Controls.Contains(mdlg.txt部門From) And mdlg.Controls.Contains(mdlg.txt部門To))
                       Assert.Equal(New String() {"0", "9999"}, New String() {mdlg.txt部門From.Text, mdlg.txt部門To.Text})
                       mdlg.txt部門To.Focus()
                       mdlg.txt部門To.Text = "10000"
                       subKey(Keys.F8)
                       Assert.True(mdlg.mblnERR_On)
                       Assert.Equal(New Integer() {1, 2, 3}, Enumerable.Range(0, mdlg.gFrm店舗選択.mintTenpo_Max).Select(Function(i) mdlg.gFrm店舗選択.mudtTENPO_SET(i).intCd).ToArray)
                   End Sub)
        Finally
            IO.File.WriteAllText(strFile, strXml, Shift_JIS)
        End Try

    End Sub

    <Fact>
    Public Sub 誤った入力はエラーにして実行を断り直すと消える()

        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "SK2512_ERR_" & Guid.NewGuid.ToString("N") & ".CSV")
        mstrSave_File = strFile
        subRun(Sub()
                   Dim lblMsg As Control = mdlg.CntFP.Controls(0)
                   mdlg.txt年月日２To.Text = "2026/12/10"
                   mdlg.txt年月日２From.Focus()
                   For Each str As String In New String() {"2026/13/40", "2026/12/21", "abc"}
                       mdlg.txt年月日２From.Text = str
                       subKey(Keys.F8)
                       Assert.True(mdlg.mblnERR_On, str)
                       Assert.Equal("入力に誤りがあります。訂正してから実行してください。", lblMsg.Text)
                   Next
                   mdlg.txt年月日２From.Text = "20261201"
                   mstrSave_File = Nothing
                   subKey(Keys.F8)
                   Assert.False(mdlg.mblnERR_On)
                   Assert.Equal("2026/12/01", mdlg.txt年月日２From.Text)
               End Sub)
        Assert.False(IO.File.Exists(strFile))

    End Sub

End Class
