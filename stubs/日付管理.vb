' Stand-in for the maker's date manager (gobj日付管理): the day, week, month, quarter and year
' ranges of a base date, all as yyyyMMdd integers.
Namespace 日付管理

    Public Class cls日付管理
        ''' <summary>First day of the week, 0 Sunday to 6 Saturday.</summary>
        Public mint週開始 As Integer
        ''' <summary>First month of the fiscal year (1-12).</summary>
        Public mint期首 As Integer
        ''' <summary>Closing day of the month; 0 (or 31 and more) is the month end.</summary>
        Public mint締日 As Integer
        Public mintStartDate As Integer
        Public mintEndDate As Integer
        Public mintStart週日付 As Integer
        Public mintEnd週日付 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer
        Public mintStart４半日付 As Integer
        Public mintEnd４半日付 As Integer
        Public mintStart年日付 As Integer
        Public mintEnd年日付 As Integer

        Private Shared Function fncDate(ByVal intDate As Integer) As Date
            Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
        End Function

        Private Shared Function fncInt(ByVal dtm As Date) As Integer
            Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
        End Function

        ''' <summary>The week of mintStartDate, from the week-start day.</summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim dtm As Date = fncDate(mintStartDate)
            Dim dtmStart As Date = dtm.AddDays(-((CInt(dtm.DayOfWeek) - mint週開始 + 7) Mod 7))
            mintStart週日付 = fncInt(dtmStart)
            mintEnd週日付 = fncInt(dtmStart.AddDays(6))
            Return True
        End Function

        ''' <summary>The month (by the closing day) of mintStartDate, and the fiscal quarter and year that hold that month.</summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtm As Date = fncDate(mintStartDate)
            ' The month a date is booked in: with closing day 20, the 21st onwards belongs to the next month.
            Dim dtmMonth As New Date(dtm.Year, dtm.Month, 1)
            If mint締日 > 0 AndAlso mint締日 < 31 AndAlso dtm.Day > mint締日 Then dtmMonth = dtmMonth.AddMonths(1)
            mintStart月日付 = fncInt(fnc月初(dtmMonth))
            mintEnd月日付 = fncInt(fnc月初(dtmMonth.AddMonths(1)).AddDays(-1))

            Dim intKisyu As Integer = If(mint期首 >= 1 AndAlso mint期首 <= 12, mint期首, 1)
            Dim intMonths As Integer = (dtmMonth.Month - intKisyu + 12) Mod 12
            Dim dtmYear As Date = dtmMonth.AddMonths(-intMonths)
            Dim dtmQuarter As Date = dtmYear.AddMonths((intMonths \ 3) * 3)
            mintStart４半日付 = fncInt(fnc月初(dtmQuarter))
            mintEnd４半日付 = fncInt(fnc月初(dtmQuarter.AddMonths(3)).AddDays(-1))
            mintStart年日付 = fncInt(fnc月初(dtmYear))
            mintEnd年日付 = fncInt(fnc月初(dtmYear.AddMonths(12)).AddDays(-1))
            Return True
        End Function

        ''' <summary>The first day of the booking month dtmMonth: the day after the previous month's closing day.</summary>
        Private Function fnc月初(ByVal dtmMonth As Date) As Date
            If mint締日 > 0 AndAlso mint締日 < 31 Then
                Dim dtmPrev As Date = dtmMonth.AddMonths(-1)
                Return New Date(dtmPrev.Year, dtmPrev.Month, Math.Min(mint締日, Date.DaysInMonth(dtmPrev.Year, dtmPrev.Month))).AddDays(1)
            End If
            Return dtmMonth
        End Function
    End Class

End Namespace
