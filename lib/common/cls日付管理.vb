Namespace common

    '日付管理（週、締め月、半期、年度の範囲）
    Public Class cls日付管理

        Public mint週開始 As Integer           '週の開始曜日（1:日曜～7:土曜）
        Public mint期首 As Integer             '期首月
        Public mint締日 As Integer             '締日（0、28以上は月末）

        Public mintStartDate As Integer        'yyyyMMdd
        Public mintEndDate As Integer

        Public mintStart週日付 As Integer
        Public mintEnd週日付 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer
        Public mintStart２半日付 As Integer
        Public mintEnd２半日付 As Integer
        Public mintStart年日付 As Integer
        Public mintEnd年日付 As Integer

        '開始日を含む週（７日間）
        Public Function Fnc日付範囲取得() As Boolean
            Dim dtm As Date = fnc日付(mintStartDate)
            ' Steps back to the nearest day on or before the start whose Weekday is mint週開始; with
            ' a start value of 2, a Thursday (5) goes back (5 - 2 + 7) Mod 7 = 3 days.
            dtm = dtm.AddDays(-((Weekday(dtm) - mint週開始 + 7) Mod 7))
            mintStart週日付 = Format(dtm, "yyyyMMdd")
            mintEnd週日付 = Format(dtm.AddDays(6), "yyyyMMdd")
            Return True
        End Function

        '開始日を含む締め月、半期、年度
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtm As Date = fnc日付(mintStartDate)
            Dim dtm月 As Date = New Date(dtm.Year, dtm.Month, 1)      '締め月（締日で終わる月）
            ' A date after its month's closing day belongs to the next closing month; with 締日 20,
            ' the 25th moves forward.
            If dtm > fnc締日付(dtm月) Then
                dtm月 = dtm月.AddMonths(1)
            End If
            ' Closing month 2 with 期首 4 gives (2 - 4 + 12) Mod 12 = 10.
            Dim int経過 As Integer = (dtm月.Month - mint期首 + 12) Mod 12  '期首からの月数

            Call sub範囲(dtm月, dtm月, mintStart月日付, mintEnd月日付)
            ' With 10 months elapsed, 10 Mod 6 = 4, so the half runs from 4 months back to 1 month
            ' ahead.
            Call sub範囲(dtm月.AddMonths(-(int経過 Mod 6)), dtm月.AddMonths(5 - (int経過 Mod 6)), mintStart２半日付, mintEnd２半日付)
            Call sub範囲(dtm月.AddMonths(-int経過), dtm月.AddMonths(11 - int経過), mintStart年日付, mintEnd年日付)
            Return True
        End Function

        '締め月From～Toの日付範囲
        Private Sub sub範囲(ByVal dtmFrom月 As Date, ByVal dtmTo月 As Date, ByRef intFrom As Integer, ByRef intTo As Integer)
            ' Starts the day after the previous month's closing day, for example the 21st when 締日
            ' is 20.
            intFrom = Format(fnc締日付(dtmFrom月.AddMonths(-1)).AddDays(1), "yyyyMMdd")
            intTo = Format(fnc締日付(dtmTo月), "yyyyMMdd")
        End Sub

        '締め月の締日
        Private Function fnc締日付(ByVal dtm月 As Date) As Date
            ' Relies on dtm月 being the first of a month, so adding a month and subtracting a day
            ' gives its last day.
            If mint締日 = 0 Or mint締日 >= 28 Then
                Return dtm月.AddMonths(1).AddDays(-1)
            End If
            Return New Date(dtm月.Year, dtm月.Month, mint締日)
        End Function

        Private Function fnc日付(ByVal intDate As Integer) As Date
            ' An impossible yyyyMMdd value throws here.
            Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
        End Function

    End Class

End Namespace
