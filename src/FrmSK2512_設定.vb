Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

'-------------------------------------------------------------------------------
'   機能      :SK2512 設定
'   機能説明  :即印字のプリンター設定
'   備考      :選んだプリンターは画面定義Xml の Xmlプリンター に保存する
'-------------------------------------------------------------------------------
Public Class FrmSK2512_設定
    Inherits Form

    ''' <summary>
    ''' The list, OK and Cancel controls are laid out and added in the Load handler rather than in a
    ''' designer.
    ''' </summary>
    Dim mlstプリンター As New ListBox
    Dim WithEvents mbtnOK As New Button
    Dim mbtnCancel As New Button

    '-------------------------------------------------------------------------------
    '   機能      :ロード
    '   返り値    :なし
    '   機能説明  :インストール済みプリンターを一覧にし、現在のプリンターを選ぶ
    '-------------------------------------------------------------------------------
    Private Sub FrmSK2512_設定_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim lbl As New Label

        Me.Text = gstrPGMID & " 設定"
        Me.ClientSize = New Size(360, 260)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        lbl.SetBounds(12, 10, 336, 20)
        lbl.Text = "即印字のプリンター"
        mlstプリンター.SetBounds(12, 32, 336, 180)
        ' The list is rebuilt from the printers installed on this machine each time the form
        ' loads.
        For Each strName As String In PrinterSettings.InstalledPrinters
            mlstプリンター.Items.Add(strName)
        Next
        ' This preselects the current printer, but only when its name matches an installed printer
        ' exactly.
        mlstプリンター.SelectedItem = gstrPrinterNm
        mbtnOK.SetBounds(176, 222, 80, 28)
        mbtnOK.Text = "OK"
        mbtnCancel.SetBounds(268, 222, 80, 28)
        mbtnCancel.Text = "キャンセル"
        ' Cancel closes the dialog through its DialogResult, while OK closes only because
        ' mbtnOK_Click sets the form's DialogResult.
        mbtnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = mbtnOK
        Me.CancelButton = mbtnCancel
        Me.Controls.AddRange({lbl, mlstプリンター, mbtnOK, mbtnCancel})

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :OK
    '   返り値    :なし
    '   機能説明  :選んだプリンターを gstrPrinterNm・ヘッダー・画面定義Xml へ設定する
    '   備考      :画面定義Xml はホストと同じく XmlSerializer と Shift_JIS で読み書きする
    '-------------------------------------------------------------------------------
    Private Sub mbtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnOK.Click

        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmSK2512.XmlData))
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ' The definition file path is the application path plus the file name held by the print
        ' range form, so that form must be set up first.
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim objXml As mFrmSK2512.XmlData

        ' With nothing selected, OK closes the dialog and leaves the variable, header and file
        ' unchanged.
        If mlstプリンター.SelectedIndex >= 0 Then
            gstrPrinterNm = CStr(mlstプリンター.SelectedItem)
            ' The header's printer slot is refreshed straight away, so the new name shows before
            ' the file is written.
            gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
            gFrmプリント範囲.CntHP.mcntHP_Disp()

            ' The reader is disposed before the writer opens the same file; the whole XmlData is
            ' read, only Xmlプリンター changes, and the file is then overwritten in full.
            Using sr As New System.IO.StreamReader(strFile, Shift_JIS)
                objXml = CType(serializer.Deserialize(sr), mFrmSK2512.XmlData)
            End Using
            objXml.Xmlプリンター = gstrPrinterNm
            ' Passing False for append truncates the file, so the serialized document replaces the
            ' old content.
            Using sw As New System.IO.StreamWriter(strFile, False, Shift_JIS)
                serializer.Serialize(sw, objXml)
            End Using
        End If
        ' OK always ends with DialogResult.OK, whether or not a printer was chosen.
        Me.DialogResult = DialogResult.OK

    End Sub

End Class
