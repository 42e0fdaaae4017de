Imports DALLAVIK
Imports DALLAVIK.ElrezoCmnFunc
Imports DALLAVIK.ElrezoDefinition
Imports Xunit

''' <summary>
''' Job 7: fiscal-year and processing-month labels of accounting, machinery and payroll.
''' </summary>
Public Class ProcessingMonthTests

    ''' <summary>
    ''' Fiscal 2024 runs from April 2024 to March 2025: month 1 is April, 12 is March, 13 to 15 the
    ''' closing periods and 16 the next period's April.
    ''' </summary>
    Private Shared Function NewDatabase(Optional nengoKbn As ENM_YEAR_DSP = ENM_YEAR_DSP.Gengou) As TestDatabase
        ' The era setting passed in decides whether the labels show era years or Western years.
        Dim db As New TestDatabase(nengoKbn)
        ' 予定原価月数 12 is why the Yotei mode labels March 2025. The Siire mode reads month 1.
        db.Insert("KF02", New With {.ID = 1, .経理現在年度 = 2024, .本年期首年月日 = 20240401, .本年期末年月日 = 20250331,
                                    .予定原価月数 = 12, .現在月数システム4 = 1})
        ' Only months 1, 12 and 13 to 16 have rows. A month without a row, such as 20, gives empty
        ' text.
        db.Insert("KF05", New With {.処理月数 = 1, .年月 = 202404, .処理日範囲月初 = 20240401, .処理日範囲月末 = 20240430})
        db.Insert("KF05", New With {.処理月数 = 12, .年月 = 202503, .処理日範囲月初 = 20250301, .処理日範囲月末 = 20250331})
        For month As Integer = 13 To 15
            ' The closing months share March 2025 and a range of a single day, 20250331.
            db.Insert("KF05", New With {.処理月数 = month, .年月 = 202503, .処理日範囲月初 = 20250331, .処理日範囲月末 = 20250331})
        Next
        db.Insert("KF05", New With {.処理月数 = 16, .年月 = 202504, .処理日範囲月初 = 20250401, .処理日範囲月末 = 20250430})
        Return db
    End Function

    <Fact>
    Public Sub GetKeiriShoriYMLabelsTheCurrentMonth()
        Using db = NewDatabase()
            Dim month As Integer

            ' With True the month is read from the database and handed back through the ByRef
            ' argument.
            Assert.Equal("当期：令和6年4月度", GetKeiriShoriYM(True, ENM_SHORIYM_CTRLMODE.Siire, month))
            Assert.Equal(1, month)
            Assert.Equal("当期：令和7年3月度", GetKeiriShoriYM(True, ENM_SHORIYM_CTRLMODE.Yotei))
            month = 16
            ' With False the month passed in is used. Month 16 falls after the fiscal year, so it
            ' is labelled 翌期 and April 2025 is Reiwa 7.
            Assert.Equal("翌期：令和7年4月度", GetKeiriShoriYM(False, ENM_SHORIYM_CTRLMODE.Siire, month))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingMonthsShowTheFiscalYearAndTheirLabel()
        Using db = NewDatabase()
            ' Closing months show the fiscal year 2024 (Reiwa 6) rather than the calendar year
            ' 2025 of their 年月.
            Assert.Equal("令和6年　決算１", MakeShoriYmString(13))
            Assert.Equal("令和6年　決算２", MakeShoriYmString(14, ENM_MAKESHORIYM_MODE.YearMonth))
            Assert.Equal("決算３", MakeShoriYmString(15, ENM_MAKESHORIYM_MODE.MonthOnly))
            ' LastDay takes 処理日範囲月末 20250331, so its year is Reiwa 7 while the label stays 決算１.
            Assert.Equal("令和7年3月31日　決算１", MakeShoriYmString(13, ENM_MAKESHORIYM_MODE.LastDay))
            Assert.Equal("", MakeShoriYmString(20))
        End Using
    End Sub

    <Fact>
    Public Sub WesternDisplayFollowsNengoKbn()
        Using db = NewDatabase(ENM_YEAR_DSP.Seireki)
            ' The default mode gives the same 当期 label as GetKeiriShoriYM.
            Assert.Equal("当期：2024年4月度", MakeShoriYmString(1))
            Assert.Equal("2024年　決算１", MakeShoriYmString(13))
            ' The simple form is year/month, Western here and "6/4" under the era setting.
            Assert.Equal("2024/4", MakeShoriYmString(1, ENM_MAKESHORIYM_MODE.YearMonthSimple))
            Assert.Equal("2024年", MakeKeiriGenzaiNendoString(ENM_MAKE_GENZAINENDO.Nendo))
            ' Taken from 本年期末年月日, 20250331.
            Assert.Equal("2025年3月31日", MakeKeiriGenzaiNendoString(ENM_MAKE_GENZAINENDO.LastDay))
        End Using
    End Sub

    <Fact>
    Public Sub ModesFormatTheMonthOrItsDays()
        Using db = NewDatabase()
            Assert.Equal("令和6年4月", MakeShoriYmString(1, ENM_MAKESHORIYM_MODE.YearMonth))
            Assert.Equal("6/4", MakeShoriYmString(1, ENM_MAKESHORIYM_MODE.YearMonthSimple))
            Assert.Equal("4月", MakeShoriYmString(1, ENM_MAKESHORIYM_MODE.MonthOnly))
            ' the print head shows the year for month 1 only
            Assert.Equal("令和6年4月度", MakeShoriYmString(1, ENM_MAKESHORIYM_MODE.PrintHead))
            Assert.Equal("3月度", MakeShoriYmString(12, ENM_MAKESHORIYM_MODE.PrintHead))
            ' FirstDay takes 処理日範囲月初. LastDayYM writes 処理日範囲月末 20240430 as month/day with no year.
            Assert.Equal("令和6年4月1日", MakeShoriYmString(1, ENM_MAKESHORIYM_MODE.FirstDay))
            Assert.Equal("4/30", MakeShoriYmString(1, ENM_MAKESHORIYM_MODE.LastDayYM))
        End Using
    End Sub

    <Fact>
    Public Sub MakeKeiriGenzaiNendoStringGivesTheYearAndItsEnds()
        Using db = NewDatabase()
            Assert.Equal("令和6年", MakeKeiriGenzaiNendoString(ENM_MAKE_GENZAINENDO.Nendo))
            ' Taken from 本年期首年月日, 20240401.
            Assert.Equal("令和6年4月1日", MakeKeiriGenzaiNendoString(ENM_MAKE_GENZAINENDO.FirstDay))
        End Using
    End Sub

    <Fact>
    Public Sub GetJukiShoriYMReadsTheMachineryMonth()
        Using db = NewDatabase()
            ' Month 16 of JF000 is labelled from the KF05 row for month 16, the same row the
            ' accounting labels use.
            db.Insert("JF000", New With {.ID = 1, .現在月数 = 16})
            Dim month As Integer

            Assert.Equal("翌期：令和7年4月度", GetJukiShoriYM(True, month))
            Assert.Equal(16, month)
        End Using
    End Sub

    ''' <summary>
    ''' Company 1 is the current payroll company: its month 5 is August 2024, bonus 15 is
    ''' December and its year-end adjustment year is 2024.
    ''' </summary>
    Private Shared Function NewPayrollDatabase(kubun2 As Integer) As TestDatabase
        ' Only the payroll tables are filled, so these labels need no KF05 rows.
        Dim db As New TestDatabase
        db.Insert("SF000", New With {.ID = 1, .現在処理会社コード = 1})
        ' 年月N holds the year-month for month number N, and 年度20 holds the adjustment year. 区分2 is
        ' passed in so the year-end marker can be switched.
        db.Insert("SF001", New With {.会社コード = 1, .現在処理月 = 5, .現在給与処理月数 = 5, .現在賞与処理月数 = 14, .区分2 = kubun2,
                                     .年月5 = 202408, .年月15 = 202412, .年月25 = 202308, .年度20 = 2024})
        Return db
    End Function

    <Fact>
    Public Sub GetKyuyoShoriYMNamesSalaryBonusAndYearEnd()
        Using db = NewPayrollDatabase(2)
            Dim month As Integer

            ' 区分2 of 2 marks the current salary month as the year-end adjustment month
            Assert.Equal("給与年調：令和6年8月度", GetKyuyoShoriYM(True, month))
            Assert.Equal(5, month)
            ' The label follows the number passed in: 15 gives a bonus label from 年月15, not from
            ' 現在賞与処理月数 14.
            Assert.Equal("賞与：令和6年12月度", GetKyuyoShoriYM(False, 15))
            ' 20 gives the adjustment year from 年度20, and 25 gives the previous year's salary from
            ' 年月25, 202308 or Reiwa 5.
            Assert.Equal("本年年調：　令和6年", GetKyuyoShoriYM(False, 20))
            Assert.Equal("前年給与：令和5年8月度", GetKyuyoShoriYM(False, 25))
            Assert.Equal("8月", GetKyuyoShoriYM(False, 5, ENM_MAKESHORIYM_MODE.MonthOnly))
        End Using
        Using db = NewPayrollDatabase(1)
            ' 区分2 of 1 drops the year-end marker from the salary label.
            Assert.Equal("給与：令和6年8月度", GetKyuyoShoriYM(True))
        End Using
    End Sub

    <Fact>
    Public Sub MakeShoriYmdStringKyFollowsTheEraTable()
        Using db = NewDatabase()
            ' Takes a yyyyMMdd number and needs no processing-month rows. Only the era table
            ' decides the text.
            Assert.Equal("令和6年8月15日", MakeShoriYmdStringKy(20240815))
        End Using
    End Sub

End Class
