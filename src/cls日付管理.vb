Option Strict Off
Option Explicit On

'-------------------------------------------------------------------------------
'   機能      :日付管理クラス
'   機能説明  :締日による月度範囲の取得
'   備考      :日付は yyyyMMdd の数値。締日 0 または 31 は月末締め
'-------------------------------------------------------------------------------
Public Class cls日付管理

    Public mint週開始 As Integer
    Public mint期首 As Integer
    ''' <summary>
    ''' The closing day used by both range functions; it must be set before either is called.
    ''' </summary>
    Public mint締日 As Integer
    ''' <summary>
    ''' Input dates are integers such as 20240115. DateSerial splits them with \ 10000, (\ 100) Mod
    ''' 100 and Mod 100.
    ''' </summary>
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer

    '-------------------------------------------------------------------------------
    '   機能      :日付範囲取得
    '   返り値    :True
    '   機能説明  :mintStartDate を含む月度の開始日を mintStart月日付 へ
    '-------------------------------------------------------------------------------
    Public Function Fnc日付範囲取得() As Boolean

        ' Moves one period back from the period containing the date, then adds a day. With closing
        ' day 20 and 20240115: the period closes 20240120, one month back closes 20231220, so the
        ' start is 20231221.
        mintStart月日付 = CInt(Format(fnc締日付(DateSerial(mintStartDate \ 10000, (mintStartDate \ 100) Mod 100, mintStartDate Mod 100), -1).AddDays(1), "yyyyMMdd"))
        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :年月範囲取得
    '   返り値    :True
    '   機能説明  :mintEndDate を含む月度の終了日 (締日) を mintEnd月日付 へ
    '-------------------------------------------------------------------------------
    Public Function Fnc年月範囲取得() As Boolean

        ' With closing day 20 and 20240125: the 25th is after Jan 20, so the period closes
        ' 20240220.
        mintEnd月日付 = CInt(Format(fnc締日付(DateSerial(mintEndDate \ 10000, (mintEndDate \ 100) Mod 100, mintEndDate Mod 100), 0), "yyyyMMdd"))
        Return True

    End Function

    '-------------------------------------------------------------------------------
    '   機能      :締日付
    '   返り値    :dtmDate を含む月度の締日から intMonth か月ずらした締日
    '-------------------------------------------------------------------------------
    Private Function fnc締日付(ByVal dtmDate As Date, ByVal intMonth As Integer) As Date

        Dim dtm締 As Date = fnc月の締日(dtmDate.Year, dtmDate.Month)
        ' A date after this month's closing day belongs to the next month's period.
        If dtmDate > dtm締 Then dtm締 = fnc月の締日(dtmDate.AddMonths(1).Year, dtmDate.AddMonths(1).Month)
        ' The shifted closing day is recomputed for the target month rather than taken from
        ' AddMonths alone. With month-end closing, Feb 29 shifted back a month must give Jan 31,
        ' not Jan 29.
        Return fnc月の締日(dtm締.AddMonths(intMonth).Year, dtm締.AddMonths(intMonth).Month)

    End Function

    Private Function fnc月の締日(ByVal intYear As Integer, ByVal intMonth As Integer) As Date

        Dim int末日 As Integer = Date.DaysInMonth(intYear, intMonth)
        ' Zero, negative, or any day at or past the month's length closes at month end. For
        ' example, closing day 30 gives Feb 28 or 29 in February.
        If mint締日 <= 0 Or mint締日 >= int末日 Then Return New Date(intYear, intMonth, int末日)
        Return New Date(intYear, intMonth, mint締日)

    End Function

End Class
