''' <summary>
''' Week, closing-day month and fiscal-year ranges of a date. Dates are yyyyMMdd integers.
''' mint週開始 is the first day of a week (0 Sunday … 6 Saturday), mint締日 the monthly closing day
''' (0 or 31 and above: the month's end), mint期首 the first month of the fiscal year.
''' </summary>
Public Class cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintEnd年日付 As Integer

    ''' <summary>The first day of the week that holds mintStartDate and the last of the one that holds mintEndDate.</summary>
    Public Sub Fnc日付範囲取得()
        Dim dteS As Date = fncDate(mintStartDate)
        Dim dteE As Date = fncDate(mintEndDate)
        dteS = dteS.AddDays(-((dteS.DayOfWeek - mint週開始 + 7) Mod 7))
        dteE = dteE.AddDays(6 - (dteE.DayOfWeek - mint週開始 + 7) Mod 7)
        mintStart週日付 = fncInt(dteS)
        mintEnd週日付 = fncInt(dteE)
    End Sub

    ''' <summary>
    ''' The closing-day month that holds mintStartDate (its start) and mintEndDate (its end), and the
    ''' last day of the fiscal year that holds mintEndDate. Closing day 20: 2026/12/15 gives
    ''' 2026/11/21 to 2026/12/20; a month takes its number from the month it closes in, so with
    ''' first month 4 the year ends on the closing day of March.
    ''' </summary>
    Public Sub Fnc年月範囲取得()
        Dim dteE As Date = fnc月締め(fncDate(mintEndDate))
        mintStart月日付 = fncInt(fnc締日(fnc月締め(fncDate(mintStartDate)).AddMonths(-1)).AddDays(1))
        mintEnd月日付 = fncInt(dteE)
        ' Months from the closing month to the last month of the fiscal year (the one before 期首).
        Dim intLast As Integer = (mint期首 + 10) Mod 12 + 1
        mintEnd年日付 = fncInt(fnc締日(dteE.AddMonths((intLast - dteE.Month + 12) Mod 12)))
    End Sub

    ''' <summary>The closing date of the closing-day month that holds dte.</summary>
    Private Function fnc月締め(ByVal dte As Date) As Date
        If dte > fnc締日(dte) Then Return fnc締日(dte.AddMonths(1))
        Return fnc締日(dte)
    End Function

    ''' <summary>The closing date in dte's calendar month; a closing day past the month's last day falls on that last day.</summary>
    Private Function fnc締日(ByVal dte As Date) As Date
        Dim intDay As Integer = If(mint締日 <= 0, 31, mint締日)
        Return New Date(dte.Year, dte.Month, Math.Min(intDay, Date.DaysInMonth(dte.Year, dte.Month)))
    End Function

    Private Function fncDate(ByVal intDate As Integer) As Date
        Return New Date(intDate \ 10000, intDate \ 100 Mod 100, intDate Mod 100)
    End Function

    Private Function fncInt(ByVal dte As Date) As Integer
        Return dte.Year * 10000 + dte.Month * 100 + dte.Day
    End Function
End Class
