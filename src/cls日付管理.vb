''' <summary>
''' 日付管理：週・締日による月・年度の範囲。日付はすべて yyyyMMdd の整数。
''' </summary>
Public Class cls日付管理

#Region "変数定義域"
    '週の開始曜日（Weekday：1=日曜～7=土曜）、締日（0・31=月末）、期首月
    Public mint週開始 As Integer
    Public mint締日 As Integer
    Public mint期首 As Integer

    ''' <summary>
    ''' Inputs in yyyyMMdd form. All results are derived from these two values.
    ''' </summary>
    Public mintStartDate As Integer
    Public mintEndDate As Integer

    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintStart年日付 As Integer
    Public mintEnd年日付 As Integer
#End Region

    ''' <summary>
    ''' mintStartDate を含む週の初日と、mintEndDate を含む週の末日。
    ''' </summary>
    Public Function Fnc日付範囲取得() As Boolean
        Dim dteStart As Date = fnc日付(mintStartDate)
        Dim dteEnd As Date = fnc日付(mintEndDate)

        ' The step back is the number of days since the week's start day. For example, with
        ' mint週開始 = 2 (Monday) and a Thursday (Weekday 5), (5 - 2 + 7) Mod 7 = 3 steps back to
        ' Monday. Adding 7 keeps the result non-negative when the weekday number is below the
        ' start day.
        dteStart = dteStart.AddDays(-((Weekday(dteStart) - mint週開始 + 7) Mod 7))
        ' The same offset taken from 6 moves forward to the week's last day. A Thursday with a
        ' Monday start moves 6 - 3 = 3 days to Sunday.
        dteEnd = dteEnd.AddDays(6 - ((Weekday(dteEnd) - mint週開始 + 7) Mod 7))
        mintStart週日付 = fnc整数(dteStart)
        mintEnd週日付 = fnc整数(dteEnd)
        Return True
    End Function

    ''' <summary>
    ''' mintStartDate を含む締め月の初日、mintEndDate を含む締め月の締日、
    ''' それらを含む年度（期首月から１２締め月）の初日と末日。
    ''' </summary>
    Public Function Fnc年月範囲取得() As Boolean
        Dim dte月 As Date

        dte月 = fnc締め月(fnc日付(mintStartDate))
        ' A closing month starts the day after the previous month's closing day. With 締日 20, day
        ' 25 falls after the close, so it belongs to the next closing month, which began on day
        ' 21.
        mintStart月日付 = fnc整数(fnc締日(dte月.AddMonths(-1)).AddDays(1))
        dte月 = fnc締め月(fnc日付(mintEndDate))
        mintEnd月日付 = fnc整数(fnc締日(dte月))

        '年度の最初の締め月
        dte月 = fnc締め月(fnc日付(mintStartDate))
        ' This steps back to the fiscal start month. With 期首 4 and closing month 2, (2 - 4 + 12)
        ' Mod 12 = 10, so it goes back 10 months to month 4.
        dte月 = dte月.AddMonths(-((dte月.Month - mint期首 + 12) Mod 12))
        mintStart年日付 = fnc整数(fnc締日(dte月.AddMonths(-1)).AddDays(1))
        dte月 = fnc締め月(fnc日付(mintEndDate))
        ' Here it steps forward to the year's twelfth month: from closing month 2, 11 - 10 = 1
        ' month ahead gives month 3.
        dte月 = dte月.AddMonths(11 - ((dte月.Month - mint期首 + 12) Mod 12))
        mintEnd年日付 = fnc整数(fnc締日(dte月))
        Return True
    End Function

    ''' <summary>
    ''' 日付を含む締め月（その月の１日）。締日を過ぎた日は翌月。
    ''' </summary>
    Private Function fnc締め月(ByVal dte As Date) As Date
        Dim dte月 As New Date(dte.Year, dte.Month, 1)
        ' A day equal to the closing day stays in the current month. Only later days move to the
        ' next one.
        If dte > fnc締日(dte月) Then
            dte月 = dte月.AddMonths(1)
        End If
        Return dte月
    End Function

    ''' <summary>
    ''' 月の締日。締日 0・31 と月末を過ぎる締日は月末。
    ''' </summary>
    Private Function fnc締日(ByVal dte月 As Date) As Date
        Dim intDays As Integer = Date.DaysInMonth(dte月.Year, dte月.Month)
        If mint締日 <= 0 Or mint締日 > intDays Then
            Return New Date(dte月.Year, dte月.Month, intDays)
        End If
        Return New Date(dte月.Year, dte月.Month, mint締日)
    End Function

    Private Function fnc日付(ByVal intDate As Integer) As Date
        ' Integer division splits the number: \10000 gives the year, (\100) Mod 100 the month, and
        ' Mod 100 the day. An impossible date throws.
        Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
    End Function

    Private Function fnc整数(ByVal dte As Date) As Integer
        Return CInt(Format(dte, "yyyyMMdd"))
    End Function

End Class
