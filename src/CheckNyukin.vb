' Decides whether the journal entry given through the properties touches a construction that needs
' a receipt total check, and shows a dialog with the figures when a balance for that construction
' would drop below zero. ShowCheckDialog drives the flow: GetCheckKbn reads the account and
' construction categories of both sides to pick the check kind, the construction and the side,
' then GetDsp sums contract amounts and receipts, adds the pending entry and stops unless a
' balance turns negative. GetDsp takes advance receipt sums from GetNyukin and the other kind's
' sums from GetDenpyoSum; both lower the total by debit amounts and raise it by credit amounts.
' All results collect in m_stcDsp, filled step by step and finally handed to the dialog.
Imports System.Windows
Imports COMLIBRARY.ComFunc.MdlCalc
Imports COMLIBRARY.Definition

Public Class CheckNyukin

    ''' <summary>
    ''' Check kind chosen by GetCheckKbn; None means ShowCheckDialog returns False without querying
    ''' amounts or opening a window.
    ''' </summary>
    Public Enum ENM_CHECK
        None = 0
        Advance = 1
        Kansei = 2
    End Enum

    ''' <summary>
    ''' Side of the pending entry that carries the checked construction: KariKata is the debit side,
    ''' KasiKata the credit side. GetDsp uses it to decide whether the entry's amount is subtracted
    ''' or added.
    ''' </summary>
    Public Enum ENM_TAISHAKU
        KariKata = 1
        KasiKata = 2
    End Enum

    ''' <summary>
    ''' Figures shown in the dialog, all built inside this class. Amounts are Long and follow the
    ''' credit-positive sign rule, so a negative CurrentBalance or Ruizan means more has been
    ''' received than contracted.
    ''' </summary>
    Public Structure DisplayData
        Public ConstructionCode As Integer
        Public CheckKbn As ENM_CHECK
        Public MonthNo As Integer
        Public Kishu As Long
        Public CurrentContractAmount As Long
        Public CurrentAmount As Long
        Public CurrentBalance As Long
        Public Gen As Long
        Public FollowingAmount As Long
        Public CumulativeAmount As Long
        Public Ruizan As Long
        Public [Date] As Integer
        Public Shohi As Decimal
        Public ContractBalance As Long
    End Structure

    '-------------------------------------------------------------------------------
    ''' <summary> Working data used by this class </summary>
    '-------------------------------------------------------------------------------
    Private m_Taishaku As ENM_TAISHAKU
    ''' <summary>
    ''' Single KF30 row loaded by SetKF30DataSet just before GetDsp reads the tax rates and their
    ''' end date from it.
    ''' </summary>
    Private m_dtbKF30 As DataTable
    ''' <summary>
    ''' Single KF02 row loaded by SetKF02DataSet; GetDsp reads only the rounding setting 処理区分端数処理
    ''' from it.
    ''' </summary>
    Private m_dtbKF02 As DataTable
    ''' <summary>
    ''' Shared working record: GetCheckKbn fills ConstructionCode and CheckKbn, GetDsp fills the
    ''' amounts, and GetDenpyoSum and GetNyukin read ConstructionCode and CheckKbn from it, so
    ''' GetCheckKbn has to run first.
    ''' </summary>
    Private m_stcDsp As DisplayData
    '-------------------------------------------------------------------------------
    ''' <summary> Arguments </summary>
    '-------------------------------------------------------------------------------
    Public Property MonthNo() As Integer
    ''' <summary>
    ''' Internal account code of the debit side; GetCheckKbn looks up its KF10 category, and a value
    ''' of 0 counts as no debit account.
    ''' </summary>
    Public Property DebitAccountCode() As Integer
    ''' <summary>
    ''' Debit amount of the pending entry; together with IsKarShohi it is subtracted from the
    ''' received total when the debit side is checked.
    ''' </summary>
    Public Property DebitAmount() As Long
    Public Property IsKarShohi() As Long
    ''' <summary>
    ''' Construction code on the debit side, looked up in KF22 and used as the checked construction
    ''' when the debit side qualifies.
    ''' </summary>
    Public Property DebitConstructionCode() As Integer
    ''' <summary>
    ''' Internal account code of the credit side; a value of 0 lets a debit element 7 account
    ''' qualify even though the credit side has no element 9 account.
    ''' </summary>
    Public Property CreditAccountCode() As Integer
    ''' <summary>
    ''' Credit amount of the pending entry; together with IsKasShohi it is added to the received
    ''' total when the credit side is checked.
    ''' </summary>
    Public Property CreditAmount() As Long
    Public Property IsKasShohi() As Long
    Public Property CreditConstructionCode() As Integer
    ''' <summary>
    ''' Slip date as an integer; GetDsp stores it in the display data and compares it with the KF30
    ''' end date to choose the tax rate.
    ''' </summary>
    Public Property IsDenpYmd() As Integer
    ''' <summary>
    ''' Window set as the dialog's owner.
    ''' </summary>
    Public Property IsOwner() As Window

    '-------------------------------------------------------------------------------
    ''' <summary> Shows the total amount check dialog when a check is required </summary>
    '-------------------------------------------------------------------------------
    Public Function ShowCheckDialog() As Boolean

        ' Created only when a check is needed and GetDsp found a negative balance.
        Dim mobjWnd As wndCheckNyukin

        Try
            ' Stored first so the dialog receives the month even though GetDsp reads the MonthNo
            ' property directly.
            m_stcDsp.MonthNo = MonthNo
            '-----------------------------------------------------------------------
            'Get the check category
            '-----------------------------------------------------------------------
            GetCheckKbn()

            ' GetCheckKbn has set CheckKbn, ConstructionCode and m_Taishaku by now; GetDsp depends
            ' on all three.
            Select Case m_stcDsp.CheckKbn
                '-------------------------------------------------------------------
                'No check
                '-------------------------------------------------------------------
                Case ENM_CHECK.None
                    Return False
                '-------------------------------------------------------------------
                'Check required
                '-------------------------------------------------------------------
                Case Else
                    '-------------------------------------------------------------------
                    'Get the display data
                    '-------------------------------------------------------------------
                    If GetDsp() = False Then
                        ' False from GetDsp means both balances are zero or more, so no dialog is
                        ' shown and the caller gets False as in the no-check case.
                        Return False
                    End If

                    '---------------------------------------------------------------
                    'Show the total amount check dialog
                    '---------------------------------------------------------------
                    mobjWnd = New wndCheckNyukin With {
                        .IsStcDsp = m_stcDsp,
                        .Owner = IsOwner
                    }

                    ' The dialog's result becomes the result of this method, so the caller learns
                    ' what the user chose only when a check actually ran.
                    Return mobjWnd.ShowDialog()
            End Select

        Catch ex As Exception
            ' Any exception from the database reads or the dialog is reported here and treated as
            ' no check, so the caller only ever sees True or False.
            DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

    End Function

    '-------------------------------------------------------------------------------
    ''' <summary> Check category </summary>
    '-------------------------------------------------------------------------------
    Private Sub GetCheckKbn()
        ' Element category (from KF10) and contract category (from KF22) for each side; the KF10
        ' lookups go through the ConnectionStringKei connection, the KF22 lookups through
        ' ConnectionStringCom.
        Dim intKarCtl As Integer
        Dim intKasCtl As Integer
        Dim intKarKeiyaku As Integer
        Dim intKasKeiyaku As Integer
        Dim strSql As String

        ' Reset first so that any path falling through every rule leaves the kind at None and
        ' ShowCheckDialog returns False.
        m_stcDsp.CheckKbn = ENM_CHECK.None

        Using mobjKF As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
            Using mobjKK As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
                '-----------------------------------------------------------------------
                'Get the construction element category of the debit and credit side
                '-----------------------------------------------------------------------
                strSql = String.Format("SELECT 工事要素区分 FROM KF10 WHERE 内部科目コード={0}", DebitAccountCode)
                ' Each lookup goes through CnvCInt with 0 as its second argument, and 0 matches
                ' none of the values 7, 9 or 1 tested below.
                intKarCtl = CnvCInt(mobjKK.ExecuteScaler(strSql), 0)
                strSql = String.Format("SELECT 契約区分 FROM KF22 WHERE 工事コード={0}", DebitConstructionCode)
                intKarKeiyaku = CnvCInt(mobjKF.ExecuteScaler(strSql), 0)
                strSql = String.Format("SELECT 工事要素区分 FROM KF10 WHERE 内部科目コード={0}", CreditAccountCode)
                intKasCtl = CnvCInt(mobjKK.ExecuteScaler(strSql), 0)
                strSql = String.Format("SELECT 契約区分 FROM KF22 WHERE 工事コード={0}", CreditConstructionCode)
                intKasKeiyaku = CnvCInt(mobjKF.ExecuteScaler(strSql), 0)

                '-----------------------------------------------------------------------
                'Decide the check category
                '-----------------------------------------------------------------------
                If intKarCtl = 7 Then
                    ' The first matching rule wins: debit before credit, and advance (element 7)
                    ' before completion (element 9). An element 7 side is skipped when the other
                    ' side is an element 9 account, as in GetDenpyoSum: such entries net to zero.
                    ' Only contract category 1 qualifies.
                    If intKasCtl <> 9 OrElse CreditAccountCode = 0 Then
                        ' Trace: debit element 7 with contract 1 and credit element 3 sets Advance
                        ' on the debit construction; debit element 7 with credit element 9 (credit
                        ' code not 0) skips both advance rules and, if the credit contract is 1,
                        ' ends in the last rule as Kansei on the credit side.
                        If intKarKeiyaku = 1 Then
                            m_stcDsp.ConstructionCode = DebitConstructionCode
                            m_stcDsp.CheckKbn = ENM_CHECK.Advance
                            m_Taishaku = ENM_TAISHAKU.KariKata
                            Return
                        End If
                    End If
                End If

                ' Mirror of the debit rule for the credit side, reached only when the debit side
                ' did not qualify for an advance check.
                If intKasCtl = 7 Then
                    If intKarCtl <> 9 OrElse DebitAccountCode = 0 Then
                        If intKasKeiyaku = 1 Then
                            m_stcDsp.ConstructionCode = CreditConstructionCode
                            m_stcDsp.CheckKbn = ENM_CHECK.Advance
                            m_Taishaku = ENM_TAISHAKU.KasiKata
                            Return
                        End If
                    End If
                End If

                ' Completion rules apply whatever the other side's category is; debit is tried
                ' before credit, so when both sides are element 9 with contract 1 the debit
                ' construction is checked.
                If intKarCtl = 9 Then
                    If intKarKeiyaku = 1 Then
                        m_stcDsp.ConstructionCode = DebitConstructionCode
                        m_stcDsp.CheckKbn = ENM_CHECK.Kansei
                        m_Taishaku = ENM_TAISHAKU.KariKata
                        Return
                    End If
                End If

                ' Last rule; if its contract test fails, CheckKbn stays None from the reset at the
                ' top.
                If intKasCtl = 9 Then
                    If intKasKeiyaku = 1 Then
                        m_stcDsp.ConstructionCode = CreditConstructionCode

                        m_stcDsp.CheckKbn = ENM_CHECK.Kansei
                        m_Taishaku = ENM_TAISHAKU.KasiKata
                    End If
                End If
            End Using
        End Using
    End Sub

    '-------------------------------------------------------------------------------
    ''' <summary> Gets the display data </summary>
    '-------------------------------------------------------------------------------
    Private Function GetDsp() As Boolean
        Dim strSql As String
        Dim objSql As New Text.StringBuilder
        Dim intkbn As Integer

        ' Queries for contract amounts and receipt sums go through the ConstructionCode of
        ' m_stcDsp, so GetCheckKbn must have run earlier.
        Using mobjKF As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
            Using mobjKK As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
                '-----------------------------------------------------------------------
                'Opening contract amount
                '-----------------------------------------------------------------------
                strSql = String.Format("SELECT SUM(請負金+消費税) AS 金額 FROM KF25 WHERE 工事コード={0} AND 登録月数=0", m_stcDsp.ConstructionCode)
                ' Registrations with month 0 form the opening amount; months 1 to MonthNo form
                ' CurrentContractAmount, and later months up to 19 feed FollowingAmount further
                ' down.
                m_stcDsp.Kishu = CnvCLng(mobjKK.ExecuteScaler(strSql), 0)

                '-----------------------------------------------------------------------
                'Contract amount up to the month
                '-----------------------------------------------------------------------
                strSql = String.Format("SELECT SUM(請負金+消費税) AS 金額 FROM KF25 WHERE 工事コード={0} AND 登録月数 BETWEEN 1 AND {1}", m_stcDsp.ConstructionCode, MonthNo)
                ' SUM over no rows goes through CnvCLng with 0 as its second argument, and a
                ' construction with no registrations in the range adds 0 to the balances.
                m_stcDsp.CurrentContractAmount = CnvCLng(mobjKK.ExecuteScaler(strSql), 0)

                With m_stcDsp
                    '-----------------------------------------------------------------------
                    'Amount received in the period
                    '-----------------------------------------------------------------------
                    If .CheckKbn = ENM_CHECK.Advance Then
                        objSql.AppendLine("SELECT")
                        objSql.AppendLine(" SUM(KF80.借方) AS 借方")
                        objSql.AppendLine(",SUM(KF80.貸方) AS 貸方")
                        objSql.AppendLine("FROM KF80 LEFT JOIN KF10 ON KF10.内部科目コード = KF80.内部科目コード")
                        objSql.AppendLine("WHERE KF10.工事要素区分 IN (7,8)")
                        objSql.AppendFormat("  AND KF80.工事コード={0}", .ConstructionCode)

                        ' The WHERE test on KF10 drops KF80 rows with no KF10 match, so the LEFT
                        ' JOIN acts like an inner join; the aggregate returns one row.
                        For Each objRow As DataRow In mobjKK.GetDataTable(objSql.ToString).Rows
                            .CurrentAmount -= CnvCLng(objRow.Item("借方"), 0)
                            .CurrentAmount += CnvCLng(objRow.Item("貸方"), 0)
                        Next

                        ' Second pass over KF80 adds the 未成 columns for element 7 only, while the
                        ' first pass covered elements 7 and 8.
                        objSql.Clear()
                        objSql.AppendLine("SELECT")
                        objSql.AppendLine(" SUM(KF80.借方未成) AS 借方未成")
                        objSql.AppendLine(",SUM(KF80.貸方未成) AS 貸方未成")
                        objSql.AppendLine("FROM KF80 LEFT JOIN KF10 ON KF10.内部科目コード = KF80.内部科目コード")
                        objSql.AppendLine("WHERE KF10.工事要素区分 IN (7)")
                        objSql.AppendFormat("  AND KF80.工事コード={0}", .ConstructionCode)

                        For Each objRow As DataRow In mobjKK.GetDataTable(objSql.ToString).Rows
                            .CurrentAmount -= CnvCLng(objRow.Item("借方未成"), 0)
                            .CurrentAmount += CnvCLng(objRow.Item("貸方未成"), 0)
                        Next
                        ' Posted slips from month 1 through the check month, summed by GetNyukin
                        ' with the same sign rule.
                        .CurrentAmount += GetNyukin(1, MonthNo)
                    Else
                        ' The query text keeps {0} and {1} as placeholders and is filled by
                        ' String.Format after it is built, so the braces must stay literal while
                        ' appending.
                        objSql.AppendLine("SELECT")
                        If .CheckKbn = ENM_CHECK.Advance Then
                            intkbn = 4
                            objSql.AppendLine(" SUM((貸方 - 借方) + (貸方未成 - 借方未成)) AS 金額")
                        Else
                            intkbn = 5
                            objSql.AppendLine(" SUM(貸方 - 借方 + 消費税) AS 金額")
                        End If
                        objSql.AppendLine("FROM KF80")
                        objSql.AppendLine("INNER JOIN KF10 ON KF10.内部科目コード = KF80.内部科目コード")
                        objSql.AppendLine("              AND KF10.工事入力区分   = {0}")
                        objSql.AppendLine("WHERE KF80.工事コード={1}")

                        ' Here CheckKbn is not Advance, so intkbn is 5 and the sum includes the
                        ' 消費税 column of KF80.
                        strSql = String.Format(objSql.ToString, intkbn, .ConstructionCode)
                        For Each objRow As DataRow In mobjKK.GetDataTable(strSql).Rows
                            .CurrentAmount += CnvCLng(objRow.Item("金額"), 0)
                        Next

                        ' Slips from month 1 through the check month for this construction, summed
                        ' by GetDenpyoSum with debit negative and credit positive.
                        .CurrentAmount += GetDenpyoSum(1, MonthNo)
                    End If

                    ' The pending entry is counted before the balance test, following the same
                    ' sign rule: a debit-side entry lowers the received total, a credit-side entry
                    ' raises it.
                    If m_Taishaku = ENM_TAISHAKU.KariKata Then
                        .CurrentAmount -= DebitAmount + IsKarShohi
                    Else
                        .CurrentAmount += CreditAmount + IsKasShohi
                    End If

                    '-----------------------------------------------------------------------
                    'Balance at the end of the month
                    '-----------------------------------------------------------------------
                    .CurrentBalance = .Kishu + .CurrentContractAmount - .CurrentAmount

                    ' Gen is the contract total up to the month, the same base CurrentBalance is
                    ' taken from, and it also starts Ruizan.
                    .Gen = (.Kishu + .CurrentContractAmount)
                    '-----------------------------------------------------------------------
                    'Following months
                    '-----------------------------------------------------------------------
                    If MonthNo < 19 Then
                        ' Registrations after the check month through month 19, so Gen plus
                        ' FollowingAmount covers months 0 to 19.
                        strSql = String.Format("SELECT SUM(請負金+消費税) AS 金額 FROM KF25 WHERE 工事コード={0} AND 登録月数 BETWEEN {1} AND 19", .ConstructionCode, MonthNo + 1)
                        .FollowingAmount = CnvCLng(mobjKK.ExecuteScaler(strSql), 0)
                        If .CheckKbn = ENM_CHECK.Advance Then
                            .CumulativeAmount = .CurrentAmount + GetNyukin(MonthNo + 1, 19)
                        Else
                            .CumulativeAmount = .CurrentAmount + GetDenpyoSum(MonthNo + 1, 19)
                        End If
                    Else
                        ' With no following months the cumulative receipts equal the receipts so
                        ' far.
                        .CumulativeAmount = .CurrentAmount
                    End If

                    '-----------------------------------------------------------------------
                    'Cumulative balance
                    '-----------------------------------------------------------------------
                    .Ruizan = .Gen + .FollowingAmount - .CumulativeAmount

                    '-----------------------------------------------------------------------
                    'End when both balances are zero or more
                    '-----------------------------------------------------------------------
                    If .CurrentBalance >= 0 AndAlso .Ruizan >= 0 Then
                        ' Trace: opening 1,000,000, contract so far 500,000 and received 1,600,000
                        ' give CurrentBalance -100,000, so the method goes on to fill the dialog
                        ' data instead of returning here.
                        Return False
                    End If
                End With

                '-----------------------------------------------------------------------
                'Receipt amount for the check data
                '-----------------------------------------------------------------------
                Dim longZan As Long = 0
                ' Whole tax rate read from KF30; the tax formula below divides by 1000 plus this
                ' rate.
                Dim intZeirit As Integer = 0
                Dim curZei As Decimal = 0
                With m_stcDsp
                    .Date = IsDenpYmd
                    longZan = 0
                    curZei = 0
                    ' Takes the lower of the two balances and negates it; at least one is negative
                    ' here. Trace: CurrentBalance -500 and Ruizan -200 give longZan 500;
                    ' CurrentBalance 300 and Ruizan -200 give 200.
                    If .CurrentBalance < .Ruizan Then
                        longZan = (.CurrentBalance * -1)
                    Else
                        longZan = (.Ruizan * -1)
                    End If

                    SetKF02DataSet()
                    SetKF30DataSet()
                    ' Both loaders catch their own errors and return a Boolean; the rate is read
                    ' from the first KF30 row, using the first rate while the slip date is on or
                    ' before 消費税率１適用終了日 and the second rate after it.
                    If IsDenpYmd <= CnvCInt(m_dtbKF30.Rows(0).Item("消費税率１適用終了日"), 0) Then
                        intZeirit = CnvCInt(m_dtbKF30.Rows(0).Item("消費税率１税率１率"), 0)
                    Else
                        intZeirit = CnvCInt(m_dtbKF30.Rows(0).Item("消費税率２税率１率"), 0)
                    End If
                    ' Takes the tax part out of a tax-included amount. Trace: longZan 11,000 with
                    ' rate 100 gives 1,100,000 / 1,100 = 1,000.
                    curZei = CnvCDec((longZan * intZeirit) / (1000 + intZeirit), 0)
                    ' KF02 setting 1, 2 or 3 picks rounding Up, Cut or Down to 0 digits; any other
                    ' value leaves Shohi as it was, which is 0 on a new instance.
                    Select Case CnvCInt(m_dtbKF02.Rows(0).Item("処理区分端数処理"), 0)
                        Case 1
                            .Shohi = RoundEx(curZei, ENM_ROUND_MODE.Fix, ENM_ROUND_TYPE.Up, 0)
                        Case 2
                            .Shohi = RoundEx(curZei, ENM_ROUND_MODE.Fix, ENM_ROUND_TYPE.Cut, 0)
                        Case 3
                            .Shohi = RoundEx(curZei, ENM_ROUND_MODE.Fix, ENM_ROUND_TYPE.Down, 0)
                    End Select
                    ' Continuing the trace, 11,000 minus tax 1,000 leaves a ContractBalance of
                    ' 10,000.
                    .ContractBalance = longZan - CLng(.Shohi)
                End With
            End Using
        End Using

        ' True tells ShowCheckDialog that m_stcDsp holds complete dialog data.
        Return True
    End Function

    '-------------------------------------------------------------------------------
    ''' <summary> Sums the slip amounts of the construction in the given months </summary>
    '-------------------------------------------------------------------------------
    Private Function GetDenpyoSum(ByVal p_intMonFrom As Integer, ByVal p_intMonTo As Integer) As Long
        Dim strSql As String
        Dim objSql As New Text.StringBuilder

        ' Result is built from four queries: KF71 amounts subtracted, KF72 amounts added, KF76
        ' debit side subtracted and KF76 credit side added, each including both tax columns.
        Dim longRVal As Long = 0
        Using mobjKK As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
            objSql.AppendLine("SELECT")
            objSql.AppendLine("SUM(KF71.金額 + KF71.内税消費税 + KF71.外税消費税) AS 金額")
            ' Advance branch keeps rows whose account has 工事入力区分 4 and whose other account is
            ' either 0 or a KF10 account not in element 9; a nonzero other account missing from
            ' KF10 leaves B null and drops the row.
            If m_stcDsp.CheckKbn = ENM_CHECK.Advance Then
                objSql.AppendLine("FROM (KF71")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF71.科目コード)")
                objSql.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF71.未払科目コード")
                objSql.AppendLine("WHERE KF71.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF71.工事コード = {2}")
                objSql.AppendLine("  AND KF71.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事入力区分 = {3}")
                objSql.AppendLine("  AND ((B.工事要素区分 IS NOT NULL AND B.工事要素区分 <> {4}) OR KF71.未払科目コード = 0)")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, _
                                       4, 9)
            Else
                ' Completion branch keeps only rows whose own account is in element 9, whatever
                ' the other account is.
                objSql.AppendLine("FROM KF71")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF71.科目コード")
                objSql.AppendLine("WHERE KF71.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF71.工事コード = {2}")
                objSql.AppendLine("  AND KF71.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事要素区分 = {3}")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, 9)
            End If
            ' One aggregate row; an empty month range gives SUM null, which enters CnvCLng with 0
            ' as its second argument.
            For Each objRow As DataRow In mobjKK.GetDataTable(strSql).Rows
                longRVal -= CnvCLng(objRow.Item("金額"), 0)

            Next


            ' The builder is cleared before each new query because the same StringBuilder and
            ' placeholder numbering are reused.
            objSql.Clear()
            objSql.AppendLine("SELECT")
            objSql.AppendLine("SUM(KF72.金額 + KF72.内税消費税 + KF72.外税消費税) AS 金額")
            If m_stcDsp.CheckKbn = ENM_CHECK.Advance Then
                objSql.AppendLine("FROM (KF72")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF72.科目コード)")
                objSql.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF72.未払科目コード")
                objSql.AppendLine("WHERE KF72.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF72.工事コード = {2}")
                objSql.AppendLine("  AND KF72.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事入力区分 = {3}")
                objSql.AppendLine("  AND ((B.工事要素区分 IS NOT NULL AND B.工事要素区分 <> {4}) OR KF72.未払科目コード = 0)")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, _
                                       4, 9)
            Else
                objSql.AppendLine("FROM KF72")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF72.科目コード")
                objSql.AppendLine("WHERE KF72.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF72.工事コード = {2}")
                objSql.AppendLine("  AND KF72.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事要素区分 = {3}")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, 9)
            End If
            For Each objRow As DataRow In mobjKK.GetDataTable(strSql).Rows
                longRVal += CnvCLng(objRow.Item("金額"), 0)
            Next


            ' KF76 rows are matched on their debit construction and debit account here, and on the
            ' credit ones in the next query, so a row with both sides on this construction counts
            ' in both.
            objSql.Clear()
            objSql.AppendLine("SELECT")
            objSql.AppendLine("SUM(KF76.借方金額 + KF76.借方内税消費税 + KF76.借方外税消費税) AS 金額")
            If m_stcDsp.CheckKbn = ENM_CHECK.Advance Then
                objSql.AppendLine("FROM (KF76")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF76.借方科目コード)")
                objSql.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF76.貸方科目コード")
                objSql.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF76.借方工事コード = {2}")
                objSql.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事入力区分 = {3}")
                objSql.AppendLine("  AND ((B.工事要素区分 IS NOT NULL AND B.工事要素区分 <> {4}) OR KF76.貸方科目コード = 0)")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, _
                                       4, 9)
            Else
                objSql.AppendLine("FROM KF76")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF76.借方科目コード")
                objSql.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF76.借方工事コード = {2}")
                objSql.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事要素区分 = {3}")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, 9)
            End If
            ' Debit-side amounts of KF76 lower the total, matching the KF71 rule above.
            For Each objRow As DataRow In mobjKK.GetDataTable(strSql).Rows
                longRVal -= CnvCLng(objRow.Item("金額"), 0)

            Next


            ' The credit-side KF76 query swaps the roles: A is the credit account and B the debit
            ' account used for the element 9 test.
            objSql.Clear()
            objSql.AppendLine("SELECT")
            objSql.AppendLine("SUM(KF76.貸方金額 + KF76.貸方内税消費税 + KF76.貸方外税消費税) AS 金額")
            If m_stcDsp.CheckKbn = ENM_CHECK.Advance Then
                objSql.AppendLine("FROM (KF76")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF76.貸方科目コード)")
                objSql.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF76.借方科目コード")
                objSql.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF76.貸方工事コード = {2}")
                objSql.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事入力区分 = {3}")
                objSql.AppendLine("  AND ((B.工事要素区分 IS NOT NULL AND B.工事要素区分 <> {4}) OR KF76.借方科目コード = 0)")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, _
                                       4, 9)
            Else
                objSql.AppendLine("FROM KF76")
                objSql.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF76.貸方科目コード")
                objSql.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
                objSql.AppendLine("  AND KF76.貸方工事コード = {2}")
                objSql.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
                objSql.AppendLine("  AND A.工事要素区分 = {3}")
                strSql = String.Format(objSql.ToString, p_intMonFrom, p_intMonTo, m_stcDsp.ConstructionCode, 9)
            End If
            For Each objRow As DataRow In mobjKK.GetDataTable(strSql).Rows
                longRVal += CnvCLng(objRow.Item("金額"), 0)
            Next
        End Using

        ' Net of the four sums, with credit amounts positive; GetDsp adds it to CurrentAmount and
        ' to CumulativeAmount.
        Return longRVal
    End Function


    '-------------------------------------------------------------------------------
    ''' <summary> Sums the advance receipts of the construction in the given months </summary>
    '-------------------------------------------------------------------------------
    Private Function GetNyukin(ByVal p_intMonFrom As Integer, ByVal p_intMonTo As Integer) As Long
        Dim strSql As String
        Dim objSql As New Text.StringBuilder

        ' Unlike GetDenpyoSum, the rows are fetched one by one and signed in code, since the sign
        ' depends on the row's side and on both accounts' element categories.
        Dim longRVal As Long = 0
        Using mobjKK As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
            ' Four selects joined by UNION ALL, each tagged 1 for a debit-side row or 2 for a
            ' credit-side row in 明細貸借区分; UNION ALL keeps equal rows from different tables.
            objSql.AppendLine("SELECT")
            objSql.AppendLine(" (KF71.金額 + KF71.内税消費税 + KF71.外税消費税) AS 金額")
            objSql.AppendLine(",1                   AS 明細貸借区分")
            objSql.AppendLine(",A.工事要素区分      AS 工事要素区分")
            objSql.AppendLine(",B.工事要素区分      AS 相手工事要素区分")
            objSql.AppendLine("FROM KF71")
            objSql.AppendLine("LEFT JOIN KF10 AS A ON (KF71.科目コード     = A.内部科目コード)")
            objSql.AppendLine("LEFT JOIN KF10 AS B ON (KF71.未払科目コード = B.内部科目コード)")
            objSql.AppendLine("WHERE KF71.工事コード = {0}")
            ' The WHERE test on A drops rows whose own account is missing from KF10, while B stays
            ' optional and a missing other account reads as element 0 in the loop.
            objSql.AppendLine("  AND A.工事入力区分  = 4")
            objSql.AppendLine("  AND 月数 BETWEEN {1} AND {2} AND KF71.削除ＦＬＧ IN (1, 2)")
            objSql.AppendLine("UNION ALL SELECT")
            objSql.AppendLine(" (KF72.金額 + KF72.内税消費税 + KF72.外税消費税) AS 金額")
            objSql.AppendLine(",2                   AS 明細貸借区分")
            objSql.AppendLine(",A.工事要素区分      AS 工事要素区分")
            objSql.AppendLine(",B.工事要素区分      AS 相手工事要素区分")
            objSql.AppendLine("FROM KF72")
            objSql.AppendLine("LEFT JOIN KF10 AS A ON (KF72.科目コード     = A.内部科目コード)")
            objSql.AppendLine("LEFT JOIN KF10 AS B ON (KF72.未払科目コード = B.内部科目コード)")
            objSql.AppendLine("WHERE KF72.工事コード = {0}")
            objSql.AppendLine("  AND A.工事入力区分  = 4")
            objSql.AppendLine("  AND 月数 BETWEEN {1} AND {2} AND KF72.削除ＦＬＧ IN (1, 2)")
            objSql.AppendLine("UNION ALL SELECT")
            objSql.AppendLine(" (KF76.借方金額 + KF76.借方外税消費税 + KF76.借方内税消費税) AS 金額")
            objSql.AppendLine(",1                   AS 明細貸借区分")
            objSql.AppendLine(",A.工事要素区分      AS 工事要素区分")
            objSql.AppendLine(",B.工事要素区分      AS 相手工事要素区分")
            objSql.AppendLine("FROM KF76")
            objSql.AppendLine("LEFT JOIN KF10 AS A ON (KF76.借方科目コード = A.内部科目コード)")
            objSql.AppendLine("LEFT JOIN KF10 AS B ON (KF76.貸方科目コード = B.内部科目コード)")
            objSql.AppendLine("WHERE KF76.借方工事コード = {0}")
            objSql.AppendLine("  AND A.工事入力区分  = 4")
            objSql.AppendLine("  AND 月数 BETWEEN {1} AND {2} AND KF76.削除FLG IN (1, 2)")
            objSql.AppendLine("UNION ALL SELECT")
            objSql.AppendLine(" (KF76.貸方金額 + KF76.貸方外税消費税 + KF76.貸方内税消費税) AS 金額")
            objSql.AppendLine(",2                   AS 明細貸借区分")
            objSql.AppendLine(",A.工事要素区分      AS 工事要素区分")
            objSql.AppendLine(",B.工事要素区分      AS 相手工事要素区分")
            objSql.AppendLine("FROM KF76")
            objSql.AppendLine("LEFT JOIN KF10 AS A ON (KF76.貸方科目コード = A.内部科目コード)")
            objSql.AppendLine("LEFT JOIN KF10 AS B ON (KF76.借方科目コード = B.内部科目コード)")
            objSql.AppendLine("WHERE KF76.貸方工事コード = {0}")
            objSql.AppendLine("  AND A.工事入力区分  = 4")
            objSql.AppendLine("  AND 月数 BETWEEN {1} AND {2} AND KF76.削除FLG IN (1, 2)")
            ' Placeholder order here is construction first, then the month range, unlike
            ' GetDenpyoSum.
            strSql = String.Format(objSql.ToString, m_stcDsp.ConstructionCode, p_intMonFrom, p_intMonTo)
            Dim longKgk As Long
            Dim intKbn As Integer
            Dim intKjk As Integer
            Dim intAKjk As Integer

            ' Each row is signed by side: debit rows subtract, credit rows add, and only element 7
            ' and element 8 accounts count.
            For Each objRow As DataRow In mobjKK.GetDataTable(strSql).Rows
                longKgk = CnvCLng(objRow.Item("金額"), 0)
                intKbn = CnvCInt(objRow.Item("明細貸借区分"), 0)
                intKjk = CnvCInt(objRow.Item("工事要素区分"), 0)
                ' A null other-account category becomes 0, which counts as not 9.
                intAKjk = CnvCInt(objRow.Item("相手工事要素区分"), 0)

                '-----------------------------------------------------------------------
                'Counter element is not 9
                '-----------------------------------------------------------------------
                If intAKjk <> 9 Then
                    '-------------------------------------------------------------------
                    'Element 8
                    '-------------------------------------------------------------------
                    If intKjk = 8 Then
                        ' Element 8 rows count only when the other account is not element 9.
                        If intKbn = 1 Then
                            longRVal -= longKgk
                        Else
                            longRVal += longKgk
                        End If
                    End If
                Else
                    '-----------------------------------------------------------------------
                    'Counter element 9 with element 7
                    '-----------------------------------------------------------------------
                    If intKjk = 7 Then
                        ' Trace: a credit row of 1,000 on element 7 with an element 9 other
                        ' account first takes -1,000 here and then +1,000 below, netting to 0, so
                        ' such rows leave the result unchanged.
                        If intKbn = 1 Then
                            longRVal += longKgk
                        Else
                            longRVal -= longKgk
                        End If
                    End If
                End If

                '-----------------------------------------------------------------------
                'Element 7
                '-----------------------------------------------------------------------
                If intKjk = 7 Then
                    ' Element 7 rows whose other account is not element 9 follow the plain sign
                    ' rule: a debit row of 1,000 gives -1,000.
                    If intKbn = 1 Then
                        longRVal -= longKgk
                    Else
                        longRVal += longKgk
                    End If
                End If
            Next
        End Using

        ' Net advance receipts for the month range, positive when credits outweigh debits.
        Return longRVal
    End Function

    '-------------------------------------------------------------------------------
    ''' <summary> Loads KF30 </summary>
    '-------------------------------------------------------------------------------
    Private Function SetKF30DataSet() As Boolean

        Dim strSql As String = String.Empty

        Try

            Using mobjKC As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
                ' Reads the single control row identified by CkrCmn.KrsEnm.KRS.ZEICTLID.
                strSql = "SELECT * FROM KF30 WHERE ID=" & CkrCmn.KrsEnm.KRS.ZEICTLID
                m_dtbKF30 = mobjKC.GetTableSchema(strSql, True)
                ' An empty result is turned into an exception so it is reported through the same
                ' catch as a database failure.
                If m_dtbKF30.Rows.Count = 0 Then
                    Throw New Exception("消費税コントロール[KF30]が読み込めません。")
                End If
            End Using

        Catch ex As Exception
            ' The error is shown here and False returned; the caller keeps going, so m_dtbKF30
            ' holds whatever the last assignment left in it.
            DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

        Return True

    End Function

    '-------------------------------------------------------------------------------
    ''' <summary> Loads KF02 </summary>
    '-------------------------------------------------------------------------------
    Private Function SetKF02DataSet() As Boolean

        Dim strSql As String = String.Empty

        Try

            Using mobjKC As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
                ' Reads the single accounting control row identified by
                ' ElrezoDefinition.KEIRI_CTLID.
                strSql = "SELECT * FROM KF02 WHERE ID=" & ElrezoDefinition.KEIRI_CTLID
                m_dtbKF02 = mobjKC.GetTableSchema(strSql, True)
                If m_dtbKF02.Rows.Count = 0 Then
                    Throw New Exception("経理コントロール[KF02]が読み込めません。")
                End If
            End Using

        Catch ex As Exception
            ' Reported and returned as False like SetKF30DataSet; GetDsp reads m_dtbKF02.Rows(0)
            ' right after this call.
            DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

        Return True

    End Function

End Class
