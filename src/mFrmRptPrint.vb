Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports PdfSharpCore.Drawing
Imports PdfSharpCore.Pdf

'-------------------------------------------------------------------------------
'   機能      :ルーティング別売上構成表 帳票
'   機能説明  :gintPrintType 1 プレビュー 2 印字 3 PDF
'   備考      :ページのレイアウトを一度作り、Graphics と XGraphics へ同じ内容を描く
'              座標・サイズの単位はポイント (A4 横 842 x 595)
'-------------------------------------------------------------------------------
Public Class mFrmRptPrint
    Inherits Form

#Region "変数定義"
    '-------------------------------------------------------------------------------
    '   機能      :レイアウト項目 (intType 0 線 1 左寄せ 2 右寄せ 3 中央)
    '   備考      :線は (sngX,sngY)-(sngW,sngH)、文字は矩形の縦中央
    '-------------------------------------------------------------------------------
    Private Structure 印字Data
        ''' <summary>
        ''' 0 draws a line. Values 1, 2 and 3 index the three-entry alignment arrays as intType - 1,
        ''' so any other value is out of range there.
        ''' </summary>
        Dim intType As Integer
        Dim sngX As Single
        Dim sngY As Single
        ''' <summary>
        ''' For lines, sngW and sngH hold the end point's X and Y, not a size. For text, they are
        ''' the box width and height.
        ''' </summary>
        Dim sngW As Single
        Dim sngH As Single
        ''' <summary>
        ''' Font size in the same point units as the coordinates, because both drawing paths build
        ''' the font in world or PDF units.
        ''' </summary>
        Dim sngSize As Single
        Dim strText As String
    End Structure

    Const mstrFont As String = "IPAGothic"      'fonts-ipafont (PDF は PdfSharpCore の既定 FontResolver が探す)
    Const msngL As Single = 24              '左端
    Const msngR As Single = 812             '右端
    Const msng名称X As Single = 50          '名称列
    ''' <summary>
    ''' Seven routes with two columns each make fourteen amount columns: 140 + 48 * 14 = 812, which
    ''' is msngR, so the table ends at the right edge.
    ''' </summary>
    Const msng金額X As Single = 140         '金額列の開始
    Const msng金額W As Single = 48          '金額列の幅
    Const msng行高 As Single = 15
    ''' <summary>
    ''' Two header rows of msng行高 sit above this, so the column headers start at 114 - 30 = 84.
    ''' </summary>
    Const msng明細Y As Single = 114         '明細の開始
    ''' <summary>
    ''' Thirty detail rows end at 114 + 15 * 30 = 564, inside the 595-point page height.
    ''' </summary>
    Const mint行数 As Integer = 30          '1ページの行数

    ''' <summary>
    ''' Built once in Load before any output. Each inner list is one page, and the preview, the
    ''' printer and the PDF all draw from these lists.
    ''' </summary>
    Dim mlstPage As New List(Of List(Of 印字Data))
    Dim WithEvents mobjDoc As New PrintDocument
    ''' <summary>
    ''' Index of the next page to draw. BeginPrint resets it, so each print run or preview render
    ''' starts at page 0.
    ''' </summary>
    Dim mintPrintPage As Integer
    Dim mppc As New PrintPreviewControl
    Dim mlblPage As New Label
#End Region

    '-------------------------------------------------------------------------------
    '   機能      :ロード
    '   返り値    :なし
    '   機能説明  :ページを作り、gintPrintType に従って表示・印字・PDF 出力する
    '   備考      :印字・PDF は出力後すぐ閉じる
    '-------------------------------------------------------------------------------
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The pages must exist before any of the three output paths reads mlstPage.
        Call subページ作成()
        'A4 横は横長の用紙で指定する (Mono のプレビュー・CUPS 印字は Landscape を正しく扱わない)
        mobjDoc.DefaultPageSettings.PaperSize = New PaperSize("A4", 1169, 827)

        ' Preview leaves the form open; its close button sets DialogResult to Cancel.
        If gintPrintType = 1 Then
            Call subプレビュー画面()
            Exit Sub
        End If

        Try
            If gintPrintType = 2 Then
                ' An empty printer name keeps the default printer.
                If Len(gstrPrinterNm) > 0 Then mobjDoc.PrinterSettings.PrinterName = gstrPrinterNm
                ' StandardPrintController prints without the status dialog that PrintDocument
                ' shows by default.
                mobjDoc.PrintController = New StandardPrintController
                mobjDoc.Print()
            Else
                Call subPDF出力()
            End If
        Catch ex As Exception
            ' Errors from printing or from saving the PDF are shown, and the form still closes
            ' with OK.
            MsgBox(ex.Message)
        End Try
        'キーから開いたとき Mono は Close では閉じないため DialogResult で閉じる
        Me.DialogResult = DialogResult.OK

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :ページ作成
    '   返り値    :なし
    '   機能説明  :gdtbMain の明細行・ＴＴＬ行・構成比行を mint行数 ずつページに分ける
    '   備考      :構成比は CSV と同じ (列計 / 7ルート総計 * 100、どちらか 0 なら 0)
    '-------------------------------------------------------------------------------
    Private Sub subページ作成()

        ' Each entry holds 16 strings: 0 is the department, 1 is the name, and route i puts its
        ' URKEI at 2 + 2i and its SORI at 3 + 2i.
        Dim lstLine As New List(Of String())
        Dim strLine() As String
        Dim strKousei(15) As String
        ' Per-route totals for the TTL row. decUkeiT and decSoriT add up all seven routes and
        ' serve as the divisors for the ratio row.
        Dim decUkeiS(6) As Decimal
        Dim decSoriS(6) As Decimal
        Dim decUkeiT As Decimal
        Dim decSoriT As Decimal
        Dim row As DataRow
        Dim intI As Integer
        Dim intPage As Integer
        Dim intPageMax As Integer
        Dim intStart As Integer

        For Each row In gdtbMain.Rows
            ' A fresh array is needed for each row because the list keeps the array reference.
            ReDim strLine(15)
            strLine(0) = CStr(row.Item("BUMON"))
            strLine(1) = CStr(row.Item("NAME"))
            For intI = 0 To 6
                ' CDec throws on a DBNull value, so one null amount column stops the page build.
                decUkeiS(intI) += CDec(row.Item("URKEI" & intI))
                decSoriS(intI) += CDec(row.Item("SORI" & intI))
                decUkeiT += CDec(row.Item("URKEI" & intI))
                decSoriT += CDec(row.Item("SORI" & intI))
                ' Formats with thousands separators and no decimals; for example, 1234567 becomes
                ' "1,234,567".
                strLine(intI * 2 + 2) = Format(CDec(row.Item("URKEI" & intI)), "#,##0")
                strLine(intI * 2 + 3) = Format(CDec(row.Item("SORI" & intI)), "#,##0")
            Next
            lstLine.Add(strLine)
        Next

        'ＴＴＬ行・構成比行
        ReDim strLine(15)
        ' strLine(0) stays Nothing, and sub項目追加 turns it into empty text.
        strLine(1) = "ＴＴＬ"
        strKousei(1) = "構成比"
        For intI = 0 To 6
            strLine(intI * 2 + 2) = Format(decUkeiS(intI), "#,##0")
            strLine(intI * 2 + 3) = Format(decSoriS(intI), "#,##0")
            ' If evaluates only the chosen branch, so a zero total never divides. For example, a
            ' route total of 250 against an all-route total of 1000 gives "25.00".
            strKousei(intI * 2 + 2) = Format(If(decUkeiS(intI) = 0 Or decUkeiT = 0, 0D, decUkeiS(intI) / decUkeiT * 100), "0.00")
            strKousei(intI * 2 + 3) = Format(If(decSoriS(intI) = 0 Or decSoriT = 0, 0D, decSoriS(intI) / decSoriT * 100), "0.00")
        Next
        ' The TTL and ratio rows are always the last two entries, at Count - 2 and Count - 1.
        lstLine.Add(strLine)
        lstLine.Add(strKousei)

        ' Rounds up; for example, 61 lines give (61 + 29) \ 30 = 3 pages. There is at least one
        ' page, because the two summary rows exist even with no data.
        intPageMax = (lstLine.Count + mint行数 - 1) \ mint行数
        For intPage = 1 To intPageMax
            ' The last page takes only the remaining lines, so the Math.Min keeps GetRange inside
            ' the list.
            intStart = (intPage - 1) * mint行数
            ' The last argument is the TTL row's index relative to this page. With 61 lines, TTL
            ' is at 59: page 1 gets 59, page 2 gets 29, and page 3 gets -1. Only page 2 draws the
            ' rule.
            mlstPage.Add(fncページレイアウト(intPage, intPageMax, _
                lstLine.GetRange(intStart, Math.Min(mint行数, lstLine.Count - intStart)), lstLine.Count - 2 - intStart))
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :1ページのレイアウト作成
    '   返り値    :レイアウト項目のリスト
    '   機能説明  :見出し・期間・作成日・頁・列見出し・明細行・罫線
    '   備考      :intTTL はこのページでのＴＴＬ行の位置 (その上に罫線を引く)
    '-------------------------------------------------------------------------------
    Private Function fncページレイアウト(ByVal intPage As Integer, ByVal intPageMax As Integer, _
                                   ByVal lstLine As List(Of String()), ByVal intTTL As Integer) As List(Of 印字Data)

        Dim lst As New List(Of 印字Data)
        Dim strRoute() As String
        Dim strSub() As String
        Dim intI As Integer
        Dim intJ As Integer
        Dim sngY As Single
        Dim sngX As Single
        Dim sngEnd As Single

        ' Header set 1 supplies the seven route names. Set 2 supplies the first column's caption
        ' in Nm1 and fourteen sub captions in Nm3 to Nm16, two per route.
        With gudt帳票ヘッダー項目Data(1)
            strRoute = {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, .mstrHeaderNm6, .mstrHeaderNm7}
        End With
        With gudt帳票ヘッダー項目Data(2)
            strSub = {.mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, .mstrHeaderNm6, .mstrHeaderNm7, .mstrHeaderNm8, .mstrHeaderNm9, _
                      .mstrHeaderNm10, .mstrHeaderNm11, .mstrHeaderNm12, .mstrHeaderNm13, .mstrHeaderNm14, .mstrHeaderNm15, .mstrHeaderNm16}
        End With

        '見出し
        Call sub項目追加(lst, 3, 0, 18, 842, 24, 16, gHeaderTitle)
        ' The period texts are read from the print-range form's text boxes, so that form must
        ' still exist when pages are built.
        Call sub項目追加(lst, 1, msngL, 48, 400, 14, 9, "仕入期間：" & gFrmプリント範囲.txt年月日From.Text & " ～ " & gFrmプリント範囲.txt年月日To.Text)
        Call sub項目追加(lst, 1, msngL, 62, 400, 14, 9, "売上期間：" & gFrmプリント範囲.txt年月日２From.Text & " ～ " & gFrmプリント範囲.txt年月日２To.Text)
        Call sub項目追加(lst, 2, msngR - 200, 20, 200, 14, 9, gstrPGMID)
        Call sub項目追加(lst, 2, msngR - 200, 48, 200, 14, 9, "作成日：" & Format(Now, "yyyy/MM/dd"))
        ' The page total is known here because subページ作成 computes intPageMax before building any
        ' page.
        Call sub項目追加(lst, 2, msngR - 200, 62, 200, 14, 9, "頁：" & intPage & " / " & intPageMax)

        '列見出し
        sngY = msng明細Y - msng行高 * 2
        ' The first column's caption spans both header rows: 30 points tall from Y 84.
        Call sub項目追加(lst, 1, msngL + 2, sngY, msng金額X - msngL, msng行高 * 2, 8, gudt帳票ヘッダー項目Data(2).mstrHeaderNm1)
        For intI = 0 To 6
            ' Each route spans two amount columns; for example, route 3 starts at 140 + 96 * 3 =
            ' 428.
            sngX = msng金額X + msng金額W * 2 * intI
            Call sub項目追加(lst, 3, sngX, sngY, msng金額W * 2, msng行高, 8, strRoute(intI))
            ' The sub captions sit on the second header row at Y 99, one under each half of the
            ' route.
            Call sub項目追加(lst, 3, sngX, sngY + msng行高, msng金額W, msng行高, 8, strSub(intI * 2))
            Call sub項目追加(lst, 3, sngX + msng金額W, sngY + msng行高, msng金額W, msng行高, 8, strSub(intI * 2 + 1))
        Next

        '明細
        For intI = 0 To lstLine.Count - 1
            ' Row i of the page is placed at 114 + 15i, so the 30th row (i = 29) spans 549 to 564.
            sngY = msng明細Y + msng行高 * intI
            ' The department is right-aligned in a 22-point box ending 4 points before the name
            ' column.
            Call sub項目追加(lst, 2, msngL, sngY, msng名称X - msngL - 4, msng行高, 7.5, lstLine(intI)(0))
            Call sub項目追加(lst, 1, msng名称X, sngY, msng金額X - msng名称X, msng行高, 7.5, lstLine(intI)(1))
            For intJ = 0 To 13
                ' Each amount box is 3 points narrower than its column, leaving a gap to the right
                ' of right-aligned figures.
                Call sub項目追加(lst, 2, msng金額X + msng金額W * intJ, sngY, msng金額W - 3, msng行高, 7.5, lstLine(intI)(intJ + 2))
            Next
        Next

        '罫線
        sngEnd = msng明細Y + msng行高 * lstLine.Count
        sngY = msng明細Y - msng行高 * 2
        ' The top rule runs across the full width at Y 84, with sngW and sngH giving the end
        ' point.
        Call sub項目追加(lst, 0, msngL, sngY, msngR, sngY, 0, "")
        ' This rule separates route names from sub captions and covers only the amount area.
        Call sub項目追加(lst, 0, msng金額X, sngY + msng行高, msngR, sngY + msng行高, 0, "")
        Call sub項目追加(lst, 0, msngL, msng明細Y, msngR, msng明細Y, 0, "")
        Call sub項目追加(lst, 0, msngL, sngEnd, msngR, sngEnd, 0, "")
        ' Drawn only when the TTL row falls on this page. A negative index or one past the page's
        ' last row means it is on another page.
        If intTTL >= 0 And intTTL < lstLine.Count Then
            Call sub項目追加(lst, 0, msngL, msng明細Y + msng行高 * intTTL, msngR, msng明細Y + msng行高 * intTTL, 0, "")
        End If
        ' The left edge. The department and name columns have no inner vertical lines.
        Call sub項目追加(lst, 0, msngL, sngY, msngL, sngEnd, 0, "")
        ' Eight vertical lines bound the seven routes, the last at 140 + 96 * 7 = 812.
        For intI = 0 To 7
            sngX = msng金額X + msng金額W * 2 * intI
            Call sub項目追加(lst, 0, sngX, sngY, sngX, sngEnd, 0, "")
        Next

        Return lst

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :レイアウト項目追加
    '   返り値    :なし
    '-------------------------------------------------------------------------------
    Private Sub sub項目追加(ByVal lst As List(Of 印字Data), ByVal intType As Integer, ByVal sngX As Single, ByVal sngY As Single, _
                        ByVal sngW As Single, ByVal sngH As Single, ByVal sngSize As Single, ByVal strText As String)

        ' "" & strText turns Nothing into an empty string before Trim, so unset cells become empty
        ' text.
        lst.Add(New 印字Data With {.intType = intType, .sngX = sngX, .sngY = sngY, .sngW = sngW, .sngH = sngH, _
                                    .sngSize = sngSize, .strText = Trim("" & strText)})

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :印字 (プレビュー・プリンター)
    '   返り値    :なし
    '   機能説明  :1ページずつ Graphics へ描く
    '-------------------------------------------------------------------------------
    Private Sub mobjDoc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles mobjDoc.BeginPrint
        mintPrintPage = 0
    End Sub

    Private Sub mobjDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles mobjDoc.PrintPage

        Dim g As Graphics = e.Graphics
        ' NoWrap keeps each cell on one line, even when its text is wider than its box.
        Dim sf As New StringFormat(StringFormatFlags.NoWrap)

        'Mono は プレビュー (Bitmap) と印字 (PostScript) で文字の座標変換が違うため分ける
        If gintPrintType = 1 Then
            g.ScaleTransform(100 / 72, 100 / 72)    'ポイント → 1/100 インチ
        Else
            g.PageUnit = GraphicsUnit.Point
        End If
        sf.LineAlignment = StringAlignment.Center
        ' Draws the page that mintPrintPage points to, from the same items the PDF output uses.
        For Each udt As 印字Data In mlstPage(mintPrintPage)
            If udt.intType = 0 Then
                g.DrawLine(Pens.Black, udt.sngX, udt.sngY, udt.sngW, udt.sngH)
            Else
                ' intType 1, 2 and 3 select Near, Far and Center.
                sf.Alignment = {StringAlignment.Near, StringAlignment.Far, StringAlignment.Center}(udt.intType - 1)
                ' GraphicsUnit.World makes the font size follow the page transform, so sngSize is
                ' in the same points as the coordinates.
                Using fnt As New Font(mstrFont, udt.sngSize, FontStyle.Regular, GraphicsUnit.World)
                    g.DrawString(udt.strText, fnt, Brushes.Black, New RectangleF(udt.sngX, udt.sngY, udt.sngW, udt.sngH), sf)
                End Using
            End If
        Next
        mintPrintPage += 1
        ' Requests another PrintPage call until every built page has been drawn.
        e.HasMorePages = mintPrintPage < mlstPage.Count

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :PDF 出力
    '   返り値    :なし
    '   機能説明  :全ページを XGraphics へ描き mstrCSV_Write_File_Name へ保存する
    '   備考      :日本語を埋め込むため Unicode エンコード
    '-------------------------------------------------------------------------------
    Private Sub subPDF出力()

        Dim objPdf As New PdfDocument
        Dim objPage As PdfPage
        ' One format object is reused across items; only Alignment changes per item.
        Dim xsf As New XStringFormat

        xsf.LineAlignment = XLineAlignment.Center
        For Each lst As List(Of 印字Data) In mlstPage
            objPage = objPdf.AddPage()
            ' 842 by 595 points is A4 landscape. XGraphics on a PDF page measures in points from
            ' the top left, so the layout needs no transform.
            objPage.Width = XUnit.FromPoint(842)
            objPage.Height = XUnit.FromPoint(595)
            Using xg As XGraphics = XGraphics.FromPdfPage(objPage)
                For Each udt As 印字Data In lst
                    If udt.intType = 0 Then
                        xg.DrawLine(XPens.Black, udt.sngX, udt.sngY, udt.sngW, udt.sngH)
                    Else
                        xsf.Alignment = {XStringAlignment.Near, XStringAlignment.Far, XStringAlignment.Center}(udt.intType - 1)
                        xg.DrawString(udt.strText, New XFont(mstrFont, udt.sngSize, XFontStyle.Regular, New XPdfFontOptions(PdfFontEncoding.Unicode)), _
                                      XBrushes.Black, New XRect(udt.sngX, udt.sngY, udt.sngW, udt.sngH), xsf)
                    End If
                Next
            End Using
        Next
        ' Errors here reach the Try in Load and are shown in a message box.
        objPdf.Save(gobjCommDB.mstrCSV_Write_File_Name)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :プレビュー画面
    '   返り値    :なし
    '   機能説明  :PrintPreviewControl と 前頁・次頁・閉じる ボタン
    '-------------------------------------------------------------------------------
    Private Sub subプレビュー画面()

        Dim pnl As New Panel
        Dim btn前 As New Button
        Dim btn次 As New Button
        Dim btn閉 As New Button

        Me.Text = gstrPGMID & " " & gHeaderTitle
        Me.Bounds = Screen.PrimaryScreen.WorkingArea
        pnl.Dock = DockStyle.Top
        pnl.Height = 36
        btn前.SetBounds(8, 6, 80, 24)
        btn前.Text = "前頁"
        btn次.SetBounds(96, 6, 80, 24)
        btn次.Text = "次頁"
        mlblPage.SetBounds(190, 10, 100, 20)
        btn閉.SetBounds(300, 6, 80, 24)
        btn閉.Text = "閉じる"
        AddHandler btn前.Click, Sub() subページ移動(-1)
        AddHandler btn次.Click, Sub() subページ移動(1)
        ' Setting DialogResult closes the modal form.
        AddHandler btn閉.Click, Sub() Me.DialogResult = DialogResult.Cancel
        pnl.Controls.AddRange({btn前, btn次, mlblPage, btn閉})
        mppc.Dock = DockStyle.Fill
        mppc.Document = mobjDoc
        ' The panel is added after mppc, so docking places it first along the top, and the preview
        ' fills the rest.
        Me.Controls.Add(mppc)
        Me.Controls.Add(pnl)
        ' A step of 0 only shows the page label, such as "1 / 3".
        Call subページ移動(0)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :プレビューのページ移動
    '   返り値    :なし
    '-------------------------------------------------------------------------------
    Private Sub subページ移動(ByVal intStep As Integer)

        ' Clamps to the range 0 to pages - 1. For example, with 3 pages, pressing next on the last
        ' page stays at index 2.
        mppc.StartPage = Math.Max(0, Math.Min(mlstPage.Count - 1, mppc.StartPage + intStep))
        mlblPage.Text = (mppc.StartPage + 1) & " / " & mlstPage.Count

    End Sub

End Class
