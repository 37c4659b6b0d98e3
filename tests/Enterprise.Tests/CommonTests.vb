Imports Xunit
Imports Enterprise.Tests.Common

''' <summary>
''' The shared Common.Text and Common.MathCalc rules that QC, PrintMng, CALRITIX and POCTMng show
''' their values through.
''' </summary>
Public Class CommonTests

    <Fact>
    Public Sub Mmol_DividesBy18AndRoundsHalfAwayFromZeroToOneDecimal()
        ' 100 / 18 = 5.555…, rounded to one decimal gives 5.6.
        Assert.Equal(5.6, MathCalc.GetTransValuemmol(100))
        ' A numeric string is accepted: 50 / 18 = 2.777… gives 2.8.
        Assert.Equal(2.8, MathCalc.GetTransValuemmol("50"))
        ' 90 / 18 = 5 is shown with its one decimal, as "5.0".
        Assert.Equal("5.0", MathCalc.GetTransValuemmolDisp(90))
        ' An empty input gives an empty display, not 0.0.
        Assert.Equal("", MathCalc.GetTransValuemmolDisp(""))
        ' 2.25 sits exactly on the half, and rounding away from zero gives 2.3. Banker's rounding
        ' would give 2.2.
        Assert.Equal(2.3, MathCalc.ToHalfAdjust(2.25, 1))
        Assert.Equal(-2.3, MathCalc.ToHalfAdjust(-2.25, 1))
    End Sub

    <Fact>
    Public Sub SdIsTheSampleDeviationAndCvItsPercentOfTheMean()
        Dim values As New List(Of Double) From {100, 110, 120}
        ' The mean of 100, 110 and 120 is 110.
        Dim avg As Double = MathCalc.GetAvgValue(values)
        ' The deviations are -10, 0 and 10, so the squared sum is 200. Dividing by n - 1 = 2 gives
        ' 100, and the SD is 10. The population formula would give about 8.16.
        Dim sd As Double = MathCalc.GetSDValue(values.Count, values)
        Assert.Equal(110, avg)
        ' The third argument compares to 10 decimal places, since the square root is a Double.
        Assert.Equal(10, sd, 10)
        ' The CV is 10 / 110 × 100 = 9.09…, which rounds to 9.1.
        Assert.Equal(9.1, MathCalc.ToHalfAdjust(MathCalc.GetCVValue(sd, avg), 1))
        ' One value has no spread, and a zero mean gives no CV.
        Assert.Equal(0, MathCalc.GetSDValue(1, New List(Of Double) From {100}))
        Assert.Equal(0, MathCalc.GetCVValue(5, 0))
    End Sub

    <Fact>
    Public Sub DateFormatters_ConvertBetweenDigitSlashAndKanjiForms()
        Assert.Equal("20240105", Text.GetDateYMD(New Date(2024, 1, 5)))
        ' Both slash and eight-digit input give the eight-digit form.
        Assert.Equal("20240105", Text.GetDateFormat8By10("2024/01/05"))
        Assert.Equal("20240105", Text.GetDateFormat8By10("20240105"))
        Assert.Equal("2024年01月05日", Text.GetDateYMDKanjibyStr("2024/01/05"))
        Assert.Equal("2024年01月05日", New Date(2024, 1, 5).GetDateYMDKanji())
        Assert.Equal("2024/01/05", Text.GetDate10fromYMDKanji("2024年01月05日"))
        Assert.Equal("", Text.GetDateYMD(""))
        ' A day that does not exist in its month, the 30th of February, fails the format check.
        Assert.False(Text.IsDateFormat("2024/02/30"))
    End Sub

    <Fact>
    Public Sub TimeAndDateTimeFormatters_ReadDigitForms()
        Assert.Equal("09時30分", Text.GetFormatTimeKanji("09:30"))
        Assert.Equal("09時30分", "0930".GetFormatTimeKanji())
        Assert.Equal("09:30", Text.GetFormatTime6To4("093015"))
        ' A one-digit hour is padded to four digits.
        Assert.Equal("0705", Text.GetConvertTimeValueToString("7:05"))
        Assert.True(Text.isTimeFormat("09:30"))
        ' isTimeFormat wants two-digit hours, so "9:30" fails.
        Assert.False(Text.isTimeFormat("9:30"))
        Assert.Equal("2024/01/05 09:30:15", Text.GetDateTimeByDigit14("20240105093015"))
        Assert.Equal("2024/01/05 09:30", Text.GetFormatYMDTime("20240105093015"))
        Assert.Equal("2024年01月05日 09時30分", Text.GetFormatYMDTimeKanji("20240105093015"))
        ' Empty input gives an empty string instead of throwing.
        Assert.Equal("", Text.GetDateTimeByDigit14(""))
        Assert.Equal(New Date(2024, 1, 5, 9, 30, 15), Text.GetFormatDateTimeWithSecond("20240105093015"))
    End Sub

    <Fact>
    Public Sub SqlValues_OrderStatusListsAndQuotedLiterals()
        ' Enabled orders are the registered and changed ones, UnEnabled the deleted ones.
        Assert.Equal("'1','2'", Text.GetOrderFlgbyStatus(1))
        ' Status 2 selects only '3', the deleted orders. The result is ready to drop into an SQL
        ' IN list.
        Assert.Equal("'3'", Text.GetOrderFlgbyStatus(2))
        ' The input is trimmed, and the single quote is doubled for an SQL literal.
        Assert.Equal("O''Brien", Text.ConvertStr(" O'Brien "))
        ' With SQLSERVER the quoted literal gets the N prefix for Unicode, after trimming and
        ' quote doubling.
        Assert.Equal("N'a''b'", Text.GetStringDBConvert(" a'b ", "SQLSERVER"))
        ' DBNull becomes an empty quoted literal.
        Assert.Equal("''", Text.GetStringDBConvert(DBNull.Value, "ACCESS"))
    End Sub

End Class
