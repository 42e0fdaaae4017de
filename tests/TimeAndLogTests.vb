Imports DALLAVIK
Imports DALLAVIK.ElrezoCmnFunc
Imports Xunit

''' <summary>
''' Job 8: minutes as time text (ElrezoCmnFunc.ConvLongTime); job 9: the input-log stamp of a
''' voucher (ElrezoLogWrite.UpdateKF710).
''' </summary>
Public Class TimeAndLogTests

    <Fact>
    Public Sub ConvLongTimeWritesHoursInTheGivenStyle()
        ' Ninety minutes in the sixty-minute style is 1 hour and 30 minutes, so the text is
        ' "1:30".
        Assert.Equal("1:30", ConvLongTime(90, ENM_TIMEDSP_MODE.TIMEDSP_60))
        ' The sign leads the whole value and the minutes keep two digits, so -65 gives "-1:05".
        Assert.Equal("-1:05", ConvLongTime(-65, ENM_TIMEDSP_MODE.TIMEDSP_60))
        ' decimal hours are truncated to hundredths: 50 minutes give 0.83
        Assert.Equal("0.83", ConvLongTime(50, ENM_TIMEDSP_MODE.TIMEDSP_10))
        ' A style value of 0 gives empty text rather than either format.
        Assert.Equal("", ConvLongTime(50, CType(0, ENM_TIMEDSP_MODE)))
    End Sub

    <Fact>
    Public Sub ConvLongTimeTakesTheStyleOfTheCompanysMonth()
        Using db As New TestDatabase
            db.Insert("SF000", New With {.ID = 1, .現在処理会社コード = 1})
            db.Insert("SF001", New With {.会社コード = 1, .現在処理月 = 5})
            db.Insert("SF010", New With {.会社コード = 1, .処理月数 = 4, .時間換算区分 = 2})
            db.Insert("SF010", New With {.会社コード = 1, .処理月数 = 5, .時間換算区分 = 1})

            ' Month 4 is asked for explicitly, so SF010's row for month 4, with 時間換算区分 2, gives
            ' the sixty-minute "1:30".
            Assert.Equal("1:30", ConvLongTime(90, 4))
            ' Month 0 takes the current month 5 from SF001, whose 時間換算区分 1 gives decimal hours: 90
            ' / 60 = 1.50.
            Assert.Equal("1.50", ConvLongTime(90, 0))
        End Using
    End Sub

    <Fact>
    Public Sub ConvLongTimeReadsOnlyTheCurrentCompany()
        Using db As New TestDatabase
            ' company 2 is current; company 1's row comes last
            db.Insert("SF000", New With {.ID = 1, .現在処理会社コード = 2})
            db.Insert("SF001", New With {.会社コード = 2, .現在処理月 = 5})
            db.Insert("SF001", New With {.会社コード = 1, .現在処理月 = 6})
            db.Insert("SF010", New With {.会社コード = 2, .処理月数 = 5, .時間換算区分 = 2})
            db.Insert("SF010", New With {.会社コード = 1, .処理月数 = 5, .時間換算区分 = 1})
            db.Insert("SF010", New With {.会社コード = 1, .処理月数 = 6, .時間換算区分 = 1})

            ' Company 1's month 5 row would give "1.50", so "1:30" shows that only company 2's
            ' SF010 row is read.
            Assert.Equal("1:30", ConvLongTime(90, 5))
            ' Month 0 takes company 2's current month 5, not company 1's month 6.
            Assert.Equal("1:30", ConvLongTime(90, 0))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateKF710StampsTheVoucher()
        Using db As New TestDatabase
            Dim con As New COMLIBRARY.DataConnection(db.ConnectionString)
            Dim log As New ElrezoLogWrite
            ' The terminal columns are expected to hold the machine name in upper case.
            Dim machine As String = Environment.MachineName.ToUpper

            ' a new voucher: registered now
            Assert.True(log.UpdateKF710(con, 0, 1, 3, 5))
            Dim row As DataRow = db.Rows("SELECT * FROM KF710").Cast(Of DataRow).Single()
            Assert.Equal(machine, row("登録入力端末"))
            Assert.True(IsDBNull(row("修正入力日時")))

            ' the same voucher corrected: the registration stays
            log.UpdateKF710(con, 1, 1, 3, 5)
            ' Single() also proves that the correction updated the existing row instead of adding
            ' one.
            row = db.Rows("SELECT * FROM KF710").Cast(Of DataRow).Single()
            Assert.Equal(machine, row("登録入力端末"))
            Assert.Equal(machine, row("修正入力端末"))

            ' a correction of a voucher with no stamp: inserted as corrected only
            log.UpdateKF710(con, 2, 1, 3, 6)
            ' Two rows exist now, so voucher 6 is picked out by its number.
            row = db.Rows("SELECT * FROM KF710 WHERE 伝票No = 6").Cast(Of DataRow).Single()
            Assert.True(IsDBNull(row("登録入力日時")))
            ' The unset registration terminal is an empty string, not null, unlike the
            ' registration date above.
            Assert.Equal("", row("登録入力端末"))
            Assert.Equal(machine, row("修正入力端末"))
        End Using
    End Sub

End Class
