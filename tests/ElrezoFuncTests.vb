Imports DALLAVIK
Imports Xunit

Public Class ElrezoFuncTests

    <Fact>
    Public Sub KanaConvertGivesUpperHalfWidthReading()
        Assert.Equal("ｷﾖｳABC", ElrezoFunc.KANAConvert("きょうabc"))
    End Sub

End Class
