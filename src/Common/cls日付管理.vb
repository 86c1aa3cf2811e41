Option Strict Off
Option Explicit On

Namespace Global.cls共通処理

    '======================================================================================
    '   日付管理：締日で区切った月の範囲を求める
    '======================================================================================
    Public Class cls日付管理

        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer              '0 または 28 以上は月末締め
        Public mintStartDate As Integer         'yyyyMMdd
        Public mintEndDate As Integer           'yyyyMMdd
        Public mintStart月日付 As Integer        '開始月の初日
        Public mintEnd月日付 As Integer          '終了月の末日

        ''' <summary>
        ''' These are set by Fnc日付範囲取得 and read by Fnc年月範囲取得, so the two must be called in that
        ''' order. Each holds the first day of a cut-off month.
        ''' </summary>
        Private mdtmStart年月 As Date
        Private mdtmEnd年月 As Date

        ''' <summary>開始日・終了日の属する締め月を求める</summary>
        Public Function Fnc日付範囲取得() As Boolean
            mdtmStart年月 = fnc締め月(fnc日付(mintStartDate))
            mdtmEnd年月 = fnc締め月(fnc日付(mintEndDate))
            Return True
        End Function

        ''' <summary>開始締め月の初日と終了締め月の末日を求める</summary>
        Public Function Fnc年月範囲取得() As Boolean
            ' With cut-off day 20 and a start of 20240125, the cut-off month is 2024-02-01. One
            ' month back is January, and its last day plus one gives 20240201.
            mintStart月日付 = CInt(Format(fnc月末(mdtmStart年月.AddMonths(-1)).AddDays(1), "yyyyMMdd"))
            mintEnd月日付 = CInt(Format(fnc月末(mdtmEnd年月), "yyyyMMdd"))
            Return True
        End Function

        Private Function fnc日付(ByVal intYYYYMMDD As Integer) As Date
            ' Integer division splits 20240315 into 2024, 3 and 15. An impossible date such as
            ' 20240230 makes the Date constructor throw.
            Return New Date(intYYYYMMDD \ 10000, (intYYYYMMDD \ 100) Mod 100, intYYYYMMDD Mod 100)
        End Function

        ' 締日を過ぎた日付は翌月分
        Private Function fnc締め月(ByVal dtm As Date) As Date
            Dim dtm月 As New Date(dtm.Year, dtm.Month, 1)
            ' With cut-off day 20, the 20th stays in its month and the 21st moves on. For example,
            ' December 25 moves to January 1 of the next year.
            If Not fnc月末締め() AndAlso dtm.Day > mint締日 Then dtm月 = dtm月.AddMonths(1)
            Return dtm月
        End Function

        ' 締め月の最終日（旬は暦月で区切るので、締日に関わらず月末）
        Private Function fnc月末(ByVal dtm月 As Date) As Date
            Return dtm月.AddMonths(1).AddDays(-1)
        End Function

        Private Function fnc月末締め() As Boolean
            Return mint締日 <= 0 Or mint締日 >= 28
        End Function

    End Class

End Namespace
