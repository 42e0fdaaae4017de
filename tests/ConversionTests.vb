Imports COMLIBRARY.Definition
Imports DALLAVIK
Imports DALLAVIK.CkrCmn.KrsEnm
Imports DALLAVIK.ElrezoFunc
Imports Xunit

''' <summary>
''' Job 10: value conversions, kana and width helpers, rounding, the SQL padding fragment and date
''' blanks of ElrezoFunc.
''' </summary>
Public Class ConversionTests

    ''' <summary>
    ''' Each fallback below comes from the second argument of the converter. The one-argument calls
    ''' use the converter's own default, which these asserts never reach.
    ''' </summary>
    <Fact>
    Public Sub ConvertersFallBackToTheDefaultForMissingOrNonNumericValues()
        ' A value that parses is returned as it is. The second argument comes back only when the
        ' value is Nothing, DBNull, non-numeric text or a blank string, as the next four asserts
        ' show.
        Assert.Equal(12, CnvCInt("12", 7))
        Assert.Equal(7, CnvCInt(Nothing, 7))
        Assert.Equal(7, CnvCInt(DBNull.Value, 7))
        Assert.Equal(7, CnvCInt("abc", 7))
        Assert.Equal(7, CnvCInt(" ", 7))
        ' halves round to even
        Assert.Equal(2, CnvCInt(2.5))
        ' 123456789012 is above Int32's 2,147,483,647, so this checks that the Long converter
        ' keeps all twelve digits.
        Assert.Equal(123456789012L, CnvCLng("123456789012"))
        Assert.Equal(1.25D, CnvCDec("1.25"))
        ' 200 lies outside a signed byte's range but inside Byte's 0 to 255, so it must convert
        ' unchanged.
        Assert.Equal(CByte(200), CnvCByte("200"))
        Assert.Equal(CShort(-5), CnvCShort(-5))
        ' text keeps blanks; only empty text is missing
        Assert.Equal(" ", CnvCStr(" ", "x"))
        ' DBNull counts as missing for text just as it does for numbers, so the default "x" is
        ' returned.
        Assert.Equal("x", CnvCStr(DBNull.Value, "x"))
    End Sub

    <Fact>
    Public Sub CnvEnumValueKeepsDefinedValuesOnly()
        ' 2 is a defined member of the enum and maps to NO. 4 is not defined, so the fallback ERR
        ' comes back instead of an out-of-range enum value.
        Assert.Equal(KRS_KOJIKANSEI.NO, CnvEnumValue(2, KRS_KOJIKANSEI.ERR))
        Assert.Equal(KRS_KOJIKANSEI.ERR, CnvEnumValue(4, KRS_KOJIKANSEI.ERR))
        ' a value read from a data row as text
        Assert.Equal(KRS_KOJIKANSEI.NO, CnvEnumValue("2", KRS_KOJIKANSEI.ERR))
    End Sub

    <Fact>
    Public Sub KanaHelpersChangeSizeAndWidth()
        ' Hiragana becomes half-width katakana, the small ょ becomes a large ﾖ, and Latin letters
        ' become upper case. Nothing gives an empty string, not an exception.
        Assert.Equal("ｷﾖｳABC", KANAConvert("きょうabc"))
        Assert.Equal("", KANAConvert(Nothing))
        Assert.Equal("きよう", StrConv2("きょう", ChangeType.StoLHiraGana))
        Assert.Equal("キョ", StrConv2("キヨ", ChangeType.LtoSKataKana))
        ' A ChangeType value outside the enum gives an empty string rather than the input
        ' unchanged.
        Assert.Equal("", StrConv2("きょう", CType(99, ChangeType)))
        ' Small kana are enlarged in all four sets: half-width, full-width, hiragana and katakana.
        Assert.Equal("ﾂｱつア", ChangeSmallToLarge("ｯｧっァ"))
        ' every large kana of the tables is made small, even one that never was
        Assert.Equal("ッョ", ChangeLargeToSmall("ツヨ"))
        ' Each text in the first array is replaced by the text at the same index in the second
        ' array.
        Assert.Equal("xbz", ChangeString("abc", {"a", "c"}, {"x", "z"}))
    End Sub

    <Fact>
    Public Sub WidthChecksCountShiftJisBytes()
        ' Mode 1 counts the bytes of full-width characters, so あ gives 2. Mode 0 counts half-width
        ' bytes, so ｱ gives 1 and "あい" gives 0.
        Assert.Equal(2, Chk_HanZenString("ｱあ", 1))
        Assert.Equal(1, Chk_HanZenString("ｱあ", 0))
        Assert.Equal(0, Chk_HanZenString("あい", 0))
        ' Mode 1 strips the full-width characters and mode 0 strips the half-width ones. LenB adds
        ' 1 + 2 + 1 for "ｱあA", giving 4.
        Assert.Equal("ｱBC", Del_HanZenString("ｱBかC", 1))
        Assert.Equal("か", Del_HanZenString("ｱBかC", 0))
        Assert.Equal(4, LenB("ｱあA"))
    End Sub

    <Fact>
    Public Sub RoundExRoundsByModeAndKind()
        ' Value mode keeps the given number of decimals. DecPoint truncates that many places left
        ' of the point, so 1234 becomes 1200.
        Assert.Equal(1.23D, RoundEx(1.234D, ENM_ROUND_MODE.Value, KRS_HASUSHORI.KIRISUTE, 2))
        Assert.Equal(1200D, RoundEx(1234D, ENM_ROUND_MODE.DecPoint, KRS_HASUSHORI.KIRISUTE, 2))
        ' DecPosition keeps three leading significant digits. 12345 becomes 12300, while 0.0456
        ' already has only three and stays as it is.
        Assert.Equal(12300D, RoundEx(12345D, ENM_ROUND_MODE.DecPosition, KRS_HASUSHORI.KIRISUTE, 3))
        Assert.Equal(0.0456D, RoundEx(0.0456D, ENM_ROUND_MODE.DecPosition, KRS_HASUSHORI.KIRISUTE, 3))
        ' SISYAGONYU rounds 1.25 up to 1.3, unlike the half-to-even CnvCInt above. KIRIAGE lifts
        ' 1.21 to 1.3.
        Assert.Equal(1.3D, RoundEx(1.25D, ENM_ROUND_MODE.Value, KRS_HASUSHORI.SISYAGONYU, 1))
        Assert.Equal(1.3D, RoundEx(1.21D, ENM_ROUND_MODE.Value, KRS_HASUSHORI.KIRIAGE, 1))
        ' the sign is set aside: truncation moves toward zero
        Assert.Equal(-1.2D, RoundEx(-1.25D, ENM_ROUND_MODE.Value, KRS_HASUSHORI.KIRISUTE, 1))
        ' Zero has no leading digit to keep and stays zero.
        Assert.Equal(0D, RoundEx(0D, ENM_ROUND_MODE.DecPosition, KRS_HASUSHORI.KIRIAGE, 3))
    End Sub

    <Fact>
    Public Sub CodeFormatPadsTheColumnInSql()
        ' The SQL prefixes four zeros and takes the rightmost four characters, so a code of 7
        ' reads '0007' in the query.
        Assert.Equal("RIGHT('0000' + CONVERT(varchar, 工事コード), 4)", Code_Format(4, "工事コード"))
    End Sub

    <Fact>
    Public Sub ConvertDateValueBlanksTheDefaultDate()
        ' 1900-01-01 is the blank date. Any other date is printed as yyyy/MM/dd with its time
        ' dropped.
        Assert.Equal("", ConvertDateValue(New Date(1900, 1, 1)))
        Assert.Equal("2024/01/05", ConvertDateValue(New Date(2024, 1, 5, 13, 0, 0)))
        Assert.Equal("", ConvertDateValue(DBNull.Value))
        ' With a Boolean, values convert for storage instead. False turns the blank date into
        ' DBNull, True turns DBNull into 1900-01-01, and real dates pass through with their time.
        Assert.Equal(DBNull.Value, ConvertDateValue(New Date(1900, 1, 1), False))
        Assert.Equal(New Date(1900, 1, 1), ConvertDateValue(DBNull.Value, True))
        Assert.Equal(New Date(2024, 1, 5, 13, 0, 0), ConvertDateValue(New Date(2024, 1, 5, 13, 0, 0), False))
        ' Despite its name, CnvDateToStr parses text into a Date using the given format.
        Assert.Equal(New Date(2024, 1, 5), CnvDateToStr("20240105", "yyyyMMdd"))
    End Sub

End Class
