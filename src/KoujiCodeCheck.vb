' Checks whether a construction code (KoujiCode) is still used in accounting, payroll and
' machinery detail tables, or, in a narrower form, a code together with a type code and an
' optional item code. For the delete check it also shows a message and builds a printable check
' sheet. A caller first constructs KoujiCodeCheck, which opens the four shared connections and
' loads the KF02 company row. It then calls KojCdChk, KojMeisaiChk or KosMeisaiChk; each writes
' its arguments into shared fields and calls the matching nested Check, which runs its queries in
' order, keeps the results in shared DataTables and returns True when any table has rows. Only
' CodeDeleteCheck goes on to turn those tables into an ordered list of clsPrintData rows and lay
' them out in two areas per report page.
Imports System.Text
Imports CKRVBRCONTROL
Imports COMLIBRARY
Imports DALLAVIK.ElrezoDefinition

Partial Public Class KoujiCodeCheck

    ''' <summary>
    ''' Mark written to the RESULT column of a section heading when that section's query returned no
    ''' rows; MakePrintdata then adds the heading alone.
    ''' </summary>
    Public Const STR_RESULT_GOOD = "〇"
    ''' <summary>
    ''' Mark written when the section's query found at least one row; MakePrintdata then adds column
    ''' captions on the heading and lists each found row beneath it.
    ''' </summary>
    Public Const STR_RESULT_NG = "×"

    Friend Shared m_elrezoObj As CkrInit
    ''' <summary>
    ''' The connections are Shared, so each new KoujiCodeCheck replaces them for every nested
    ''' checker, and the nested classes read them directly. AccountingConnection serves KF02, KF71,
    ''' KF72, KF76 and KF77, MachineryConnection serves JF200, and PayrollConnection serves SF600.
    ''' </summary>
    Friend Shared CommonConnection As COMLIBRARY.DataConnection
    Friend Shared AccountingConnection As COMLIBRARY.DataConnection
    Friend Shared MachineryConnection As COMLIBRARY.DataConnection
    Friend Shared PayrollConnection As COMLIBRARY.DataConnection
    ''' <summary>
    ''' Holds the KF02 rows loaded by GetKF02. Only Rows(0) is ever read, for 本年期首年月日 in the SF600
    ''' query and 会社名 in the report header, so it must contain at least one row before either is
    ''' used.
    ''' </summary>
    Friend Shared FiscalYearTable As DataTable
    ''' <summary>
    ''' Inputs for the nested Check methods: the wrapper methods write them immediately before
    ''' calling Check, and the query builders read them through KoujiCodeCheck. They hold one set of
    ''' values for the whole process, so a check has to finish before another wrapper call changes
    ''' them. ShoriMonth is read only by clsKojMeisaiChk; KoshuCode and HinCode only by
    ''' clsKosyuMeisaiCheck.
    ''' </summary>
    Public Shared KoujiCode As Integer
    Public Shared ShoriMonth As Integer
    Public Shared KoshuCode As Integer
    ''' <summary>
    ''' Nothing, empty or whitespace-only means no item-code filter in clsKosyuMeisaiCheck; any
    ''' other value has its single quotes doubled before it goes into a quoted SQL literal.
    ''' </summary>
    Public Shared HinCode As String
    ''' <summary>
    ''' 画面オーナー
    ''' </summary>
    Public Shared Property OwnerWindow As Windows.Window

#Region "New"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Sub New()
        ' Runs on every construction: all four connections and the company table are replaced, and
        ' the nested checkers always use the set from the most recent constructor call.
        m_elrezoObj = New CkrInit
        CommonConnection = New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
        AccountingConnection = New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
        MachineryConnection = New DataConnection(ELREZOConnectionInfo.ConnectionStringJuk)
        PayrollConnection = New DataConnection(ELREZOConnectionInfo.ConnectionStringKyu)

        If True Then
            ' GetKF02's Boolean result is discarded, so an empty KF02 result is not reported here;
            ' it surfaces later as an exception when code reads FiscalYearTable.Rows(0).
            GetKF02()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns True when CodeDeleteCheck finds the code anywhere it looks; by then the message has
    ''' been shown and the check sheet produced. False means every table came back empty. A failed
    ''' query reaches the caller as an exception rather than a return value.
    ''' </summary>
    Function KojCdChk(p_KoujiCode As Integer) As Boolean
        KoujiCode = p_KoujiCode
        Return CodeDeleteCheck.Check()
    End Function

    ''' <summary>
    ''' Returns True when KF71, KF72, KF76 or JF200 has rows for the code whose 月数 is below
    ''' p_ShoriMonth. Nothing is shown or printed; the caller decides what to do with the result.
    ''' </summary>
    Function KojMeisaiChk(p_KoujiCode As Integer, p_ShoriMonth As Integer) As Boolean
        KoujiCode = p_KoujiCode
        ShoriMonth = p_ShoriMonth
        Return clsKojMeisaiChk.Check()
    End Function

    ''' <summary>
    ''' Narrows the search to one type code under the construction code, and also to one item code
    ''' when p_HinCode is not blank. Returns True when any of the seven queries finds rows, without
    ''' any message.
    ''' </summary>
    Function KosMeisaiChk(p_KoujiCode As Integer, p_KoshuCode As Integer, p_HinCode As String) As Boolean
        KoujiCode = p_KoujiCode
        KoshuCode = p_KoshuCode
        HinCode = p_HinCode
        Return clsKosyuMeisaiCheck.Check()
    End Function

    ' ========================================================================================
    ' 会社基本情報取得
    ' ========================================================================================
    Private Shared Function GetKF02() As Boolean

        Try
            ' Loads every KF02 row whose ID equals KEIRI_CTLID and keeps all columns, because
            ' later code reads columns by name; the function reports True only when at least one
            ' row came back.
            Dim strSQL As String = String.Format("SELECT * FROM KF02 WHERE ID={0}", KEIRI_CTLID)
            FiscalYearTable = AccountingConnection.GetDataTable(strSQL)

            Return FiscalYearTable.Rows.Count > 0

        Catch ex As SqlClient.SqlException
            ' Only SQL errors are caught: the message is shown and False returned, and because the
            ' assignment never ran, FiscalYearTable keeps whatever an earlier load put there
            ' (Nothing on the first call).
            ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

    End Function

#Region "工事コードチェック"
    ''' <summary>
    ''' KojCdChk()
    ''' </summary>
    Partial Public Class CodeDeleteCheck

        ''' <summary>
        ''' Each table holds the result of the latest query of its kind and stays in place between
        ''' calls. Check reads their row counts and MakePrintdata walks their rows, so both depend
        ''' on a run in which every Get method succeeded.
        ''' </summary>
        Private Shared m_dtbKF71 As DataTable
        Private Shared m_dtbKF72 As DataTable
        Private Shared m_dtbKF76 As DataTable
        ''' <summary>
        ''' KF76 rows with データ区分 10 and 20. Their queries are the m_dtbKF76 query plus a データ区分 test,
        ''' so every row here is also in m_dtbKF76; they never change Check's result and only decide
        ''' which note the message carries.
        ''' </summary>
        Private Shared m_dtbKF76KyuyoSiwake As DataTable
        Private Shared m_dtbKF76JukiSiwake As DataTable
        Private Shared m_dtbSF600 As DataTable
        Private Shared m_dtbJF200 As DataTable

        ''' <summary>
        ''' Passed to ElrezoVbrControl and also used as the page name.
        ''' </summary>
        Friend Const STR_PRINT_FILENAME As String = "工事コードチェック表"

        Private Shared m_clsVbRepCtrl As ElrezoVbrControlClass
        ''' <summary>
        ''' Ordered rows for the check sheet, rebuilt from scratch by MakePrintdata and consumed in
        ''' order by XlsPrintSub. Blank separators and repeated headings take real slots, so the
        ''' list order is the printed layout.
        ''' </summary>
        Private Shared m_PrintData As List(Of clsPrintData)
        ''' <summary>
        ''' Backing field for MeisaiCount, the 1-based next free slot in the current report area.
        ''' </summary>
        Private Shared _MeisaiCount As Integer

        ''' <summary>
        ''' 印刷データクラス
        ''' </summary>
        Public Class clsPrintData
            ''' <summary>
            ''' On a heading row CHECK holds the section title, RESULT the GOOD or NG mark and AREA1
            ''' to AREA4 the column captions; on a detail row only the four AREA values are set; a
            ''' blank separator leaves every property Nothing.
            ''' </summary>
            Friend Property CHECK As String
            Friend Property RESULT As String
            Friend Property AREA1 As String
            Friend Property AREA2 As String
            Friend Property AREA3 As String
            Friend Property AREA4 As String
        End Class

        ''' <summary>
        ''' Always returns Preview; both the report control and the no-data message receive this
        ''' value.
        ''' </summary>
        Private Shared ReadOnly Property IsPrintMode As ENM_PRINT_MODE
            Get
                Return ENM_PRINT_MODE.Preview
            End Get
        End Property

        ''' <summary>
        ''' 工事コードの存在チェック
        ''' </summary>
        ''' <returns>エラーの場合にTrue、正常の場合にFalseをする</returns>
        Public Shared Function Check() As Boolean
            ' blnChkErr stays True only while every Get method has succeeded; blnCheckResult
            ' becomes True once any result table has rows.
            Dim blnChkErr As Boolean = True
            Dim sbMessage As New StringBuilder
            Dim blnCheckResult As Boolean = False
            Dim isKyuyoSiwakeRowsExist As Boolean
            Dim isJukiSiwakeRowsExist As Boolean

            Try
                ' AndAlso stops at the first failing Get method, so later queries are skipped and
                ' their tables keep values from an earlier call; the throw below keeps those stale
                ' tables from being counted.
                blnChkErr = blnChkErr AndAlso CodeDeleteCheck.GetKF71()
                blnChkErr = blnChkErr AndAlso CodeDeleteCheck.GetKF72()
                blnChkErr = blnChkErr AndAlso CodeDeleteCheck.GetKF76()
                blnChkErr = blnChkErr AndAlso CodeDeleteCheck.GetFurikaeKShiwake()
                blnChkErr = blnChkErr AndAlso CodeDeleteCheck.GetFurikaeJShiwake()
                blnChkErr = blnChkErr AndAlso CodeDeleteCheck.GetSF600()
                blnChkErr = blnChkErr AndAlso CodeDeleteCheck.GetJF200()

                If blnChkErr = False Then
                    ' Each Get method has already shown its SQL error, so this generic exception
                    ' only carries the failure up to the caller.
                    Throw New Exception("工事コードのチェック処理でエラーが発生しました。")
                End If

            Catch ex As Exception
                ' A bare Throw rethrows the same exception object with its stack trace, including
                ' non-SQL errors such as reading Rows(0) of an empty FiscalYearTable inside
                ' GetSF600.
                Throw
            End Try

            ' OrElse keeps the first True. The two Siwake counts go into their own variables
            ' because the message needs them separately. Example: KF71 and KF72 empty and KF76
            ' holding one row with データ区分 10 give True from the KF76 line, isKyuyoSiwakeRowsExist
            ' True and isJukiSiwakeRowsExist False.
            blnCheckResult = blnCheckResult OrElse m_dtbKF71.Rows.Count > 0
            blnCheckResult = blnCheckResult OrElse m_dtbKF72.Rows.Count > 0
            blnCheckResult = blnCheckResult OrElse m_dtbKF76.Rows.Count > 0
            isKyuyoSiwakeRowsExist = m_dtbKF76KyuyoSiwake.Rows.Count > 0
            blnCheckResult = blnCheckResult OrElse isKyuyoSiwakeRowsExist
            isJukiSiwakeRowsExist = m_dtbKF76JukiSiwake.Rows.Count > 0
            blnCheckResult = blnCheckResult OrElse isJukiSiwakeRowsExist
            blnCheckResult = blnCheckResult OrElse m_dtbSF600.Rows.Count > 0
            blnCheckResult = blnCheckResult OrElse m_dtbJF200.Rows.Count > 0

            ' Only a positive result shows the message and produces the check sheet.
            ' XlsPrintMain's return value is ignored, so the caller gets True even if printing
            ' fails.
            If blnCheckResult = True Then
                sbMessage.AppendLine("※　工事コードチェック　※")
                sbMessage.AppendLine("")
                sbMessage.AppendLine("")
                sbMessage.AppendLine("入力された工事コードは削除できません。")
                sbMessage.AppendLine("")
                sbMessage.AppendLine("各種入力又は自動仕訳にて、削除対象の工事コードを使用した明細が存在しています。")
                sbMessage.AppendLine("『ＯＫ』ボタン押下時に、工事コードチェック表が表示されますので、チェック表を元に各入力明細の工事コードを変更してください。")
                ' The branches are exclusive and tested in order: both auto-journal kinds first,
                ' then データ区分 10 only, then データ区分 20 only. When neither subset has rows, no note is
                ' added.
                If isKyuyoSiwakeRowsExist AndAlso isJukiSiwakeRowsExist Then
                    sbMessage.AppendLine("")
                    sbMessage.AppendLine("")
                    sbMessage.AppendLine(" ◆　注意　◆")
                    sbMessage.AppendLine("労務自動仕訳・重機自動仕訳の明細が存在しています。")
                    sbMessage.AppendLine("自動仕訳の明細の修正方法については、操作マニュアルの")
                    sbMessage.AppendLine("【 ２－９ ⑨自動仕訳の明細を修正するには？ 】")
                    sbMessage.AppendLine("をご参照ください。")
                ElseIf isKyuyoSiwakeRowsExist Then
                    sbMessage.AppendLine("")
                    sbMessage.AppendLine("")
                    sbMessage.AppendLine(" ◆　注意　◆")
                    sbMessage.AppendLine("労務自動仕訳の明細が存在しています。")
                    sbMessage.AppendLine("自動仕訳の明細の修正方法については、操作マニュアルの")
                    sbMessage.AppendLine("【 ２－９ ⑨自動仕訳の明細を修正するには？ 】")
                    sbMessage.AppendLine("をご参照ください。")
                ElseIf isJukiSiwakeRowsExist Then
                    sbMessage.AppendLine("")
                    sbMessage.AppendLine("")
                    sbMessage.AppendLine(" ◆　注意　◆")
                    sbMessage.AppendLine("重機自動仕訳の明細が存在しています。")
                    sbMessage.AppendLine("自動仕訳の明細の修正方法については、操作マニュアルの")
                    sbMessage.AppendLine("【 ２－９ ⑨自動仕訳の明細を修正するには？ 】")
                    sbMessage.AppendLine("をご参照ください。")
                End If
                ' The message is shown first, and XlsPrintMain runs only after that call returns.
                ElrezoMessage.ShowInfomation(sbMessage.ToString)
                CodeDeleteCheck.XlsPrintMain()
            End If

            Return blnCheckResult

        End Function

        ''' <summary>
        ''' 工事入力データ(仕入入力)の存在チェック
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function GetKF71() As Boolean
            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                ' KF06 is joined only to turn データ区分 into its システム区分名 for the check sheet; the LEFT
                ' JOIN keeps KF71 rows without a KF06 match, with that name null.
                sbSQL.AppendLine("SELECT KF71.データ区分, KF06.システム区分名, KF71.月数, KF71.伝票日付, KF71.工事コード, KF71.伝票No")
                sbSQL.AppendLine("FROM KF71")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF71.データ区分=KF06.データ区分")
                ' KoujiCode is an Integer, so formatting it into the SQL text inserts only a
                ' number.
                sbSQL.AppendLine(String.Format("WHERE KF71.工事コード={0}", KoujiCodeCheck.KoujiCode))
                ' This ordering is the order in which MakePrintdata lists the slips under the
                ' heading.
                sbSQL.AppendLine("ORDER BY 伝票日付, 伝票No")
                CodeDeleteCheck.m_dtbKF71 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' 工事入力データ(支払入力)の存在チェック
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function GetKF72() As Boolean
            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                ' Same shape as GetKF71, reading payment slips from KF72; these rows appear under
                ' the payment heading.
                sbSQL.AppendLine("SELECT KF72.データ区分, KF06.システム区分名, KF72.月数, KF72.伝票日付, KF72.工事コード, KF72.伝票No")
                sbSQL.AppendLine("FROM KF72")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF72.データ区分=KF06.データ区分")
                sbSQL.AppendLine(String.Format("WHERE 工事コード={0}", KoujiCodeCheck.KoujiCode))
                sbSQL.AppendLine("ORDER BY 伝票日付, 伝票No")
                CodeDeleteCheck.m_dtbKF72 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' 工事入力データ(振替)の存在チェック
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function GetKF76() As Boolean
            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF76.データ区分, KF06.システム区分名, KF76.月数, KF76.伝票日付, KF76.借方工事コード, KF76.貸方工事コード, KF76.伝票No")
                sbSQL.AppendLine("FROM KF76")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF76.データ区分=KF06.データ区分")
                ' A transfer slip matches when the code is on either the debit or the credit side;
                ' the same value fills {0} and {1}. Ordering by データ区分 first groups the rows by
                ' kind, which makes the category column on the sheet more compact.
                sbSQL.AppendLine(String.Format("WHERE 借方工事コード={0} OR 貸方工事コード={1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoujiCode))
                sbSQL.AppendLine("ORDER BY KF76.データ区分, 伝票日付, 伝票No")
                CodeDeleteCheck.m_dtbKF76 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' 作業日報入力データの存在チェック
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function GetSF600() As Boolean
            Try
                Dim sbSQL As New StringBuilder
                Dim intStDate As Integer

                ' Reading Rows(0) requires GetKF02 to have loaded a row; otherwise the resulting
                ' exception is not a SqlException and escapes this method's handler.
                intStDate = ElrezoFunc.CnvCInt(FiscalYearTable.Rows(0).Item("本年期首年月日"), 0)

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT SF600.処理月数, SF600.データNo, SF600.社員No, SF600.作業日付, SF600.工事コード")
                sbSQL.AppendLine("FROM SF600")
                ' Only work reports dated on or after this fiscal-year start value are matched, so
                ' earlier SF600 rows do not block the code.
                sbSQL.AppendLine(String.Format("WHERE 工事コード={0} AND 作業日付>={1}", KoujiCodeCheck.KoujiCode, intStDate))
                sbSQL.AppendLine("ORDER BY 作業日付, データNo")
                ' SF600 is in the payroll database, so this query goes through PayrollConnection.
                CodeDeleteCheck.m_dtbSF600 = PayrollConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' 運転日報入力データの存在チェック
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function GetJF200() As Boolean

            Try
                Dim sbSQL As New StringBuilder
                Dim intStDate As Integer

                intStDate = ElrezoFunc.CnvCInt(FiscalYearTable.Rows(0).Item("本年期首年月日"), 0)

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT JF200.月数, JF200.伝票番号, JF200.重機, JF200.日付, JF200.工事")
                sbSQL.AppendLine("FROM JF200")
                ' JF200 names its columns 工事 and 日付 rather than 工事コード and 伝票日付, and this query has
                ' no date limit.
                sbSQL.AppendLine(String.Format("WHERE 工事={0}", KoujiCodeCheck.KoujiCode))
                sbSQL.AppendLine("ORDER BY 日付, 伝票番号")
                ' Machinery daily reports are read through MachineryConnection.
                CodeDeleteCheck.m_dtbJF200 = MachineryConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        Private Shared Function GetFurikaeKShiwake() As Boolean
            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF76.データ区分, KF06.システム区分名, KF76.伝票日付, KF76.借方工事コード, KF76.貸方工事コード, KF76.伝票No")
                sbSQL.AppendLine("FROM KF76")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF76.データ区分=KF06.データ区分")
                ' データ区分 10 is the kind the message reports as 労務自動仕訳. The parentheses keep the OR
                ' together, so the データ区分 test applies to both the debit and the credit side.
                sbSQL.AppendLine(String.Format("WHERE (借方工事コード={0} OR 貸方工事コード={1}) AND (KF76.データ区分 = 10)", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoujiCode))
                sbSQL.AppendLine("ORDER BY KF76.データ区分, 伝票日付, 伝票No")
                CodeDeleteCheck.m_dtbKF76KyuyoSiwake = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try
            Return True
        End Function

        Private Shared Function GetFurikaeJShiwake() As Boolean
            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF76.データ区分, KF06.システム区分名, KF76.伝票日付, KF76.借方工事コード, KF76.貸方工事コード, KF76.伝票No")
                sbSQL.AppendLine("FROM KF76")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF76.データ区分=KF06.データ区分")
                ' Same as GetFurikaeKShiwake but with データ区分 20, whose presence adds the 重機自動仕訳
                ' note.
                sbSQL.AppendLine(String.Format("WHERE (借方工事コード={0} OR 貸方工事コード={1}) AND (KF76.データ区分 = 20)", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoujiCode))
                sbSQL.AppendLine("ORDER BY KF76.データ区分, 伝票日付, 伝票No")
                CodeDeleteCheck.m_dtbKF76JukiSiwake = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' メイン印刷処理
        ''' </summary>
        ''' <returns></returns>
        Private Shared Function XlsPrintMain() As Boolean
            ' The outer Try turns any error, including one from Close in the inner Finally, into a
            ' shown message and False. The inner Finally calls Close on every path, including the
            ' early Return True exits.
            Try
                Dim blnReturn As Boolean = True
                Try
                    ' A new control is created for each print and named by STR_PRINT_FILENAME;
                    ' owner window, print mode and save-dialog flag are set before XlsPrintStart.
                    m_objVbrControl = New ElrezoVbrControl(STR_PRINT_FILENAME, "", True)
                    m_objVbrControl.OwnerWindow = OwnerWindow
                    m_objVbrControl.IsPrintMode = IsPrintMode                    ' 印刷モード設定(必須)
                    ' Next XlsPrintStart runs, then GetKF02 reloads FiscalYearTable so the header
                    ' shows the current 会社名. If XlsPrintStart returns False, the AndAlso chain
                    ' below skips XlsPrintSub and the control's XlsPrintMain.
                    m_objVbrControl.IsShowSaveDialog = True                     ' 任意プロパティ設定

                    'XLS印刷開始処理
                    blnReturn = blnReturn AndAlso m_objVbrControl.XlsPrintStart()

                    'KF02取得
                    GetKF02()

                    '印刷データ作成
                    If Not MakePrintdata() Then
                        ' Both early exits return True, so an empty result is not treated as a
                        ' failure; Close still runs through the Finally.
                        Return True
                    End If

                    If m_PrintData.Count = 0 Then
                        ' The no-data message receives the same print mode as the control.
                        ElrezoMessage.IsShowMessagePrintNodata(IsPrintMode)
                        Return True
                    End If

                    '印刷処理
                    blnReturn = blnReturn AndAlso XlsPrintSub()

                    'XLS印刷終了処理
                    blnReturn = blnReturn AndAlso m_objVbrControl.XlsPrintMain()

                Finally
                    ' Runs after the early returns as well, so Close is called for every control
                    ' created at the top of the block.
                    m_objVbrControl.Close()
                End Try

                ' True only when XlsPrintStart, XlsPrintSub and the control's XlsPrintMain all
                ' succeeded.
                Return blnReturn

            Catch ex As Exception
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Fills the page header cells: company name from FiscalYearTable row 0, the 1-based page
        ''' number, the code and its name from GetKojiName_KF22. Every page shows the same code.
        ''' </summary>
        Private Shared Sub XlsPrintHead(intPageCnt As Integer, item As clsPrintData)
            m_objVbrControl.VbReportCtrl.SetCellValue("**COMPNM", ElrezoFunc.CnvCStr(KoujiCodeCheck.FiscalYearTable.Rows(0).Item("会社名"), ""))
            m_objVbrControl.VbReportCtrl.SetCellValue("**PAGE", intPageCnt)

            m_objVbrControl.VbReportCtrl.SetCellValue("**KOJICD", KoujiCodeCheck.KoujiCode)
            m_objVbrControl.VbReportCtrl.SetCellValue("**KOJINM", ElrezoFunc.GetKojiName_KF22(KoujiCodeCheck.KoujiCode))

        End Sub

        ''' <summary>
        ''' 印刷処理
        ''' </summary>
        Private Shared Function XlsPrintSub() As Boolean
            ' PageCount 0 means no header has been written yet. LinCnt is the offset within the
            ' current area, and Area_Index picks the first (1) or second (2) set of detail cells,
            ' whose names end in 1 or -1 and 2 or -2.
            Dim PageCount As Integer
            Dim LinCnt As Integer
            Dim Area_Index As Integer
            Dim m_VbReportCtrl As ElrezoVbrControlClass

            Try
                PageCount = 0
                LinCnt = 0
                Area_Index = 0
                m_VbReportCtrl = m_objVbrControl.VbReportCtrl

                ' The report is opened and its first page started on Sheet1 before any cell is
                ' written; PageEnd and ReportEnd close it after the loop.
                m_VbReportCtrl.ReportStart()
                m_VbReportCtrl.ReportFile()
                m_VbReportCtrl.PageStart("Sheet1", "1")

                m_VbReportCtrl.PageName(STR_PRINT_FILENAME)
                m_VbReportCtrl.PageRepeat(1)

                Area_Index = 1

                For Each item As clsPrintData In m_PrintData
                    ' The header is written for the first item, and a new page starts only when
                    ' area 2 is full. Example with MeisaiRowCount 1 and PageMeisaiCount 30: items
                    ' 1 to 30 fill area 1 at offsets 0 to 29, item 31 moves to area 2 at offset 0,
                    ' and item 61 finds LinCnt 30 in area 2 and starts page 2 in area 1, so each
                    ' page holds 60 items.
                    If PageCount = 0 OrElse (LinCnt = m_objVbrControl.PageMeisaiCount * m_objVbrControl.MeisaiRowCount AndAlso Area_Index = 2) Then
                        ' The first page was started before the loop, so only later pages call
                        ' PageNext; the counters then return to the top of area 1.
                        If PageCount <> 0 Then
                            m_VbReportCtrl.PageNext()
                            m_VbReportCtrl.PageRepeat(1)
                            LinCnt = 0
                            Area_Index = 1
                        End If
                        PageCount = PageCount + 1
                        'ヘッダーセット
                        XlsPrintHead(PageCount, item)
                    End If

                    ' This runs after the page check, so on a fresh page Area_Index is already 1
                    ' and LinCnt is 0, and the switch does not fire.
                    If (LinCnt >= m_objVbrControl.PageMeisaiCount) AndAlso (Area_Index = 1) Then
                        Area_Index = 2
                        LinCnt = 0
                    End If

                    'チェック項目
                    m_VbReportCtrl.SetCellValue("**" & "CHECK" & Area_Index, item.CHECK, 0, LinCnt)
                    m_VbReportCtrl.SetCellValue("**" & "RESULT" & Area_Index, item.RESULT, 0, LinCnt)
                    m_VbReportCtrl.SetCellValue("**" & "AREA1" & "-" & Area_Index, item.AREA1, 0, LinCnt)
                    m_VbReportCtrl.SetCellValue("**" & "AREA2" & "-" & Area_Index, item.AREA2, 0, LinCnt)
                    m_VbReportCtrl.SetCellValue("**" & "AREA3" & "-" & Area_Index, item.AREA3, 0, LinCnt)
                    m_VbReportCtrl.SetCellValue("**" & "AREA4" & "-" & Area_Index, item.AREA4, 0, LinCnt)
                    ' The offset moves by MeisaiRowCount for each item, and the page and area
                    ' tests above compare against it.
                    LinCnt += m_objVbrControl.MeisaiRowCount
                Next

                m_VbReportCtrl.PageEnd()
                m_VbReportCtrl.ReportEnd()
                m_VbReportCtrl = Nothing

                Return True

            Catch ex As Exception
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Tracks the next free slot while MakePrintdata builds the list. Assigning a value above
        ''' PageMeisaiCount stores 1, marking the start of a new area: with PageMeisaiCount 30,
        ''' adding the 30th item sets 31, which is stored as 1.
        ''' </summary>
        Private Shared Property MeisaiCount As Integer
            Get
                Return _MeisaiCount
            End Get
            Set(value As Integer)
                ' The setter reads m_objVbrControl, so it works only while XlsPrintMain's control
                ' exists; MakePrintdata, its only caller, is called only from there.
                If value > m_objVbrControl.PageMeisaiCount Then
                    _MeisaiCount = 1
                Else
                    _MeisaiCount = value
                End If

            End Set
        End Property

        Private Shared Function MakePrintdata() As Boolean
            Dim printData As clsPrintData
            ' One blank instance, with every property Nothing, is added for every separator row.
            Dim blankData As New clsPrintData
            ' m_SYSTEM_KBN_NAME_Csp remembers the previous row's システム区分名 so repeated names can be
            ' left blank, and it is reset before each section. m_GYO_NAME_Csp holds the number
            ' text for the SF600 and JF200 sections.
            Dim m_SYSTEM_KBN_NAME_Csp As String = ""
            Dim m_GYO_NAME_Csp As String = ""

            m_PrintData = New List(Of clsPrintData)
            ' The list starts at slot 1, matching XlsPrintSub, which places the first item at the
            ' top of area 1.
            MeisaiCount = 1

            'At PrintDataList
            '★チェック項目
            '①チェック項目をListに追加
            printData = New clsPrintData
            printData.CHECK = "◆　仕入入力チェック　◆"

            ' With rows, the heading gets the NG mark and column captions, followed by one detail
            ' row per KF71 row. Without rows, a single heading with the GOOD mark is the whole
            ' section.
            If m_dtbKF71.Rows.Count > 0 Then
                'チェック項目があれば
                printData.RESULT = STR_RESULT_NG
                printData.AREA1 = "【区分】"
                printData.AREA2 = "【処理月】"
                printData.AREA3 = "【日付】"
                printData.AREA4 = "【伝票No】"
                m_PrintData.Add(printData)
                MeisaiCount += 1
                For Each dr As DataRow In m_dtbKF71.Rows
                    'チェック項目１行目を追加するタイミングと、新しい区分グループがチェックされていたら、チェック項目を追加する。

                    If MeisaiCount = 1 Then
                        m_PrintData.Add(printData)
                        MeisaiCount += 1
                    End If

                    Dim printDataItem = New clsPrintData
                    ' The category name is printed when it differs from the previous row's, and on
                    ' the first detail of an area (slot 2, just under a repeated heading).
                    ' Example: names A, A, B print A, blank, B; if the second A starts a new area,
                    ' A is printed again there.
                    If (ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "") <> m_SYSTEM_KBN_NAME_Csp) OrElse MeisaiCount = 2 Then
                        printDataItem.AREA1 = ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "")
                    Else
                        printDataItem.AREA1 = String.Empty
                    End If
                    ' AREA2 is the processing month built from 月数, AREA3 the slip date as month
                    ' and day, and AREA4 the slip number.
                    printDataItem.AREA2 = ElrezoCmnFunc.MakeShoriYmString(ElrezoFunc.CnvCInt(dr.Item("月数"), 0), ElrezoCmnFunc.ENM_MAKESHORIYM_MODE.YearMonth)
                    printDataItem.AREA3 = ElrezoFunc.ConvertDate.ConvertDateToStringAuto(ElrezoFunc.CnvCInt(dr.Item("伝票日付"), 0), ENM_GNEGO_CONV.MonthAndDay, False)
                    printDataItem.AREA4 = ElrezoFunc.CnvCStr(dr.Item("伝票No"), "")
                    m_PrintData.Add(printDataItem)
                    MeisaiCount += 1
                    m_SYSTEM_KBN_NAME_Csp = ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "")
                Next

            Else
                printData.RESULT = STR_RESULT_GOOD
                m_PrintData.Add(printData)
                MeisaiCount += 1
            End If
            ' A blank separator follows the section unless the next slot is the last in the area.
            ' Example with PageMeisaiCount 30: MeisaiCount 12 adds a blank and becomes 13;
            ' MeisaiCount 30 adds none.
            If MeisaiCount <> m_objVbrControl.PageMeisaiCount Then
                '空白行
                m_PrintData.Add(blankData)
                MeisaiCount += 1
            End If

            'At PrintDataList
            m_SYSTEM_KBN_NAME_Csp = String.Empty
            '②-1 支払入力
            printData = New clsPrintData
            printData.CHECK = "◆　支払入力チェック　◆"
            If m_dtbKF72.Rows.Count > 0 Then
                'チェック項目があれば
                printData.RESULT = STR_RESULT_NG
                printData.AREA1 = "【区分】"
                printData.AREA2 = "【処理月】"
                printData.AREA3 = "【日付】"
                printData.AREA4 = "【伝票No】"
                ' If the next slot is the last in the area, a blank fills it first. MeisaiCount
                ' then wraps to 1, so the NG heading opens the next area with its detail rows; the
                ' loop sees MeisaiCount 2 and does not repeat the heading.
                If MeisaiCount = m_objVbrControl.PageMeisaiCount Then
                    m_PrintData.Add(blankData)
                    MeisaiCount += 1
                End If
                m_PrintData.Add(printData)
                MeisaiCount += 1
                For Each dr As DataRow In m_dtbKF72.Rows
                    'チェック項目１行目を追加するタイミングと、新しい区分グループがチェックされていたら、チェック項目を追加する。
                    If MeisaiCount = 1 Then
                        m_PrintData.Add(printData)
                        MeisaiCount += 1
                    End If
                    Dim printDataItem = New clsPrintData
                    If (ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "") <> m_SYSTEM_KBN_NAME_Csp) OrElse MeisaiCount = 2 Then
                        printDataItem.AREA1 = ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "")
                    Else
                        printDataItem.AREA1 = String.Empty
                    End If
                    printDataItem.AREA2 = ElrezoCmnFunc.MakeShoriYmString(ElrezoFunc.CnvCInt(dr.Item("月数"), 0), ElrezoCmnFunc.ENM_MAKESHORIYM_MODE.YearMonth)
                    printDataItem.AREA3 = ElrezoFunc.ConvertDate.ConvertDateToStringAuto(ElrezoFunc.CnvCInt(dr.Item("伝票日付"), 0), ENM_GNEGO_CONV.MonthAndDay, False)
                    printDataItem.AREA4 = ElrezoFunc.CnvCStr(dr.Item("伝票No"), "")
                    m_PrintData.Add(printDataItem)
                    MeisaiCount += 1
                    m_SYSTEM_KBN_NAME_Csp = ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "")
                Next
            Else
                ' A GOOD heading is a single line, so it may take the last slot without a blank
                ' before it.
                printData.RESULT = STR_RESULT_GOOD
                m_PrintData.Add(printData)
                MeisaiCount += 1
            End If
            If MeisaiCount <> m_objVbrControl.PageMeisaiCount Then
                '空白行
                m_PrintData.Add(blankData)
                MeisaiCount += 1
            End If

            'At PrintDataList
            m_SYSTEM_KBN_NAME_Csp = String.Empty
            '②-2 振替入力
            printData = New clsPrintData
            printData.CHECK = "◆　振替入力チェック　◆"
            If m_dtbKF76.Rows.Count > 0 Then

                'チェック項目があれば
                printData.RESULT = STR_RESULT_NG
                printData.AREA1 = "【区分】"
                printData.AREA2 = "【処理月】"
                printData.AREA3 = "【日付】"
                printData.AREA4 = "【伝票No】"
                ' Same last-slot handling as the payment section, so the transfer heading is never
                ' left alone at the bottom of an area.
                If MeisaiCount = m_objVbrControl.PageMeisaiCount Then
                    m_PrintData.Add(blankData)
                    MeisaiCount += 1
                End If
                m_PrintData.Add(printData)
                MeisaiCount += 1
                For Each dr As DataRow In m_dtbKF76.Rows
                    'チェック項目１行目を追加するタイミングと、新しい区分グループがチェックされていたら、チェック項目を追加する。
                    If MeisaiCount = 1 Then
                        m_PrintData.Add(printData)
                        MeisaiCount += 1
                    End If
                    Dim printDataItem = New clsPrintData
                    If (ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "") <> m_SYSTEM_KBN_NAME_Csp) OrElse MeisaiCount = 2 Then
                        printDataItem.AREA1 = ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "")
                    Else
                        printDataItem.AREA1 = String.Empty
                    End If
                    printDataItem.AREA2 = ElrezoCmnFunc.MakeShoriYmString(ElrezoFunc.CnvCInt(dr.Item("月数"), 0), ElrezoCmnFunc.ENM_MAKESHORIYM_MODE.YearMonth)
                    printDataItem.AREA3 = ElrezoFunc.ConvertDate.ConvertDateToStringAuto(ElrezoFunc.CnvCInt(dr.Item("伝票日付"), 0), ENM_GNEGO_CONV.MonthAndDay, False)
                    printDataItem.AREA4 = ElrezoFunc.CnvCStr(dr.Item("伝票No"), "")
                    m_PrintData.Add(printDataItem)
                    MeisaiCount += 1
                    m_SYSTEM_KBN_NAME_Csp = ElrezoFunc.CnvCStr(dr.Item("システム区分名"), "")
                Next
            Else
                printData.RESULT = STR_RESULT_GOOD
                m_PrintData.Add(printData)
                MeisaiCount += 1

            End If
            If MeisaiCount <> m_objVbrControl.PageMeisaiCount Then
                '空白行
                m_PrintData.Add(blankData)
                MeisaiCount += 1
            End If

            'At PrintDataList
            m_SYSTEM_KBN_NAME_Csp = String.Empty
            '③-1 作業日報入力
            printData = New clsPrintData
            printData.CHECK = "◆　作業日報入力チェック　◆"
            If m_dtbSF600.Rows.Count > 0 Then

                'チェック項目があれば
                printData.RESULT = STR_RESULT_NG
                ' In this section the first column holds the employee number instead of a
                ' category, with its own caption; no grouping by name applies.
                printData.AREA1 = "【社員コード】"
                printData.AREA2 = "【処理月】"
                printData.AREA3 = "【日付】"
                printData.AREA4 = "【伝票No】"
                If MeisaiCount = m_objVbrControl.PageMeisaiCount Then
                    m_PrintData.Add(blankData)
                    MeisaiCount += 1
                End If
                m_PrintData.Add(printData)
                MeisaiCount += 1
                For Each dr As DataRow In m_dtbSF600.Rows
                    'チェック項目１行目を追加するタイミングと、新しい区分グループがチェックされていたら、チェック項目を追加する。
                    If MeisaiCount = 1 Then
                        m_PrintData.Add(printData)
                        MeisaiCount += 1
                    End If
                    Dim printDataItem = New clsPrintData
                    ' The number is right-aligned by padding to ten characters, e.g. 123 becomes
                    ' seven spaces followed by 123. Every row sets AREA1, so repeated numbers are
                    ' still printed.
                    m_GYO_NAME_Csp = ElrezoFunc.CnvCInt(dr.Item("社員No"), 0).ToString()
                    printDataItem.AREA1 = m_GYO_NAME_Csp.PadLeft(10)
                    ' SF600's month uses MakeShoriYmStringKy in Kyuuyo mode, unlike the other
                    ' sections, and AREA4 takes データNo.
                    printDataItem.AREA2 = ElrezoCmnFunc.MakeShoriYmStringKy(ElrezoFunc.CnvCInt(dr.Item("処理月数"), 0), ElrezoCmnFunc.ENM_MAKESHORIYM_MODE.YearMonth, ElrezoCmnFunc.ENM_MAKESHORIYM_MODE_KY.Kyuuyo)
                    printDataItem.AREA3 = ElrezoFunc.ConvertDate.ConvertDateToStringAuto(ElrezoFunc.CnvCInt(dr.Item("作業日付"), 0), ENM_GNEGO_CONV.MonthAndDay, False)
                    printDataItem.AREA4 = ElrezoFunc.CnvCStr(dr.Item("データNo"), "")
                    m_PrintData.Add(printDataItem)
                    MeisaiCount += 1
                Next
            Else
                printData.RESULT = STR_RESULT_GOOD
                m_PrintData.Add(printData)
                MeisaiCount += 1

            End If
            If MeisaiCount <> m_objVbrControl.PageMeisaiCount Then
                '空白行
                m_PrintData.Add(blankData)
                MeisaiCount += 1
            End If

            'At PrintDataList
            m_SYSTEM_KBN_NAME_Csp = String.Empty
            '③-2 運転日報入力
            printData = New clsPrintData
            printData.CHECK = "◆　運転日報入力チェック　◆"
            If m_dtbJF200.Rows.Count > 0 Then

                'チェック項目があれば
                printData.RESULT = STR_RESULT_NG
                ' For machinery reports the first column is the machine code, filled from 重機
                ' below.
                printData.AREA1 = "【重機コード】"
                printData.AREA2 = "【処理月】"
                printData.AREA3 = "【日付】"
                printData.AREA4 = "【伝票No】"
                If MeisaiCount = m_objVbrControl.PageMeisaiCount Then
                    m_PrintData.Add(blankData)
                    MeisaiCount += 1
                End If
                m_PrintData.Add(printData)
                MeisaiCount += 1
                For Each dr As DataRow In m_dtbJF200.Rows
                    'チェック項目１行目を追加するタイミングと、新しい区分グループがチェックされていたら、チェック項目を追加する。
                    If MeisaiCount = 1 Then
                        m_PrintData.Add(printData)
                        MeisaiCount += 1
                    End If
                    Dim printDataItem = New clsPrintData
                    ' 重機 is padded the same way; 月数, 日付 and 伝票番号 fill the remaining columns.
                    m_GYO_NAME_Csp = ElrezoFunc.CnvCInt(dr.Item("重機"), 0).ToString
                    printDataItem.AREA1 = m_GYO_NAME_Csp.PadLeft(10)
                    printDataItem.AREA2 = ElrezoCmnFunc.MakeShoriYmString(ElrezoFunc.CnvCInt(dr.Item("月数"), 0), ElrezoCmnFunc.ENM_MAKESHORIYM_MODE.YearMonth)
                    printDataItem.AREA3 = ElrezoFunc.ConvertDate.ConvertDateToStringAuto(ElrezoFunc.CnvCInt(dr.Item("日付"), 0), ENM_GNEGO_CONV.MonthAndDay, False)
                    printDataItem.AREA4 = ElrezoFunc.CnvCStr(dr.Item("伝票番号"), "")
                    m_PrintData.Add(printDataItem)
                    MeisaiCount += 1
                Next
            Else
                ' The last section adds no trailing blank.
                printData.RESULT = STR_RESULT_GOOD
                m_PrintData.Add(printData)
                MeisaiCount += 1
            End If

            ' Every section adds at least its heading, so the list is never empty at this point
            ' and the method returns True.
            Return m_PrintData.Count > 0
        End Function

    End Class
#End Region

#Region "工種コードチェック"
    ''' <summary>
    ''' Counts rows for a construction code plus a type code, with an optional item code, across
    ''' accounting and machinery tables. Unlike CodeDeleteCheck it shows no message and prints
    ''' nothing; only the row counts of its tables are used.
    ''' </summary>
    Public Class clsKosyuMeisaiCheck
        Private Shared m_dtbKF71 As DataTable
        Private Shared m_dtbKF72 As DataTable
        Private Shared m_dtbKF76 As DataTable
        Private Shared m_dtbKF76KyuSiwake As DataTable
        Private Shared m_dtbKF76JukSiwake As DataTable
        Private Shared m_dtbKF77 As DataTable
        Private Shared m_dtbJF200 As DataTable


        ''' <summary>
        ''' 工種明細の存在チェック
        ''' </summary>
        ''' <returns>エラーの場合にTrue、正常の場合にFalseをする</returns>
        Public Shared Function Check() As Boolean
            ' Same short-circuit as CodeDeleteCheck.Check: the first failed query ends the chain,
            ' and the exception below keeps stale tables from being counted.
            Dim blnChkErr As Boolean = True
            Dim blnChkResult As Boolean = False

            Try
                blnChkErr = blnChkErr AndAlso clsKosyuMeisaiCheck.GetKF71_ChkKosyu() ' 各入力データ(仕入入力)の存在チェック
                blnChkErr = blnChkErr AndAlso clsKosyuMeisaiCheck.GetKF72_ChkKosyu() ' 各入力データ(支払入力)の存在チェック
                blnChkErr = blnChkErr AndAlso clsKosyuMeisaiCheck.GetKF76_ChkKosyu() ' 各入力データ(振替入力)の存在チェック
                blnChkErr = blnChkErr AndAlso clsKosyuMeisaiCheck.GetJF200_ChkKosyu() ' 運転日報入力データの存在チェック
                blnChkErr = blnChkErr AndAlso clsKosyuMeisaiCheck.GetKF77_ChkKosyu() ' 労務入力データの存在チェック
                blnChkErr = blnChkErr AndAlso clsKosyuMeisaiCheck.GetFurikaeKyuShiwake_ChkKosyu()
                blnChkErr = blnChkErr AndAlso clsKosyuMeisaiCheck.GetFurikaeJukShiwake_ChkKosyu()

                If blnChkErr = False Then
                    Throw New Exception("工種明細のチェック処理でエラーが発生しました。")
                End If

            Catch ex As Exception
                Throw
            End Try

            ' The two Siwake tables repeat the m_dtbKF76 conditions and add a データ区分 test, so they
            ' are subsets of it and cannot turn a False result into True.
            blnChkResult = blnChkResult OrElse m_dtbKF71.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbKF72.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbKF76.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbJF200.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbKF77.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbKF76KyuSiwake.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbKF76JukSiwake.Rows.Count > 0
            Return blnChkResult

        End Function

        ''' <summary>
        ''' 工事入力データの存在チェック
        ''' </summary>
        ''' <returns>正常の場合にTrue、エラーの場合にFalseを返す</returns>
        Private Shared Function GetKF71_ChkKosyu() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF71.データ区分, KF06.システム区分名, KF71.月数, KF71.伝票日付, KF71.工事コード, KF71.伝票No")
                sbSQL.AppendLine("FROM KF71")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF71.データ区分=KF06.データ区分")
                ' Without a HinCode only 工事コード and 工種コード are matched; with one, 品名コード must equal
                ' it too. Doubling single quotes keeps the value inside the literal: O'K becomes
                ' 'O''K'.
                sbSQL.AppendLine(String.Format("WHERE 工事コード={0} AND 工種コード={1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                If String.IsNullOrWhiteSpace(KoujiCodeCheck.HinCode) = False Then
                    sbSQL.AppendLine(String.Format("  AND 品名コード='{0}'", KoujiCodeCheck.HinCode.Replace("'", "''")))
                End If
                sbSQL.AppendLine("ORDER BY 伝票日付, 伝票No")
                clsKosyuMeisaiCheck.m_dtbKF71 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' 工事入力データの存在チェック
        ''' </summary>
        ''' <returns>正常の場合にTrue、エラーの場合にFalseを返す</returns>
        Private Shared Function GetKF72_ChkKosyu() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                ' Unlike GetKF71_ChkKosyu this select list has no 月数; only the row count is used.
                sbSQL.AppendLine("SELECT KF72.データ区分, KF06.システム区分名, KF72.伝票日付, KF72.工事コード, KF72.伝票No")
                sbSQL.AppendLine("FROM KF72")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF72.データ区分=KF06.データ区分")
                sbSQL.AppendLine(String.Format("WHERE 工事コード={0} AND 工種コード={1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                If String.IsNullOrWhiteSpace(KoujiCodeCheck.HinCode) = False Then
                    sbSQL.AppendLine(String.Format("  AND 品名コード='{0}'", KoujiCodeCheck.HinCode.Replace("'", "''")))
                End If
                sbSQL.AppendLine("ORDER BY 伝票日付, 伝票No")
                clsKosyuMeisaiCheck.m_dtbKF72 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' 工事入力データの存在チェック
        ''' </summary>
        ''' <returns>正常の場合にTrue、エラーの場合にFalseを返す</returns>
        Private Shared Function GetKF76_ChkKosyu() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF76.データ区分, KF06.システム区分名, KF76.伝票日付, KF76.借方工事コード, KF76.貸方工事コード, KF76.伝票No")
                sbSQL.AppendLine("FROM KF76")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF76.データ区分=KF06.データ区分")
                ' The type and item conditions are tied to the side that carries the code, so a
                ' slip matches only when one side has both the code and the type; the same 品名摘要コード
                ' is tested on either side.
                If String.IsNullOrWhiteSpace(KoujiCodeCheck.HinCode) = False Then
                    sbSQL.AppendLine(String.Format("WHERE (借方工事コード={0} AND 借方工種コード={1} AND 品名摘要コード='{2}')", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode, KoujiCodeCheck.HinCode.Replace("'", "''")))
                    sbSQL.AppendLine(String.Format("   OR (貸方工事コード={0} AND 貸方工種コード={1} AND 品名摘要コード='{2}')", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode, KoujiCodeCheck.HinCode.Replace("'", "''")))
                Else
                    sbSQL.AppendLine(String.Format("WHERE (借方工事コード={0} AND 借方工種コード={1})", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                    sbSQL.AppendLine(String.Format("   OR (貸方工事コード={0} AND 貸方工種コード={1})", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                End If
                sbSQL.AppendLine("ORDER BY KF76.データ区分, 伝票日付, 伝票No")
                clsKosyuMeisaiCheck.m_dtbKF76 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' 運転日報入力データの存在チェック
        ''' </summary>
        ''' <returns>正常の場合にTrue、エラーの場合にFalseを返す</returns>
        Private Shared Function GetJF200_ChkKosyu() As Boolean

            Try
                Dim intStDate As Integer
                Dim sbSQL As New StringBuilder

                intStDate = ElrezoFunc.CnvCInt(FiscalYearTable.Rows(0).Item("本年期首年月日"), 0)

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT JF200.月数, JF200.伝票番号, JF200.重機, JF200.日付")
                sbSQL.AppendLine("FROM JF200")
                ' JF100 is joined on 重機 so an item code can be matched against its 機種コード. JF200
                ' rows with no JF100 match have a null 機種コード and drop out whenever HinCode is
                ' given.
                sbSQL.AppendLine("LEFT JOIN JF100 AS JF100 ON JF200.重機 = JF100.コード")
                sbSQL.AppendLine(String.Format("WHERE 工事={0} AND 工種={1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                If String.IsNullOrWhiteSpace(KoujiCodeCheck.HinCode) = False Then
                    sbSQL.AppendLine(String.Format("  AND 機種コード='{0}'", KoujiCodeCheck.HinCode.Replace("'", "''")))
                End If
                sbSQL.AppendLine("ORDER BY 日付, 伝票番号")
                clsKosyuMeisaiCheck.m_dtbJF200 = MachineryConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' 労務入力データの存在チェック
        ''' </summary>
        ''' <returns>正常の場合にTrue、エラーの場合にFalseを返す</returns>
        Private Shared Function GetKF77_ChkKosyu() As Boolean
            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                ' KF77 has its own column names (区分, 日 and the full-width Ｎｏ) and is read through
                ' AccountingConnection.
                sbSQL.AppendLine("SELECT KF77.区分, KF77.月数, KF77.Ｎｏ, KF77.日, KF77.工事コード")
                sbSQL.AppendLine("FROM KF77")
                sbSQL.AppendLine(String.Format("WHERE 工事コード={0} AND 工種コード={1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                If String.IsNullOrWhiteSpace(KoujiCodeCheck.HinCode) = False Then
                    sbSQL.AppendLine(String.Format("  AND 品名コード='{0}'", KoujiCodeCheck.HinCode.Replace("'", "''")))
                End If
                sbSQL.AppendLine("ORDER BY KF77.日, KF77.Ｎｏ")

                clsKosyuMeisaiCheck.m_dtbKF77 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        Private Shared Function GetFurikaeKyuShiwake_ChkKosyu() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF76.データ区分, KF06.システム区分名, KF76.伝票日付, KF76.借方工事コード, KF76.貸方工事コード, KF76.伝票No")
                sbSQL.AppendLine("FROM KF76")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF76.データ区分=KF06.データ区分")
                If String.IsNullOrWhiteSpace(KoujiCodeCheck.HinCode) = False Then
                    ' The outer parentheses around both sides make the データ区分 = 10 line apply to
                    ' the whole OR; without them, AND would bind only to the credit-side
                    ' condition.
                    sbSQL.AppendLine(String.Format("WHERE ((借方工事コード={0} AND 借方工種コード={1} AND 品名摘要コード='{2}')", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode, KoujiCodeCheck.HinCode.Replace("'", "''")))
                    sbSQL.AppendLine(String.Format("   OR  (貸方工事コード={0} AND 貸方工種コード={1} AND 品名摘要コード='{2}'))", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode, KoujiCodeCheck.HinCode.Replace("'", "''")))
                Else
                    sbSQL.AppendLine(String.Format("WHERE ((借方工事コード={0} AND 借方工種コード={1})", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                    sbSQL.AppendLine(String.Format("   OR  (貸方工事コード={0} AND 貸方工種コード={1}))", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                End If
                sbSQL.AppendLine("  AND KF76.データ区分 = 10")
                sbSQL.AppendLine("ORDER BY KF76.データ区分, 伝票日付, 伝票No")
                clsKosyuMeisaiCheck.m_dtbKF76KyuSiwake = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True
        End Function

        Private Shared Function GetFurikaeJukShiwake_ChkKosyu() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF76.データ区分, KF06.システム区分名, KF76.伝票日付, KF76.借方工事コード, KF76.貸方工事コード, KF76.伝票No")
                sbSQL.AppendLine("FROM KF76")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF76.データ区分=KF06.データ区分")
                If String.IsNullOrWhiteSpace(KoujiCodeCheck.HinCode) = False Then
                    sbSQL.AppendLine(String.Format("WHERE ((借方工事コード={0} AND 借方工種コード={1} AND 品名摘要コード='{2}')", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode, KoujiCodeCheck.HinCode.Replace("'", "''")))
                    sbSQL.AppendLine(String.Format("   OR  (貸方工事コード={0} AND 貸方工種コード={1} AND 品名摘要コード='{2}'))", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode, KoujiCodeCheck.HinCode.Replace("'", "''")))
                Else
                    sbSQL.AppendLine(String.Format("WHERE ((借方工事コード={0} AND 借方工種コード={1})", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                    sbSQL.AppendLine(String.Format("   OR  (貸方工事コード={0} AND 貸方工種コード={1}))", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoshuCode))
                End If
                ' Same query as GetFurikaeKyuShiwake_ChkKosyu except that データ区分 20 is selected.
                sbSQL.AppendLine("  AND KF76.データ区分 = 20")
                sbSQL.AppendLine("ORDER BY KF76.データ区分, 伝票日付, 伝票No")
                clsKosyuMeisaiCheck.m_dtbKF76JukSiwake = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True
        End Function

    End Class
#End Region

#Region "工事明細チェック"
    ''' <summary>
    ''' KojMeisaiChk()
    ''' </summary>
    Friend Class clsKojMeisaiChk
        Private Shared m_dtbKF71 As DataTable
        Private Shared m_dtbKF72 As DataTable
        Private Shared m_dtbKF76 As DataTable
        Private Shared m_dtbJF200 As DataTable

        ''' <summary>
        ''' Returns True when any slip for the code exists in a month before ShoriMonth, checking
        ''' KF71, KF72, KF76 and JF200 only. No message or report is produced.
        ''' </summary>
        Public Shared Function Check() As Boolean
            Dim blnChkErr As Boolean
            Dim blnChkResult As Boolean = False

            Try
                blnChkErr = True
                blnChkErr = blnChkErr AndAlso clsKojMeisaiChk.GetKF71_Chk()        ' 仕入入力の存在チェック
                blnChkErr = blnChkErr AndAlso clsKojMeisaiChk.GetKF72_Chk()        ' 支払入力の存在チェック
                blnChkErr = blnChkErr AndAlso clsKojMeisaiChk.GetKF76_Chk()        ' 振替入力の存在チェック
                blnChkErr = blnChkErr AndAlso clsKojMeisaiChk.GetJF200_Chk()        ' 運転日報入力の存在チェック

                If blnChkErr = False Then
                    Throw New Exception("工事明細のチェック処理でエラーが発生しました。")
                End If

            Catch ex As Exception
                Throw
            End Try

            blnChkResult = blnChkResult OrElse m_dtbKF71.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbKF72.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbKF76.Rows.Count > 0
            blnChkResult = blnChkResult OrElse m_dtbJF200.Rows.Count > 0

            Return blnChkResult
        End Function

        Private Shared Function GetKF71_Chk() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT KF71.データ区分, KF06.システム区分名, KF71.月数, KF71.伝票日付, KF71.工事コード, KF71.伝票No")
                sbSQL.AppendLine("FROM KF71")
                sbSQL.AppendLine("LEFT JOIN KF06 ON KF71.データ区分=KF06.データ区分")
                ' The comparison is strict, so rows in the processing month itself do not count.
                ' Example: ShoriMonth 6 matches 月数 1 to 5 but not 6.
                sbSQL.AppendLine(String.Format("WHERE KF71.工事コード={0} AND 月数<{1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.ShoriMonth))
                sbSQL.AppendLine("ORDER BY 伝票日付, 伝票No")
                clsKojMeisaiChk.m_dtbKF71 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        Private Shared Function GetKF72_Chk() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                ' Every column is selected, but only Rows.Count is read.
                sbSQL.AppendLine("SELECT *")
                sbSQL.AppendLine("FROM KF72")
                sbSQL.AppendLine(String.Format("WHERE 工事コード={0} AND 月数<{1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.ShoriMonth))
                sbSQL.AppendLine("ORDER BY 伝票日付, 伝票No")
                clsKojMeisaiChk.m_dtbKF72 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        Private Shared Function GetKF76_Chk() As Boolean

            Try
                Dim sbSQL As New StringBuilder

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT *")
                sbSQL.AppendLine("FROM KF76")
                ' Both sides of the transfer are checked, and because of the parentheses the month
                ' limit applies to the whole OR.
                sbSQL.AppendLine(String.Format("WHERE (借方工事コード={0} OR 貸方工事コード={1}) AND 月数<{2}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.KoujiCode, KoujiCodeCheck.ShoriMonth))
                sbSQL.AppendLine("ORDER BY KF76.データ区分, 伝票日付, 伝票No")
                clsKojMeisaiChk.m_dtbKF76 = AccountingConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

        Private Shared Function GetJF200_Chk() As Boolean

            Try
                Dim intStDate As Integer
                Dim sbSQL As New StringBuilder

                intStDate = ElrezoFunc.CnvCInt(FiscalYearTable.Rows(0).Item("本年期首年月日"), 0)

                sbSQL.Clear()
                sbSQL.AppendLine("SELECT *")
                sbSQL.AppendLine("FROM JF200")
                ' JF200 is filtered by 工事 and 月数 with the same strict month comparison, through
                ' MachineryConnection.
                sbSQL.AppendLine(String.Format("WHERE 工事={0} AND 月数<{1}", KoujiCodeCheck.KoujiCode, KoujiCodeCheck.ShoriMonth))
                sbSQL.AppendLine("ORDER BY 日付, 伝票番号")
                clsKojMeisaiChk.m_dtbJF200 = MachineryConnection.GetDataTable(sbSQL.ToString)

            Catch ex As SqlClient.SqlException
                ElrezoMessage.ShowErrorMessage(ex, "")
                Return False
            End Try

            Return True

        End Function

    End Class

#End Region

End Class
