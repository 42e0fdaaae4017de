Imports DALLAVIK
Imports DALLAVIK.CkrCmn.KrsEnm
Imports Xunit

''' <summary>
''' Job 6: construction status (ElrezoCmnFunc.KojDecision, GetKansei, GetKansei_Zeinuki).
''' </summary>
Public Class ConstructionStatusTests

    ''' <summary>Account 900 is completed work (element 9).</summary>
    Private Shared Function NewDatabase() As TestDatabase
        Dim db As New TestDatabase
        db.Insert("KF10", New With {.内部科目コード = 900, .工事要素区分 = 9, .貸借区分 = 2})
        Return db
    End Function

    ''' <summary>
    ''' A job with its contract and completed work: 1,000,000 plus 100,000 tax, booked
    ''' provisionally in month 3 with the given tax.
    ''' </summary>
    Private Shared Sub AddCompletedJob(db As TestDatabase, kojiCode As Integer, provisionalTax As Long)
        db.Insert("KF22", New With {.工事コード = kojiCode, .登録月数 = 1, .未成工事取扱区分 = 0})
        db.Insert("KF25", New With {.工事コード = kojiCode, .登録月数 = 1, .契約No = 1, .請負金 = 1000000, .消費税 = 100000})
        db.Insert("KF80", New With {.工事コード = kojiCode, .内部科目コード = 900, .借方 = 0, .貸方 = 1000000, .消費税 = 100000})
        db.Insert("KF76", New With {.月数 = 3, .貸方工事コード = kojiCode, .貸方科目コード = 900, .貸方金額 = 1000000,
                                    .貸方外税消費税 = provisionalTax, .貸方内税消費税 = 0, .削除ＦＬＧ = 1})
    End Sub

    ''' <summary>
    ''' Job 100 is a previous-period job (its contract 0 of month 0); job 200 is registered in
    ''' month 5.
    ''' </summary>
    Private Shared Sub AddPreviousAndLaterJobs(db As TestDatabase)
        db.Insert("KF22", New With {.工事コード = 100, .登録月数 = 0})
        db.Insert("KF25", New With {.工事コード = 100, .登録月数 = 0, .契約No = 0})
        db.Insert("KF22", New With {.工事コード = 200, .登録月数 = 5})
    End Sub

    <Fact>
    Public Sub KojDecisionTellsPreviousPeriodLaterAndCurrentJobs()
        Using db = NewDatabase()
            AddPreviousAndLaterJobs(db)

            Assert.Equal(KRS_ZENKIKOJI.YES, ElrezoCmnFunc.KojDecision(3, 100))
            Assert.Equal(KRS_ZENKIKOJI.BEFORE, ElrezoCmnFunc.KojDecision(3, 200))
            Assert.Equal(KRS_ZENKIKOJI.NO, ElrezoCmnFunc.KojDecision(5, 200))
            Assert.Equal(KRS_ZENKIKOJI.NODATA, ElrezoCmnFunc.KojDecision(3, 300))
        End Using
    End Sub

    <Fact>
    Public Sub GetKanseiIsYesWhenContractEqualsProvisionalSales()
        Using db = NewDatabase()
            AddCompletedJob(db, 400, 100000)

            Assert.Equal(KRS_KOJIKANSEI.YES, ElrezoCmnFunc.GetKansei(3, 400))
        End Using
    End Sub

    <Fact>
    Public Sub GetKanseiOutcomesFollowTheJobsState()
        Using db = NewDatabase()
            AddPreviousAndLaterJobs(db)
            ' besides those two, a job booked as unfinished work and a job with no amounts at all
            db.Insert("KF22", New With {.工事コード = 300, .登録月数 = 1, .未成工事取扱区分 = 1})
            db.Insert("KF22", New With {.工事コード = 500, .登録月数 = 1, .未成工事取扱区分 = 0})

            Assert.Equal(KRS_KOJIKANSEI.MISYU, ElrezoCmnFunc.GetKansei(3, 100))
            Assert.Equal(KRS_KOJIKANSEI.BEFORE, ElrezoCmnFunc.GetKansei(3, 200))
            Assert.Equal(KRS_KOJIKANSEI.YES, ElrezoCmnFunc.GetKansei(3, 300))
            Assert.Equal(KRS_KOJIKANSEI.NO, ElrezoCmnFunc.GetKansei(3, 500))
            Assert.Equal(KRS_KOJIKANSEI.NODATA, ElrezoCmnFunc.GetKansei(3, 600))
        End Using
    End Sub

    <Fact>
    Public Sub ProvisionalSalesCountOnlyLiveEntriesUpToTheMonth()
        Using db = NewDatabase()
            AddCompletedJob(db, 400, 100000)
            ' a deleted entry and one after the month must not count
            db.Insert("KF76", New With {.月数 = 3, .貸方工事コード = 400, .貸方科目コード = 900, .貸方金額 = 5000,
                                        .貸方外税消費税 = 0, .貸方内税消費税 = 0, .削除ＦＬＧ = 9})
            db.Insert("KF76", New With {.月数 = 4, .貸方工事コード = 400, .貸方科目コード = 900, .貸方金額 = 5000,
                                        .貸方外税消費税 = 0, .貸方内税消費税 = 0, .削除ＦＬＧ = 1})

            Assert.Equal(KRS_KOJIKANSEI.YES, ElrezoCmnFunc.GetKansei(3, 400))
            Assert.Equal(KRS_KOJIKANSEI.NO, ElrezoCmnFunc.GetKansei(4, 400))
        End Using
    End Sub

    <Fact>
    Public Sub GetKanseiZeinukiLeavesTheTaxOut()
        Using db = NewDatabase()
            ' the provisional tax differs from the contract's: only the tax-exclusive check agrees
            AddCompletedJob(db, 400, 50000)

            Assert.Equal(KRS_KOJIKANSEI.NO, ElrezoCmnFunc.GetKansei(3, 400))
            Assert.Equal(KRS_KOJIKANSEI.YES, ElrezoCmnFunc.GetKansei_Zeinuki(3, 400))
        End Using
    End Sub

End Class
