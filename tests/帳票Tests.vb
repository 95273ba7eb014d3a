Option Strict Off
Option Explicit On

Imports System.Reflection

'-------------------------------------------------------------------------------
'   機能      :帳票 (F5 表示・F6 即印字・F7 ＰＤＦ) のテスト
'-------------------------------------------------------------------------------
Public Class 帳票Tests

    '帳票の明細・ＴＴＬ・構成比の並び (CSV と同じ数値、金額は桁区切り)
    Private Shared Function fnc期待行() As String()
        Return mstrCSV明細.Select(Function(str) String.Join("|", str.TrimEnd(","c).Split(","c).Select(
            Function(s, i) If(i < 2 Or s.Contains("."), s, Format(CLng(s), "#,##0"))))).ToArray
    End Function

    <Fact>
    Public Sub F5はCSVと同じ数値をプレビューする()

        Dim strPage As String = Nothing
        subデータ作成()
        mact帳票 = Sub(frm)
                     Dim lstPage As IEnumerable = frm.GetType.GetField("mlstPage", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
                     strPage = String.Join("|", lstPage.Cast(Of IEnumerable).SelectMany(Function(p) p.Cast(Of Object)).Select(Function(u) u.GetType.GetField("strText").GetValue(u)))
                 End Sub
        Try
            subRun(Sub()
                       sub条件入力()
                       subKey(Keys.F5)
                   End Sub)
        Finally
            mact帳票 = Nothing
        End Try
        Assert.NotNull(strPage)
        For Each str As String In fnc期待行()
            Assert.Contains(str, strPage)
        Next

    End Sub

    <Fact>
    Public Sub F6は既定のプリンターへ印字して知らせる()

        Dim intJobs As Integer = fnc完了ジョブ数()
        Dim strShown As String = ""
        subデータ作成()
        subRun(Sub()
                   sub条件入力()
                   AddHandler mdlg.CntFP.Controls(0).TextChanged, Sub(s, e) strShown = strShown & s.Text & "|"
                   subKey(Keys.F6)
               End Sub)
        Assert.Contains("印字中です。しばらくお待ちください。|印字が終了しました。|", strShown)
        For intI As Integer = 1 To 40
            If fnc完了ジョブ数() > intJobs Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.Equal(intJobs + 1, fnc完了ジョブ数())

    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub F7は選んだファイルへPDFを書き取消では帳票を開かない(ByVal blnFile As Boolean)

        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "SK2512_F7_" & Guid.NewGuid.ToString("N") & ".PDF")
        Dim strShown As String = ""
        subデータ作成()
        mstrSave_File = IIf(blnFile, strFile, Nothing)
        subRun(Sub()
                   sub条件入力()
                   AddHandler mdlg.CntFP.Controls(0).TextChanged, Sub(s, e) strShown = strShown & s.Text & "|"
                   subKey(Keys.F7)
               End Sub)
        If blnFile Then
            Dim strText As String = fnc実行("pdftotext", "-layout """ & strFile & """ -")
            For Each str As String In fnc期待行()
                Assert.Matches(String.Join("\s+", str.Split("|"c).Where(Function(s) s <> "").Select(Function(s) Text.RegularExpressions.Regex.Escape(s))), strText)
            Next
        Else
            Assert.Contains("ファイルを書き出しませんでした。|", strShown)
            Assert.False(IO.File.Exists(strFile))
        End If

    End Sub

    Friend Shared Function fnc完了ジョブ数() As Integer
        Return fnc実行("lpstat", "-W completed -o").Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    Private Shared Function fnc実行(ByVal strCmd As String, ByVal strArg As String) As String

        Dim psi As New Diagnostics.ProcessStartInfo(strCmd, strArg)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using prc As Diagnostics.Process = Diagnostics.Process.Start(psi)
            Dim strOut As String = prc.StandardOutput.ReadToEnd()
            prc.WaitForExit()
            Return strOut
        End Using

    End Function

End Class
