Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :起動ハーネス (テスト用の子プロセス)
'   機能説明  :SK2512 を Main から起動し、出たメッセージボックスの文を標準出力へ書いて閉じる。
'              プログラムが End で終わるとこのプロセスも終わる
'-------------------------------------------------------------------------------
Public Module 起動ハーネス

    Public Sub Main()

        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms
                                     If frm.GetType.Name = "MessageBoxForm" Then
                                         Console.WriteLine(frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm))
                                         frm.Close()
                                         Exit For
                                     ElseIf TypeOf frm Is Frmプリント範囲 Then
                                         Console.WriteLine(frm.Text)
                                         frm.Close()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        mFrmSK2512.Main()

    End Sub

End Module
