Imports DALLAVIK
Imports DALLAVIK.ElrezoDefinition
Imports DALLAVIK.ElrezoFunc
Imports Xunit

''' <summary>
''' Job 11: era and date text (ElrezoFunc.ConvertDate); job 13: the date range check and the
''' file-lock check that run without a window.
''' </summary>
Public Class DateTextTests

    <Fact>
    Public Sub ConvertDateToStringAutoWritesEraOrWesternText()
        Using db As New TestDatabase
            ' The database's default era setting gives era years. A third argument of False
            ' switches that one call to Western years.
            Assert.Equal("令和6年1月5日", ConvertDate.ConvertDateToStringAuto(20240105, ENM_GNEGO_CONV.YearAndMonthAndDay))
            Assert.Equal("2024年1月5日", ConvertDate.ConvertDateToStringAuto(20240105, ENM_GNEGO_CONV.YearAndMonthAndDay, False))
            ' This form drops the year and does not zero-pad: January 5 gives "1/5".
            Assert.Equal("1/5", ConvertDate.ConvertDateToStringAuto(20240105, ENM_GNEGO_CONV.MonthAndDayDelimiterSlash, False))
            ' February 30 is not a real date, so the result is empty rather than an exception.
            Assert.Equal("", ConvertDate.ConvertDateToStringAuto(20240230, ENM_GNEGO_CONV.YearOnly, False))
            ' The era setting is shared state. After it is set to Seireki, calls without the third
            ' argument write Western years.
            ElrezoEmsInfo.NengoKbn = ENM_YEAR_DSP.Seireki
            Assert.Equal("2024-1-5", ConvertDate.ConvertDateToStringAuto(20240105, ENM_GNEGO_CONV.DelimiterHyphen))
        End Using
    End Sub

    <Fact>
    Public Sub ConvertEraPicksTheSlotWhoseRangeHoldsTheDate()
        Using db As New TestDatabase
            ' 1989-01-07 is the last day of the earlier era and 1989-01-08 is year 1 of the next.
            ' The year is written as the digit 1.
            Assert.Equal("昭和64年1月7日", ConvertDate.convertEra(19890107, ENM_GNEGO_CONV.YearAndMonthAndDay))
            Assert.Equal("平成1年1月8日", ConvertDate.convertEra(19890108, ENM_GNEGO_CONV.YearAndMonthAndDay))
            Assert.Equal("平成31年", ConvertDate.convertEra(20190430, ENM_GNEGO_CONV.YearOnly))
            ' The Date overload gives the same era lookup. 2019-05-01 is the first day of the
            ' current era.
            Assert.Equal("令和", ConvertDate.convertEra(New Date(2019, 5, 1), ENM_GNEGO_CONV.GengoOnly, Nothing))
            ' A date before every era range, or one that is not a real date, yields empty text.
            Assert.Equal("", ConvertDate.convertEra(18000101, ENM_GNEGO_CONV.YearOnly))
            Assert.Equal("", ConvertDate.convertEra(20240230, ENM_GNEGO_CONV.YearOnly))
        End Using
    End Sub

    <Fact>
    Public Sub ConvertEraFormsPadOnlyTheValueForms()
        Using db As New TestDatabase
            ' Only the value forms pad the month and day to two digits, while the year stays
            ' unpadded. 6, 1 and 5 give "60105", yet the hyphen form gives "6-1-5".
            Assert.Equal("令和6-1-5", ConvertDate.convertEra(20240105, ENM_GNEGO_CONV.DelimiterHyphen))
            Assert.Equal("6", ConvertDate.convertEra(20240105, ENM_GNEGO_CONV.YearValue))
            Assert.Equal("6/1", ConvertDate.convertEra(20240105, ENM_GNEGO_CONV.YearAndMonthDelimiterSlash))
            Assert.Equal("601", ConvertDate.convertEra(20240105, ENM_GNEGO_CONV.YearAndMonthValue))
            Assert.Equal("60105", ConvertDate.convertEra(20240105, ENM_GNEGO_CONV.YearAndMonthAndDayValue))
            ' MonthAndDay is not produced by convertEra and yields empty text.
            Assert.Equal("", ConvertDate.convertEra(20240105, ENM_GNEGO_CONV.MonthAndDay))
        End Using
    End Sub

    <Fact>
    Public Sub ConvertEraTextGoesBetweenEraDigitsAndWesternDates()
        ' The string overload picks its direction from the input. Eight digits become the
        ' seven-character era form, seven become Western, and slashed text converts the same way.
        Assert.Equal("19900305", ConvertDate.convertEra("4020305"))
        Assert.Equal("4020305", ConvertDate.convertEra("19900305"))
        Assert.Equal("H020305", ConvertDate.convertEra("19900305", 2))
        Assert.Equal("402/03/05", ConvertDate.convertEra("1990/03/05"))
        Assert.Equal("1990/03/05", ConvertDate.convertEra("402/03/05"))
        Assert.Equal("H02/03/05", ConvertDate.convertEra("1990/03/05", 2))
        ' Mode 2 writes a letter instead of the leading digit. Mode 9, six-digit input and blank
        ' input all give empty text.
        Assert.Equal("", ConvertDate.convertEra("19900305", 9))
        Assert.Equal("", ConvertDate.convertEra("199003"))
        Assert.Equal("", ConvertDate.convertEra(" "))
    End Sub

    <Fact>
    Public Sub ConvertSlashTogglesTheForm()
        ' Slashes are added or removed depending on the input. A month of 13 makes it empty.
        Assert.Equal("2024/01/05", ConvertDate.convertSlash("20240105"))
        Assert.Equal("20240105", ConvertDate.convertSlash("2024/01/05"))
        Assert.Equal("", ConvertDate.convertSlash("2024/13/05"))
        ' IsNull treats whitespace-only text and Nothing alike.
        Assert.True(ConvertDate.IsNull("  "))
        Assert.True(ConvertDate.IsNull(Nothing))
        Assert.False(ConvertDate.IsNull("a"))
    End Sub

    <Fact>
    Public Sub DatesInsideTheRangePass()
        ' False means the date passed the check. Both ends, 1900-01-01 and 2099-12-31, lie inside
        ' the accepted range.
        Assert.False(CheckDateTimeValue(New Date(1900, 1, 1)))
        Assert.False(CheckDateTimeValue(New Date(2099, 12, 31)))
    End Sub

    <Fact>
    Public Sub FreeFilesPass()
        ' GetTempFileName creates an empty file, so the first check runs on a real, unopened file.
        ' A path that does not exist also reports True.
        Dim file As String = IO.Path.GetTempFileName()
        Try
            Assert.True(CheckFileUnLocked(file))
            Assert.True(CheckFileUnLocked(file & ".missing"))
        Finally
            ' Runs even when an assert fails, so no temp file is left behind.
            IO.File.Delete(file)
        End Try
    End Sub

End Class
