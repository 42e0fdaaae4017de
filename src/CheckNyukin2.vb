' Decides whether a journal entry that touches an advance-receipt account (工事要素区分 8) on a project
' whose 契約区分 is 1 leaves that project's deposit balance negative, and if so shows wndCheckNyukin2.
' CheckNyukin is the entry point and must be called after the debit/credit codes, amounts, tax
' amounts, month number and owner window are set. It runs GetCheckKbn, which picks the side and
' project, then GetDsp, which totals the project's figures through GetDenpyoSum and GetDenpyoSum2.
' All results pass between these methods through the private m_stcDsp structure and the m_Taishaku
' side flag, so GetCheckKbn must run before GetDsp.
Option Explicit On
Option Strict On

Imports COMLIBRARY

''' <summary>
''' The private fields m_Taishaku and m_stcDsp are not cleared between calls, so the side and
''' project code stay from the last successful classification; CheckNyukin only reads them after
''' GetCheckKbn has set CheckKbn to AdvanceReceipt.
''' </summary>
Public Class CheckNyukin2

    ''' <summary>
    ''' 対象となる入力項目の貸借
    ''' </summary>
    Private m_Taishaku As ENM_TAISHAKU

    ''' <summary>
    ''' 計算された入金額などを格納
    ''' </summary>
    Private m_stcDsp As CheckDisplayState

#Region "区分定義"

    ''' <summary>
    ''' 対象となる入力項目の貸借
    ''' </summary>
    Public Enum ENM_TAISHAKU
        ''' <summary>
        ''' Set by GetCheckKbn and read by GetDsp: KariKata (1) makes the entry's debit amount and
        ''' tax be subtracted from the month's deposit total, and KasiKata (implicitly 2) makes the
        ''' credit amount and tax be added.
        ''' </summary>
        KariKata = 1
        KasiKata
    End Enum

    ''' <summary>
    ''' 出力データ区分 (前受、完成)
    ''' </summary>
    Public Enum ENM_CHECK
        None = 0
        AdvanceReceipt = 1
        Kansei
    End Enum

    ''' <summary>
    ''' 出力項目
    ''' </summary>
    Public Structure CheckDisplayState
        ''' <summary>工事CD</summary>
        Public ProjectCode As Integer
        ''' <summary>前受、完成 判定区分</summary>
        Public CheckKbn As ENM_CHECK
        ''' <summary>当月番号</summary>
        Public MonthNumber As Integer
        ''' <summary>前受金</summary>
        Public Kishu As Long
        ''' <summary>前期末入金残</summary>
        Public Kishu2 As Long
        ''' <summary>当月入金額</summary>
        Public DepositTotal As Long
        ''' <summary>当月入金残額</summary>
        Public DepositBalance As Long
        ''' <summary>完成債権額</summary>
        Public Kansei As Long
    End Structure

#End Region

    ''' <summary>
    ''' 当月番号
    ''' </summary>
    Private _MonthNumber As Integer
    ''' <summary>
    ''' Used both as the current month copied into the display structure and as the upper bound of
    ''' the month ranges summed in GetDsp.
    ''' </summary>
    Public Property MonthNumber() As Integer
        Get
            Return _MonthNumber
        End Get
        Set(ByVal value As Integer)
            _MonthNumber = value
        End Set
    End Property

    ''' <summary>
    ''' 借方科目CD
    ''' </summary>
    Private _DebitAccountCode As Integer
    Public Property DebitAccountCode() As Integer
        Get
            Return _DebitAccountCode
        End Get
        Set(ByVal value As Integer)
            _DebitAccountCode = value
        End Set
    End Property

    ''' <summary>
    ''' 借方金額
    ''' </summary>
    Private _DebitAmount As Long
    Public Property DebitAmount() As Long
        Get
            Return _DebitAmount
        End Get
        Set(ByVal value As Long)
            _DebitAmount = value
        End Set
    End Property

    ''' <summary>
    ''' 借方消費税額
    ''' </summary>
    Private _IsKarShohi As Long
    ''' <summary>
    ''' Added to DebitAmount only when the debit side is the one selected.
    ''' </summary>
    Public Property IsKarShohi() As Long
        Get
            Return _IsKarShohi
        End Get
        Set(ByVal value As Long)
            _IsKarShohi = value
        End Set
    End Property

    ''' <summary>
    ''' 借方工事CD
    ''' </summary>
    Private _DebitProjectCode As Integer
    Public Property DebitProjectCode() As Integer
        Get
            Return _DebitProjectCode
        End Get
        Set(ByVal value As Integer)
            _DebitProjectCode = value
        End Set
    End Property

    ''' <summary>
    ''' 貸方科目CD
    ''' </summary>
    Private _CreditAccountCode As Integer
    Public Property CreditAccountCode() As Integer
        Get
            Return _CreditAccountCode
        End Get
        Set(ByVal value As Integer)
            _CreditAccountCode = value
        End Set
    End Property

    ''' <summary>
    ''' 貸方金額
    ''' </summary>
    Private _CreditAmount As Long
    Public Property CreditAmount() As Long
        Get
            Return _CreditAmount
        End Get
        Set(ByVal value As Long)
            _CreditAmount = value
        End Set
    End Property

    ''' <summary>
    ''' 貸方消費税額
    ''' </summary>
    Private _IsKasShohi As Long
    ''' <summary>
    ''' Added to CreditAmount only when the credit side is the one selected.
    ''' </summary>
    Public Property IsKasShohi() As Long
        Get
            Return _IsKasShohi
        End Get
        Set(ByVal value As Long)
            _IsKasShohi = value
        End Set
    End Property

    ''' <summary>
    ''' 貸方工事CD
    ''' </summary>
    Private _CreditProjectCode As Integer
    Public Property CreditProjectCode() As Integer
        Get
            Return _CreditProjectCode
        End Get
        Set(ByVal value As Integer)
            _CreditProjectCode = value
        End Set
    End Property

    ''' <summary>
    ''' 伝票日付（年月日）
    ''' </summary>
    Private _IsDenpYmd As Integer
    Public Property IsDenpYmd() As Integer
        Get
            Return _IsDenpYmd
        End Get
        Set(ByVal value As Integer)
            _IsDenpYmd = value
        End Set
    End Property

    ''' <summary>
    ''' 親ウィンドウ
    ''' </summary>
    Private _IsOwner As Windows.Window
    ''' <summary>
    ''' Becomes the Owner of the confirmation dialog.
    ''' </summary>
    Public Property IsOwner() As Windows.Window
        Get
            Return _IsOwner
        End Get
        Set(ByVal value As Windows.Window)
            _IsOwner = value
        End Set
    End Property

    ''' <summary>
    ''' 入金チェック処理
    ''' </summary>
    Public Function CheckNyukin() As Boolean
        ' Returns True when no check applies or the balance stays non-negative, the dialog's
        ' result when it is shown, and False when an exception occurs.
        Try
            'メソッドに渡された当月番号
            m_stcDsp.MonthNumber = Me.MonthNumber

            '前受・完成の判定
            Me.GetCheckKbn()

            '判定区分で Noneが返ってきた場合は処理を行わない
            If m_stcDsp.CheckKbn = ENM_CHECK.None Then
                ' The entry touches no qualifying advance-receipt account, so it passes without
                ' any totals being computed.
                Return True
            End If

            '前受金・入金残額などの計算
            If Not Me.GetDsp() Then
                ' GetDsp returns False when the balance is zero or positive, so the entry passes
                ' without a dialog.
                Return True
            End If

            '入金チェックウィンドウ表示
            With New wndCheckNyukin2
                ' CheckDisplayState is a structure, so the window receives a copy of the computed
                ' figures.
                .IsStcDsp = m_stcDsp
                .Owner = Me.IsOwner
                ' The window's dialog result is returned directly as the outcome of the check.
                Return .ShowDialog().Value
            End With

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
            ' Any failure in the queries or the dialog is reported and treated as a failed check.
            Return False

        End Try
    End Function

    ''' <summary>
    ''' 出力データ区分の判定
    ''' </summary>
    Private Sub GetCheckKbn()
        ' Reset first so that an entry matching neither side leaves None for CheckNyukin to test.
        m_stcDsp.CheckKbn = ENM_CHECK.None

        'KF22    工事情報
        Dim strSql As String
        ' Account attributes (KF10) are read through the Kei connection and project contract data
        ' (KF22) through the Com connection.
        Using objDbCom As New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
            Using objDbKei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)

                'SELECT 工事要素区分 FROM KF10 WHERE 内部科目コード=[DebitAccountCode]
                strSql = String.Format("SELECT 工事要素区分 FROM KF10 WHERE 内部科目コード={0}", DebitAccountCode)
                ' A missing account or project yields 0 through the fallback, and 0 never
                ' satisfies the 8 or 1 tests below.
                Dim YousoKbn1 As Integer = ElrezoFunc.CnvCInt(objDbKei.ExecuteScaler(strSql), 0)

                'SELECT 契約区分 FROM KF22 WHERE 工事コード=[DebitProjectCode]
                strSql = String.Format("SELECT 契約区分 FROM KF22 WHERE 工事コード={0}", DebitProjectCode)
                Dim KeiKbn1 As Integer = ElrezoFunc.CnvCInt(objDbCom.ExecuteScaler(strSql), 0)

                'SELECT 工事要素区分 FROM KF10 WHERE 内部科目コード=[CreditAccountCode]
                strSql = String.Format("SELECT 工事要素区分 FROM KF10 WHERE 内部科目コード={0}", CreditAccountCode)
                Dim YousoKbn2 As Integer = ElrezoFunc.CnvCInt(objDbKei.ExecuteScaler(strSql), 0)

                'SELECT 契約区分 FROM KF22 WHERE 工事コード=[CreditProjectCode]
                strSql = String.Format("SELECT 契約区分 FROM KF22 WHERE 工事コード={0}", CreditProjectCode)
                Dim KeiKbn2 As Integer = ElrezoFunc.CnvCInt(objDbCom.ExecuteScaler(strSql), 0)

                ' Debit side qualifies when its account element is 8, unless the credit account's
                ' element is 9 and the credit account code is 0. Example: debit element 8, credit
                ' element 9 and credit code 0 gives False OrElse False, so the debit side is
                ' skipped.
                If YousoKbn1 = 8 Then
                    If YousoKbn2 <> 9 OrElse Not Me.CreditAccountCode = 0 Then
                        '契約区分 1:前受
                        If KeiKbn1 = 1 Then
                            m_stcDsp.ProjectCode = DebitProjectCode
                            m_stcDsp.CheckKbn = ENM_CHECK.AdvanceReceipt
                            m_Taishaku = ENM_TAISHAKU.KariKata
                            ' Returning here gives the debit side priority when both sides would
                            ' qualify.
                            Return
                        End If
                    End If
                End If

                ' Mirror of the debit-side test, with the roles of the two accounts swapped.
                If YousoKbn2 = 8 Then
                    If YousoKbn1 <> 9 OrElse Not Me.DebitAccountCode = 0 Then
                        '契約区分 1:前受
                        If KeiKbn2 = 1 Then
                            m_stcDsp.ProjectCode = CreditProjectCode
                            m_stcDsp.CheckKbn = ENM_CHECK.AdvanceReceipt
                            ' The last assignment of the method; if it is not reached, CheckKbn
                            ' stays None.
                            m_Taishaku = ENM_TAISHAKU.KasiKata
                        End If
                    End If
                End If

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' 工事の入金状況を取得
    ''' </summary>
    Private Function GetDsp() As Boolean

        Dim strSql As String
        ' One builder is reused for several queries, so sb.Clear() before each new query is
        ' required or the texts would be concatenated.
        Dim sb As New Text.StringBuilder

        Using objDbCom As New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
            Using objDbKei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)

                '前受金(工事要素区分:8)
                Dim MaeUke As Integer = 8
                'SELECT SUM((貸方-借方)+(貸方未成-借方未成)) AS 金額 FROM KF80 INNER JOIN KF10 ON KF10.内部科目コード=KF80.内部科目コード AND KF10.工事要素区分=8 WHERE KF80.工事コード=[CheckDisplayState.ProjectCode]
                sb.AppendLine("SELECT")
                sb.AppendLine(" SUM((貸方 - 借方) + (貸方未成 - 借方未成)) AS 金額")
                sb.AppendLine("FROM KF80")
                sb.AppendLine("INNER JOIN KF10 ON KF10.内部科目コード = KF80.内部科目コード")
                sb.AppendLine("               AND KF10.工事要素区分   = {0}")
                sb.AppendLine("WHERE KF80.工事コード={1}")

                ' {0} becomes the element code 8 and {1} the project chosen by GetCheckKbn.
                strSql = String.Format(sb.ToString, MaeUke, m_stcDsp.ProjectCode)

                ' SUM returns a single row; the loop and the 0 fallback of CnvCLng keep Kishu at 0
                ' when no ledger rows match and the sum is NULL.
                m_stcDsp.Kishu = 0
                For Each drw As DataRow In objDbKei.GetDataTable(strSql).Rows
                    m_stcDsp.Kishu += ElrezoFunc.CnvCLng(drw("金額"), 0)
                Next

                'KF25    入金残部門データ
                'SELECT 前期末入金残 FROM KF25 WHERE 工事コード=[CheckDisplayState.ProjectCode]
                sb.Clear()
                sb.AppendLine("SELECT")
                sb.AppendLine(" 前期末入金残")
                sb.AppendLine("FROM KF25")
                sb.AppendLine("WHERE KF25.工事コード={0}")

                strSql = String.Format(sb.ToString, m_stcDsp.ProjectCode)

                ' Unlike the query above, this one is not aggregated, so every KF25 row for the
                ' project is added.
                m_stcDsp.Kishu2 = 0
                For Each drw As DataRow In objDbKei.GetDataTable(strSql).Rows
                    m_stcDsp.Kishu2 += ElrezoFunc.CnvCLng(drw("前期末入金残"), 0)
                Next

                '当月入金額
                m_stcDsp.DepositTotal = m_stcDsp.Kishu + GetDenpyoSum(1, Me.MonthNumber - 1)
                ' The deposit total is Kishu, plus the net movements for months 1 to
                ' MonthNumber-1, plus this entry. A debit entry on the advance-receipt account
                ' lowers it and a credit entry raises it.
                If m_Taishaku = ENM_TAISHAKU.KariKata Then
                    m_stcDsp.DepositTotal -= Me.DebitAmount + Me.IsKarShohi
                Else
                    m_stcDsp.DepositTotal += Me.CreditAmount + Me.IsKasShohi
                End If

                '当月入金残額
                '入金残額 = 前受金 + 前期末入金残 + 完成債権額 - 当月入金額
                m_stcDsp.Kansei = 0
                ' Sums months 1 through MonthNumber, including the current month. When MonthNumber
                ' is 1, the BETWEEN 1 AND 0 range used for DepositTotal above matches no rows, so
                ' that total is Kishu plus the current entry.
                m_stcDsp.Kansei = GetDenpyoSum2(1, Me.MonthNumber)

                ' Kishu appears in both DepositTotal and this formula and cancels out. Example:
                ' Kishu 1000, Kishu2 0, prior months 200, a credit entry of 300 + 30 tax gives
                ' DepositTotal 1530; with Kansei 400 the balance is 1000+0+400-1530 = -130.
                m_stcDsp.DepositBalance = m_stcDsp.Kishu + m_stcDsp.Kishu2 + m_stcDsp.Kansei - m_stcDsp.DepositTotal

                ' Only a negative balance leads to the dialog; zero counts as acceptable.
                If m_stcDsp.DepositBalance >= 0 Then
                    Return False
                End If

            End Using
        End Using

        ' A negative balance reaches this line, and CheckNyukin then shows the dialog.
        Return True

    End Function

    ''' <summary>
    ''' 月別金額の集計（工事の入金額集計用）
    ''' </summary>
    ''' <param name="p_intMonFrom">金額集計対象－月別FROM</param>
    ''' <param name="p_intMonTo">金額集計対象－月別TO</param>
    ''' <returns>月別金額集計結果</returns>
    Private Function GetDenpyoSum(ByVal p_intMonFrom As Integer, ByVal p_intMonTo As Integer) As Long

        Dim strSql As String
        Dim sb As New Text.StringBuilder()
        Dim lngSum As Long = 0

        Using objDBkei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)

            'KF71   未払金管理データ
            sb.AppendLine("SELECT")
            ' KF71 rows count only when the row's account has 工事入力区分 4 and its 未払科目 has element 8.
            ' Because the condition on B is in WHERE, rows with no matching B account are dropped
            ' despite the LEFT JOIN.
            sb.AppendLine("SUM(KF71.金額 + KF71.内税消費税 + KF71.外税消費税) AS 金額")
            sb.AppendLine("FROM (KF71")
            sb.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF71.科目コード)")
            sb.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF71.未払科目コード")
            sb.AppendLine("WHERE KF71.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF71.工事コード = {2}")
            sb.AppendLine("  AND KF71.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事入力区分 = {3}")
            sb.AppendLine("  AND B.工事要素区分 = {4}")
            sb.AppendLine("  AND KF71.データ区分 <> {5}")
            sb.AppendLine("  AND KF71.データ区分 <> {6}")
            sb.AppendLine("  AND KF71.データ区分 <> {7}")
            ' Placeholders map to month from, month to, project, 工事入力区分 4, element 8, and the
            ' three excluded data kinds 41, 44 and 46.
            strSql = String.Format(sb.ToString(),
                             p_intMonFrom,
                             p_intMonTo,
                             m_stcDsp.ProjectCode,
                             4,
                             8,
                             41,
                             44,
                             46)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                ' KF71 totals reduce the sum, while the KF72 totals below increase it.
                lngSum -= ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

            '未払科目の要素が「前受金」の計上データを集計

            'KF72   未払金部課管理データ
            sb.Clear()
            sb.AppendLine("SELECT")
            sb.AppendLine("SUM(KF72.金額 + KF72.内税消費税 + KF72.外税消費税) AS 金額")
            sb.AppendLine("FROM (KF72")
            sb.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF72.科目コード)")
            sb.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF72.未払科目コード")
            sb.AppendLine("WHERE KF72.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF72.工事コード = {2}")
            sb.AppendLine("  AND KF72.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事入力区分 = {3}")
            sb.AppendLine("  AND B.工事要素区分 = {4}")
            ' Same filter as the KF71 query but without the data-kind exclusions.
            strSql = String.Format(sb.ToString(),
                             p_intMonFrom,
                             p_intMonTo,
                             m_stcDsp.ProjectCode,
                             4,
                             8)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                lngSum += ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

            'KF76   売掛金入金予定日データ
            sb.Clear()
            ' KF76 debit side: the debit account needs 工事入力区分 4 and the credit account must not be
            ' element 9. A NULL from an unmatched B row also fails <> 9, so those rows are
            ' excluded.
            sb.AppendLine("SELECT")
            sb.AppendLine("SUM(KF76.借方金額 + KF76.借方内税消費税 + KF76.借方外税消費税) AS 金額")
            sb.AppendLine("FROM (KF76")
            sb.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF76.借方科目コード)")
            sb.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF76.貸方科目コード")
            sb.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF76.借方工事コード = {2}")
            sb.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事入力区分 = {3}")
            sb.AppendLine("  AND B.工事要素区分 <> {4}")
            sb.AppendLine("  AND KF76.データ区分 <> {5}")
            ' Data kind 60 is excluded from both KF76 queries of this method.
            strSql = String.Format(sb.ToString(),
                             p_intMonFrom,
                             p_intMonTo,
                             m_stcDsp.ProjectCode,
                             4,
                             9,
                             60)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                ' Debit-side KF76 amounts reduce the sum, and the credit-side amounts below
                ' increase it.
                lngSum -= ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

            sb.Clear()
            sb.AppendLine("SELECT")
            sb.AppendLine("SUM(KF76.貸方金額 + KF76.貸方内税消費税 + KF76.貸方外税消費税) AS 金額")
            sb.AppendLine("FROM (KF76")
            ' Credit-side mirror of the previous query: the roles of the debit and credit accounts
            ' and project columns are swapped.
            sb.AppendLine("INNER JOIN KF10 AS A ON A.内部科目コード = KF76.貸方科目コード)")
            sb.AppendLine("LEFT JOIN KF10 AS B ON B.内部科目コード = KF76.借方科目コード")
            sb.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF76.貸方工事コード = {2}")
            sb.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事入力区分 = {3}")
            sb.AppendLine("  AND B.工事要素区分 <> {4}")
            sb.AppendLine("  AND KF76.データ区分 <> {5}")
            strSql = String.Format(sb.ToString(),
                            p_intMonFrom,
                            p_intMonTo,
                            m_stcDsp.ProjectCode,
                            4,
                            9,
                            60)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                ' The project filter uses KF76.貸方工事コード here, so a row whose debit and credit carry
                ' the same project can be counted by both queries with opposite signs.
                lngSum += ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

        End Using

        ' Net of the four signed totals; each NULL aggregate contributes 0 through the CnvCLng
        ' fallback.
        Return lngSum

    End Function

    ''' <summary>
    ''' 月別金額の集計（手形管理用）
    ''' </summary>
    ''' <param name="p_intMonFrom">金額集計対象－月別FROM</param>
    ''' <param name="p_intMonTo">金額集計対象－月別TO</param>
    ''' <returns>月別金額集計結果</returns>
    Private Function GetDenpyoSum2(ByVal p_intMonFrom As Integer, ByVal p_intMonTo As Integer) As Long

        Dim strSql As String
        Dim sb As New Text.StringBuilder()
        Dim lngTmpSum As Long = 0

        ' Same four-source layout and signs as GetDenpyoSum, but every query filters on the
        ' account's own element 9 instead of 工事入力区分 and the counterpart account.
        Using objDBkei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)

            '未払科目の要素が「売掛金」の計上データを集計
            'KF71   未払金管理データ
            sb.AppendLine("SELECT")
            sb.AppendLine("SUM(KF71.金額 + KF71.内税消費税 + KF71.外税消費税) AS 金額")
            sb.AppendLine("FROM KF71")
            sb.AppendLine("INNER JOIN KF10 AS A ON (A.内部科目コード = KF71.科目コード)")
            sb.AppendLine("WHERE KF71.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF71.工事コード = {2}")
            sb.AppendLine("  AND KF71.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事要素区分 = {3}")
            sb.AppendLine("  AND KF71.データ区分 <> {4}")
            sb.AppendLine("  AND KF71.データ区分 <> {5}")
            sb.AppendLine("  AND KF71.データ区分 <> {6}")
            ' Maps month from, month to, project, element 9, and the excluded data kinds 41, 44
            ' and 46.
            strSql = String.Format(sb.ToString(),
                p_intMonFrom,
                p_intMonTo,
                m_stcDsp.ProjectCode,
                9,
                41,
                44,
                46)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                ' KF71 totals are subtracted, as in GetDenpyoSum.
                lngTmpSum -= ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

            '売掛金勘定の科目要素が「売掛金」の場合
            'KF72   未払金部課管理データ
            sb.Clear()
            sb.AppendLine("SELECT")
            sb.AppendLine("SUM(KF72.金額 + KF72.内税消費税 + KF72.外税消費税) AS 金額")
            sb.AppendLine("FROM KF72")
            sb.AppendLine("INNER JOIN KF10 AS A ON (A.内部科目コード = KF72.科目コード)")
            sb.AppendLine("WHERE KF72.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF72.工事コード = {2}")
            sb.AppendLine("  AND KF72.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事要素区分 = {3}")
            ' No data-kind exclusion applies to KF72.
            strSql = String.Format(sb.ToString(),
                p_intMonFrom,
                p_intMonTo,
                m_stcDsp.ProjectCode,
                9)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                ' KF72 totals are added.
                lngTmpSum += ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

            '売掛金勘定の科目要素が「売掛金」の場合
            'KF76   売掛金入金予定日データ
            sb.Clear()
            sb.AppendLine("SELECT")
            sb.AppendLine("SUM(KF76.借方金額 + KF76.借方内税消費税 + KF76.借方外税消費税) AS 金額")
            sb.AppendLine("FROM KF76")
            sb.AppendLine("INNER JOIN KF10 AS A ON (A.内部科目コード = KF76.借方科目コード)")
            sb.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF76.借方工事コード = {2}")
            sb.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事要素区分 = {3}")
            sb.AppendLine("  AND KF76.データ区分 <> {4}")
            ' Data kind 60 is excluded, as in the KF76 queries of GetDenpyoSum.
            strSql = String.Format(sb.ToString(),
                p_intMonFrom,
                p_intMonTo,
                m_stcDsp.ProjectCode,
                9,
                60)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                ' Debit-side KF76 amounts on element-9 accounts are subtracted.
                lngTmpSum -= ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

            '売掛金勘定の科目要素が「売掛金」の場合
            'KF76   売掛金入金予定日データ
            sb.Clear()
            sb.AppendLine("SELECT")
            sb.AppendLine("SUM(KF76.貸方金額 + KF76.貸方内税消費税 + KF76.貸方外税消費税) AS 金額")
            sb.AppendLine("FROM KF76")
            sb.AppendLine("INNER JOIN KF10 AS A ON (A.内部科目コード = KF76.貸方科目コード)")
            sb.AppendLine("WHERE KF76.月数 BETWEEN {0} AND {1}")
            sb.AppendLine("  AND KF76.貸方工事コード = {2}")
            sb.AppendLine("  AND KF76.削除ＦＬＧ IN (1, 2)")
            sb.AppendLine("  AND A.工事要素区分 = {3}")
            sb.AppendLine("  AND KF76.データ区分 <> {4}")
            ' Matches rows by credit account and credit project.
            strSql = String.Format(sb.ToString(),
                p_intMonFrom,
                p_intMonTo,
                m_stcDsp.ProjectCode,
                9,
                60)

            For Each drw As DataRow In objDBkei.GetDataTable(strSql).Rows
                ' Credit-side KF76 amounts are added.
                lngTmpSum += ElrezoFunc.CnvCLng(drw("金額"), 0)
            Next

        End Using

        ' GetDsp stores this net as Kansei, which raises the deposit balance when positive.
        Return lngTmpSum

    End Function


End Class
