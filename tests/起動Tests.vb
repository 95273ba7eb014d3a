Option Strict Off
Option Explicit On

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'-------------------------------------------------------------------------------
'   機能      :起動・終了のテスト
'-------------------------------------------------------------------------------
Public Class 起動Tests

    <Fact>
    Public Sub 起動すると初期設定とシステムを読み画面定義を書いてプリント範囲画面を出す()

        IO.File.Delete(mstrAPL & "INI/SK2512_ﾙｰﾃｨﾝｸﾞ別売上構成表.xml")
        subRun(Sub()
                   Assert.Equal("SK2512ﾙｰﾃｨﾝｸﾞ別売上構成表", mdlg.Text)
                   Assert.Equal(New String() {"1", "1", "00001"}, New String() {mdlg.CntHP.mcntHP_NAME(4), mdlg.CntHP.mcntHP_NAME(6), mdlg.CntHP.mcntHP_NAME(8)})
                   Assert.Equal(20, gobj日付管理.mint締日)
                   For Each intKey As Integer In New Integer() {1, 3, 5, 6, 7, 8}
                       Assert.True(mdlg.CntFP.lblF(intKey).Visible And mdlg.CntFP.lblF(intKey).Enabled)
                   Next
                   Assert.Equal("F8" & vbCrLf & "ＣＳＶ", mdlg.CntFP.lblF(8).Text)
               End Sub)
        Assert.True(IO.File.Exists(mstrAPL & "INI/SK2512_ﾙｰﾃｨﾝｸﾞ別売上構成表.xml"))

    End Sub

    <Theory>
    <InlineData("初期設定なし", "プログラム開始できませんでした。強制終了いたします。")>
    <InlineData("接続先なし", "データベースに接続できませんでした。強制終了いたします。")>
    Public Sub 初期設定かデータベースがないと知らせて終わる(ByVal str場合 As String, ByVal strMsg As String)

        Dim byt初期設定() As Byte = IO.File.ReadAllBytes(mstr初期設定)
        Try
            If str場合 = "初期設定なし" Then
                IO.File.Delete(mstr初期設定)
            Else
                IO.File.WriteAllBytes(mstr初期設定, Shift_JIS.GetBytes(Shift_JIS.GetString(byt初期設定).Replace("Port=5432", "Port=1")))
            End If
            Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & mstrAPL & "SK2512.Tests.exe""")
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            Using prc As Diagnostics.Process = Diagnostics.Process.Start(psi)
                Dim strOut As String = prc.StandardOutput.ReadToEnd()
                Assert.True(prc.WaitForExit(60000))
                Assert.Equal(strMsg, strOut.Trim)
            End Using
        Finally
            IO.File.WriteAllBytes(mstr初期設定, byt初期設定)
        End Try

    End Sub

End Class
