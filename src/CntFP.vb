Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :ファンクションキー表示コントロール
'   機能説明  :キー表示・メッセージ・プログレスバー
'   備考      :cntsubFP_Disp 1 キー 5 メッセージ 6 プログレスバー
'              mintShift 0 で F1-F12 (1-12)、12 で Shift+F1-F12 (13-24) を表示
'-------------------------------------------------------------------------------
Public Class CntFP
    Inherits UserControl

    ''' <summary>
    ''' Raised with a key number from 1 to 24, which is the clicked label's position plus mintShift;
    ''' with Shift held (mintShift 12), clicking the third label raises 15.
    ''' </summary>
    Public Event FP_Click(ByVal e As Integer)

    ''' <summary>
    ''' Indexed by key number 1 to 24, so element 0 is not read by cntsubFP_Disp; this class never
    ''' reads mcntFPintF_FUNC itself.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>
    ''' Element 0 is the progress bar maximum and element 1 its value; only cntsubFP_Disp(6) reads
    ''' them.
    ''' </summary>
    Public mcntFPintPbar(1) As Integer
    Public mintShift As Integer
    ''' <summary>
    ''' Only elements 1 to 12 are created in the constructor, and element 0 stays Nothing.
    ''' </summary>
    Public lblF(12) As Label

    Private mlblMsg As New Label
    Private mpbr As New ProgressBar

    Public Sub New()
        MyBase.New()

        Dim intI As Integer

        Me.Dock = DockStyle.Bottom
        Me.Height = 80
        mlblMsg.SetBounds(4, 4, 780, 20)
        mpbr.SetBounds(790, 4, 220, 18)
        Me.Controls.Add(mlblMsg)
        Me.Controls.Add(mpbr)
        For intI = 1 To 12
            lblF(intI) = New Label
            ' Labels sit 84 pixels apart with a 4-pixel gap: label 1 starts at x 4 and label 12 at
            ' x 928, ending at 1008.
            lblF(intI).SetBounds(4 + (intI - 1) * 84, 30, 80, 44)
            lblF(intI).BorderStyle = BorderStyle.FixedSingle
            lblF(intI).TextAlign = ContentAlignment.MiddleCenter
            ' The Tag holds the screen position 1 to 12, not the key number, because lblF_Click
            ' adds mintShift when it raises FP_Click.
            lblF(intI).Tag = intI
            AddHandler lblF(intI).Click, AddressOf lblF_Click
            Me.Controls.Add(lblF(intI))
        Next

    End Sub

    Private Sub lblF_Click(ByVal sender As Object, ByVal e As EventArgs)

        RaiseEvent FP_Click(CInt(CType(sender, Label).Tag) + mintShift)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :初期化
    '-------------------------------------------------------------------------------
    Public Sub mcntFP_Init()

        ' ReDim without Preserve resets every slot to False, Nothing or Color.Empty; cntsubFP_Disp
        ' then hides every key and uses system colours.
        ReDim mcntFPintF_FUNC(24)
        ReDim mcntFPstrL_NAME(24)
        ReDim mcntFPstrB_NAME(24)
        ReDim mcntFPcolBColor(24)
        ReDim mcntFPcolFColor(24)
        mcntFPstrMsg = ""
        ReDim mcntFPintPbar(1)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      :表示
    '   機能説明  :1 キー 5 メッセージ 6 プログレスバー (0 最大 1 値)
    '-------------------------------------------------------------------------------
    Public Sub cntsubFP_Disp(ByVal intType As Integer)

        Dim intI As Integer
        Dim intK As Integer

        Select Case intType
            Case 1
                For intI = 1 To 12
                    intK = intI + mintShift
                    ' Each caption shows the upper name over the lower name, and a key with a
                    ' blank lower name is hidden; Trim of Nothing gives an empty string, so unset
                    ' slots hide too.
                    lblF(intI).Text = mcntFPstrL_NAME(intK) & vbCrLf & mcntFPstrB_NAME(intK)
                    lblF(intI).Visible = Len(Trim(mcntFPstrB_NAME(intK))) > 0
                    ' Color.Empty, the value after mcntFP_Init, falls back to the system colours.
                    lblF(intI).BackColor = IIf(mcntFPcolBColor(intK).IsEmpty, SystemColors.Control, mcntFPcolBColor(intK))
                    lblF(intI).ForeColor = IIf(mcntFPcolFColor(intK).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(intK))
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                mlblMsg.Refresh()
            Case 6
                ' The maximum is kept at 1 or more and is set before the value is clamped to
                ' 0..Maximum, so a maximum of 0 becomes 1 and a value of 150 against a maximum of
                ' 100 shows 100.
                mpbr.Maximum = Math.Max(mcntFPintPbar(0), 1)
                mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
                mpbr.Refresh()
        End Select

    End Sub

End Class
