Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :ヘッダー表示コントロール
'   機能説明  :タイトル・プログラム名・版・店舗・端末・担当者・プリンター
'   備考      :mcntHP_NAME 0 タイトル 1 名称 2 版 3-8 店舗・端末・担当者 11 プリンター
'-------------------------------------------------------------------------------
Public Class CntHP
    Inherits UserControl

    ''' <summary>
    ''' Slot n is shown by label n, but only when mcntHP_Disp runs; other forms write slot 11, the
    ''' printer, and slot 8, the staff code.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private mlblHP(11) As Label

    Public Sub New()
        MyBase.New()

        '表示位置 X, Y, 幅 (スロット順)
        Dim intPos(,) As Integer = {{10, 6, 520}, {10, 40, 100}, {110, 40, 100}, {560, 6, 70}, {630, 6, 70}, {560, 24, 70}, _
                                    {630, 24, 70}, {560, 42, 70}, {630, 42, 70}, {720, 6, 260}, {720, 24, 260}, {720, 42, 260}}
        Dim intI As Integer

        Me.Dock = DockStyle.Top
        Me.Height = 62
        Me.BackColor = Color.Navy
        For intI = 0 To 11
            mlblHP(intI) = New Label
            ' Each intPos row gives X, Y and width for its slot, so slot 9 goes at (720, 6) with
            ' width 260; slot 0 is 32 pixels high for its 16-point bold font, and the others are
            ' 18.
            mlblHP(intI).SetBounds(intPos(intI, 0), intPos(intI, 1), intPos(intI, 2), IIf(intI = 0, 32, 18))
            mlblHP(intI).ForeColor = Color.White
            Me.Controls.Add(mlblHP(intI))
        Next
        mlblHP(0).Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :初期化
    '-------------------------------------------------------------------------------
    Public Sub mcntHP_Init()

        ' ReDim clears every slot to Nothing, and the labels go blank on the next mcntHP_Disp.
        ReDim mcntHP_NAME(11)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :表示
    '-------------------------------------------------------------------------------
    Public Sub mcntHP_Disp()

        Dim intI As Integer
        For intI = 0 To 11
            ' Copies all twelve slots, so any edits to mcntHP_NAME made before this call appear
            ' together.
            mlblHP(intI).Text = mcntHP_NAME(intI)
        Next

    End Sub

End Class
