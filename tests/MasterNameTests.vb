Imports DALLAVIK
Imports Xunit

''' <summary>
''' Job 12: master-name look-ups of ElrezoFunc.
''' </summary>
Public Class MasterNameTests

    <Fact>
    Public Sub LookUpsReturnTheNamesOfTheirMasters()
        Using db As New TestDatabase
            ' Each insert fills only the columns that the look-ups below read; every other column
            ' is left out.
            db.Insert("KF22", New With {.工事コード = 100, .工事名 = "駅前ビル新築工事", .略名称 = "駅前ビル"})
            db.Insert("KF10", New With {.内部科目コード = 12, .科目コード = 510, .科目名 = "材料費"})
            db.Insert("KF12", New With {.内部科目コード = 12, .補助コード = 3, .補助名称 = "鋼材", .略名称 = "鋼"})
            db.Insert("KF13", New With {.発注者コード = 7, .発注者名 = "市役所"})
            db.Insert("KF20", New With {.業種コード = 2, .業種名 = "土木"})
            db.Insert("KF21", New With {.担当者コード = 4, .担当者名 = "山田"})
            db.Insert("SF200", New With {.会社コード = 1, .処理月数 = 5, .社員コード = 8, .社員名 = "佐藤"})
            db.Insert("SF020", New With {.会社コード = 1, .処理月数 = 5, .銀行コード = 9, .支店コード = 0, .名称 = "中央銀行"})
            db.Insert("SF020", New With {.会社コード = 1, .処理月数 = 5, .銀行コード = 9, .支店コード = 1, .名称 = "本店"})

            Assert.Equal("駅前ビル新築工事", ElrezoFunc.GetKojiName_KF22(100))
            Assert.Equal("駅前ビル", ElrezoFunc.GetKojiRyakuName_KF22(100))
            ' KF10 is read both ways: internal code 12 gives account 510, and 510 gives 12 back.
            Assert.Equal(510, ElrezoFunc.GetKamokuCode_KF10(12))
            Assert.Equal(12, ElrezoFunc.GetNaibuKamokuCode_KF10(510))
            Assert.Equal("材料費", ElrezoFunc.GetKamokuName_KF10(12))
            ' False makes the lookup take the account code 510 instead of the internal code.
            Assert.Equal("材料費", ElrezoFunc.GetKamokuName_KF10(510, False))
            ' A sub-account is keyed by its internal account code and its own code together.
            Assert.Equal("鋼材", ElrezoFunc.GetHojoName_KF12(12, 3))
            Assert.Equal("鋼", ElrezoFunc.GetHojoRyakuName_KF12(12, 3))
            Assert.Equal("市役所", ElrezoFunc.GetHattyushaName_KF13(7))
            Assert.Equal("土木", ElrezoFunc.GetGyoshuName_KF20(2))
            Assert.Equal("山田", ElrezoFunc.GetTantoName_KF21(4))
            ' Payroll masters are keyed by company code and processing month before the row's own
            ' code.
            Assert.Equal("佐藤", ElrezoFunc.GetShainName_SF200(1, 5, 8))
            ' Both rows share bank 9. The bank name comes from the branch 0 row, not from branch
            ' 1.
            Assert.Equal("中央銀行", ElrezoFunc.GetGinkoName_SF020(1, 5, 9))
        End Using
    End Sub

    <Fact>
    Public Sub MissingRowsGiveEmptyNamesAndZeroCodes()
        Using db As New TestDatabase
            db.Insert("KF12", New With {.内部科目コード = 12, .補助コード = 3, .補助名称 = "鋼材"})

            ' A missing master row gives an empty name or a code of 0, not an exception.
            Assert.Equal("", ElrezoFunc.GetKojiName_KF22(100))
            Assert.Equal(0, ElrezoFunc.GetKamokuCode_KF10(12))
            ' the sub-account is not looked up while its account is missing from KF10
            Assert.Equal("", ElrezoFunc.GetHojoName_KF12(12, 3))
        End Using
    End Sub

End Class
