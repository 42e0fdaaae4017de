' Builds display strings for accounting, order-entry and payroll processing periods, and
' classifies a construction job's completion state, by querying several databases through
' DataConnection. Everything is Shared and no state is kept between calls. GetKeiriShoriYM and
' GetJukiShoriYM resolve a processing-month number and hand it to MakeShoriYmString, which reads
' the matching yyyyMM or date from KF05 and formats it. GetKyuyoShoriYM classifies a payroll month
' number into ENM_MAKESHORIYM_MODE_KY and passes it to MakeShoriYmStringKy, which gets its yyyyMM
' through GetShoriNengetuKy. GetKansei and GetKansei_Zeinuki first ask KojDecision how the job
' relates to the period, then compare its totals.
Imports System.Text
Imports COMLIBRARY
Imports DALLAVIK.CkrCmn.KrsEnm

''' <summary>
''' Each method opens its own DataConnection objects from ELREZOConnectionInfo, except where the
''' caller passes connections in.
''' </summary>
Public Class ElrezoCmnFunc
  ''' <summary>
  ''' 年表示変換区分
  ''' </summary>
  Public Enum ENM_MAKE_GENZAINENDO
    ''' <summary>
    ''' Each value selects which KF02 column MakeKeiriGenzaiNendoString reads and how the stored
    ''' number is formatted.
    ''' </summary>
    Nendo = 0
    FirstDay = 1
    LastDay = 2
  End Enum
  ''' <summary>
  ''' Classifies a job from its KF22 master row(s) and KF25 entries. Returns YES, BEFORE or NO for a
  ''' found job, NODATA when KF22 has no row for the code, and ERR after showing any exception. The
  ''' connections passed to GetKansei are not used here; this method always opens its own.
  ''' </summary>
  Public Shared Function KojDecision(ByVal p_intMonNo As Integer, ByVal p_intKojiCD As Integer) As KRS_ZENKIKOJI
    Dim conCom As DataConnection
    Dim conKei As DataConnection
    Dim strSql As String
    Dim intFlg As KRS_ZENKIKOJI
    Try
      conCom = New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
      conKei = New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
      ' Stays NODATA only when the loop below sees no KF22 row.
      intFlg = KRS_ZENKIKOJI.NODATA

      ' 工事マスタ参照
      strSql = String.Format("SELECT * FROM KF22 WHERE 工事コード={0}", p_intKojiCD)
      ' Each master row reassigns intFlg, so the returned value comes from the last row read.
      For Each dtr As DataRow In conCom.GetDataTable(strSql).Rows
        ' 前期工事判断
        strSql = String.Format("SELECT COUNT(工事コード) AS カウント FROM KF25 WHERE 工事コード={0} AND 登録月数 IN (0) AND 契約No IN (0)", p_intKojiCD)
        ' Any KF25 row for this job with both 登録月数 and 契約No equal to 0 marks it YES, and this
        ' check wins over the month comparison below.
        If ElrezoFunc.CnvCInt(conKei.ExecuteScaler(strSql), 0) > 0 Then
          ' 前期工事
          intFlg = KRS_ZENKIKOJI.YES
        ElseIf ElrezoFunc.CnvCInt(dtr("登録月数"), 0) > p_intMonNo Then
          ' 処理月＜契約同時登録月(=前期工事外の前処理期)
          intFlg = KRS_ZENKIKOJI.BEFORE
        Else
          ' それ以外
          intFlg = KRS_ZENKIKOJI.NO
        End If
      Next

      Return intFlg

    Catch ex As Exception
      ' The message is shown to the user and ERR is returned instead of rethrowing, so callers
      ' must test for ERR.
      ElrezoMessage.ShowErrorMessage(ex, "")
      Return KRS_ZENKIKOJI.ERR
    End Try
  End Function
  ''' <summary>
  ''' 完成工事チェック処理を行う（消費税対象用）
  ''' </summary>
  ''' <param name="p_intMonNo">処理月数（期区分）</param>
  ''' <param name="p_intKojiCD">工事コード</param>
  ''' <param name="conKei">データコネクション（経理DB用）</param>
  ''' <param name="conCom">データコネクション（共通DB用）</param>
  Public Shared Function GetKansei(ByVal p_intMonNo As Integer, ByVal p_intKojiCD As Integer, Optional ByRef conKei As DataConnection = Nothing, Optional ByRef conCom As DataConnection = Nothing) As KRS_KOJIKANSEI
    Try
      Dim strSql As String
      Dim intFlg As KRS_KOJIKANSEI = KRS_KOJIKANSEI.NODATA
      ' conCom and conKei are ByRef, so a connection created here is written back into the
      ' caller's variable and can be passed in again on the next call.
      If conCom Is Nothing Then
        conCom = New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
      End If
      If conKei Is Nothing Then
        conKei = New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
      End If

      Dim intZen As KRS_ZENKIKOJI
      ' KojDecision opens separate connections of its own, whatever is passed here.
      intZen = KojDecision(p_intMonNo, p_intKojiCD)
      ' Only YES and BEFORE return early; NO, NODATA and ERR all continue to the master lookup
      ' below.
      If intZen = KRS_ZENKIKOJI.YES Then
        ' 前期工事は未決定として返す
        Return KRS_KOJIKANSEI.MISYU
      ElseIf intZen = KRS_ZENKIKOJI.BEFORE Then
        ' 前処理期工事
        Return KRS_KOJIKANSEI.BEFORE
      End If

      ' 工事マスタ参照
      strSql = String.Format("SELECT * FROM KF22 WHERE 工事コード={0} ", p_intKojiCD)
      ' With no KF22 row the loop does not run and the NODATA set above is returned.
      For Each dtr As DataRow In conCom.GetDataTable(strSql).Rows
        ' 未成工事計上
        If ElrezoFunc.CnvCInt(dtr("未成工事取扱区分"), 0) = 1 Then
          intFlg = KRS_KOJIKANSEI.YES
          Exit For
        End If

        Dim lngCompletionPrice As Long = 0
        Dim lngKariUriage As Long = 0
        Dim lngUriage As Long = 0
        Dim StrBld As New StringBuilder
        ' Totals KF80 postings for accounts whose KF10 工事要素区分 is 9, one row per 貸借区分; the {0}
        ' placeholder is filled by String.Format below.
        StrBld.AppendLine("SELECT KF10.工事要素区分, KF10.貸借区分")
        StrBld.AppendLine(",SUM(KF80.借方) AS 借方完成")
        StrBld.AppendLine(",SUM(KF80.貸方) AS 貸方完成")
        StrBld.AppendLine(",SUM(KF80.消費税) AS 消費税")
        StrBld.AppendLine("FROM KF80 INNER JOIN KF10 ON KF80.内部科目コード=KF10.内部科目コード")
        StrBld.AppendLine("WHERE KF80.工事コード={0}")
        StrBld.AppendLine("  AND KF10.工事要素区分=9")
        StrBld.AppendLine("GROUP BY KF10.工事要素区分, KF10.貸借区分")

        strSql = String.Format(StrBld.ToString, p_intKojiCD)
        For Each drKei As DataRow In conKei.GetDataTable(strSql).Rows
          ' The sign follows 貸借区分 and tax is added in both branches. Example: 貸借区分 1, debit 500,
          ' credit 100, tax 40 gives 440; any other 貸借区分 with the same figures gives -360. Each
          ' row assigns rather than adds.
          If ElrezoFunc.CnvCInt(drKei("貸借区分"), 0) = 1 Then
            lngCompletionPrice = ElrezoFunc.CnvCLng(drKei("借方完成"), 0) - ElrezoFunc.CnvCLng(drKei("貸方完成"), 0) + ElrezoFunc.CnvCLng(drKei("消費税"), 0)
          Else
            lngCompletionPrice = ElrezoFunc.CnvCLng(drKei("貸方完成"), 0) - ElrezoFunc.CnvCLng(drKei("借方完成"), 0) + ElrezoFunc.CnvCLng(drKei("消費税"), 0)
          End If
        Next

        ' 仮計上
        StrBld.Clear()
        ' Sums KF76 credit amounts plus both tax columns for months up to and including
        ' p_intMonNo, restricted to 削除FLG 1 or 2 and 工事要素区分 9 accounts.
        StrBld.AppendLine("SELECT SUM(KF76.貸方金額 + KF76.貸方外税消費税 + KF76.貸方内税消費税) AS 金額計")
        StrBld.AppendLine("FROM KF76 INNER JOIN KF10 ON KF76.貸方科目コード=KF10.内部科目コード")
        StrBld.AppendLine("WHERE KF76.月数<={0}")
        StrBld.AppendLine("  AND KF76.貸方工事コード={1}")
        StrBld.AppendLine("  AND KF10.工事要素区分 IN (9)")
        StrBld.AppendLine("  AND KF76.削除FLG IN (1,2)")
        strSql = String.Format(StrBld.ToString, p_intMonNo, p_intKojiCD)
        For Each drKei As DataRow In conKei.GetDataTable(strSql).Rows
          ' CnvCLng is given 0 as its fallback for the summed value.
          lngKariUriage = ElrezoFunc.CnvCLng(drKei("金額計"), 0)
        Next

        ' A zero combined total yields NO before KF25 is read. Example: completion -200 with
        ' provisional 200 also sums to 0 and yields NO.
        If (lngCompletionPrice + lngKariUriage) = 0 Then
          intFlg = KRS_KOJIKANSEI.NO
          Exit For
        End If

        StrBld.Clear()
        ' Contract amount plus tax from KF25 for every 登録月数 up to p_intMonNo, so the two totals
        ' compared below cover the same months.
        StrBld.AppendLine("SELECT SUM(KF25.請負金 + KF25.消費税) AS 金額計")
        StrBld.AppendLine("FROM KF25")
        StrBld.AppendLine("WHERE 登録月数<={0}")
        StrBld.AppendLine("  AND 工事コード={1}")
        strSql = String.Format(StrBld.ToString, p_intMonNo, p_intKojiCD)
        For Each dr As DataRow In conKei.GetDataTable(strSql).Rows
          lngUriage = ElrezoFunc.CnvCLng(dr("金額計"), 0)
        Next

        ' The job is complete only when the two totals match exactly. Example: KF25 1,100,000
        ' against KF76 1,100,000 gives YES; KF76 1,000,000 gives NO.
        If lngUriage = lngKariUriage Then
          intFlg = KRS_KOJIKANSEI.YES
        Else
          intFlg = KRS_KOJIKANSEI.NO
        End If
      Next

      Return intFlg

    Catch ex As Exception
      ElrezoMessage.ShowErrorMessage(ex, "")
      Return KRS_KOJIKANSEI.ERR
    End Try
  End Function

  ''' <summary>
  ''' 完成工事チェック処理を行う（消費税対象外用）
  ''' </summary>
  ''' <param name="p_intMonNo">処理月数（期区分）</param>
  ''' <param name="p_intKojiCD">工事コード</param>
  ''' <param name="conKei">データコネクション（経理DB用）</param>
  ''' <param name="conCom">データコネクション（共通DB用）</param>
  Public Shared Function GetKansei_Zeinuki(ByVal p_intMonNo As Integer, ByVal p_intKojiCD As Integer, Optional ByVal conKei As DataConnection = Nothing, Optional ByVal conCom As DataConnection = Nothing) As KRS_KOJIKANSEI
    ' Follows the same steps as GetKansei, but every amount leaves out the tax columns. The
    ' connection parameters are ByVal here, so any connection created below is not handed back to
    ' the caller.
    Try
      Dim strSql As String
      Dim intFlg As KRS_KOJIKANSEI = KRS_KOJIKANSEI.NODATA
      If conKei Is Nothing Then
        conKei = New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
      End If
      If conCom Is Nothing Then
        conCom = New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
      End If

      Dim intZen As KRS_ZENKIKOJI
      ' Uses KojDecision's own connections, like GetKansei; only YES and BEFORE return early.
      intZen = KojDecision(p_intMonNo, p_intKojiCD)
      If intZen = KRS_ZENKIKOJI.YES Then
        ' 前期工事は未決定として返す
        Return KRS_KOJIKANSEI.MISYU
      ElseIf intZen = KRS_ZENKIKOJI.BEFORE Then
        ' 前処理期工事
        Return KRS_KOJIKANSEI.BEFORE
      End If

      Dim dtKOJIYOSO As DataTable

      ' 工事マスタ参照
      strSql = String.Format("SELECT * FROM KF22 WHERE 工事コード={0} ", p_intKojiCD)
      For Each dtr As DataRow In conCom.GetDataTable(strSql).Rows
        ' 未成工事計上
        If ElrezoFunc.CnvCInt(dtr("未成工事取扱区分"), 0) = 1 Then
          intFlg = KRS_KOJIKANSEI.YES
          Exit For
        End If

        Dim lngCompletionPrice As Long = 0
        Dim lngKariUriage As Long = 0
        Dim lngUriage As Long = 0

        ' 完成検索
        ' 工事別完成取得
        Dim StrBld As New StringBuilder
        ' Same grouped KF80 query as GetKansei without SUM of 消費税, so lngCompletionPrice below is
        ' a net debit/credit difference only.
        StrBld.AppendLine("SELECT KF10.工事要素区分, KF10.貸借区分")
        StrBld.AppendLine(",SUM(KF80.借方) AS 借方完成")
        StrBld.AppendLine(",SUM(KF80.貸方) AS 貸方完成")
        StrBld.AppendLine("FROM KF80 INNER JOIN KF10 ON KF80.内部科目コード=KF10.内部科目コード")
        StrBld.AppendLine("WHERE KF80.工事コード={0}")
        StrBld.AppendLine("  AND KF10.工事要素区分=9")
        StrBld.AppendLine("GROUP BY KF10.工事要素区分, KF10.貸借区分")

        strSql = String.Format(StrBld.ToString, p_intKojiCD)
        For Each drKei As DataRow In conKei.GetDataTable(strSql).Rows
          ' Example: 貸借区分 1 with debit 500 and credit 100 gives 400; otherwise 100 - 500 = -400.
          ' Each grouped row assigns rather than adds.
          If ElrezoFunc.CnvCInt(drKei("貸借区分"), 0) = 1 Then
            lngCompletionPrice = ElrezoFunc.CnvCLng(drKei("借方完成"), 0) - ElrezoFunc.CnvCLng(drKei("貸方完成"), 0)
          Else
            lngCompletionPrice = ElrezoFunc.CnvCLng(drKei("貸方完成"), 0) - ElrezoFunc.CnvCLng(drKei("借方完成"), 0)
          End If
        Next

        ' 仮計上金額
        StrBld.Clear()
        ' Only 貸方金額 is summed; the two tax columns used in GetKansei are left out.
        StrBld.AppendLine("SELECT SUM(KF76.貸方金額) AS 金額計")
        StrBld.AppendLine("FROM KF76 INNER JOIN KF10 ON KF76.貸方科目コード=KF10.内部科目コード")
        StrBld.AppendLine("WHERE KF76.月数<={0}")
        StrBld.AppendLine("  AND KF76.貸方工事コード={1}")
        StrBld.AppendLine("  AND KF10.工事要素区分 IN (9)")
        StrBld.AppendLine("  AND KF76.削除FLG IN (1,2)")
        strSql = String.Format(StrBld.ToString, p_intMonNo, p_intKojiCD)
        dtKOJIYOSO = conKei.GetDataTable(strSql)

        For Each drKei As DataRow In dtKOJIYOSO.Rows
          lngKariUriage = ElrezoFunc.CnvCLng(drKei("金額計"), 0)
        Next

        ' A zero combined total gives NO without reading KF25.
        If (lngCompletionPrice + lngKariUriage) = 0 Then
          intFlg = KRS_KOJIKANSEI.NO
          Exit For
        End If

        ' 工事台帳売上金額計
        ' 工事台帳売上金額取得
        StrBld.Clear()
        ' 請負金 only, matching the tax-excluded KF76 figure it is compared against.
        StrBld.AppendLine("SELECT SUM(KF25.請負金) AS 金額計")
        StrBld.AppendLine("FROM KF25")
        StrBld.AppendLine("WHERE 登録月数<={0}")
        StrBld.AppendLine("  AND 工事コード={1}")
        strSql = String.Format(StrBld.ToString, p_intMonNo, p_intKojiCD)
        For Each drKei As DataRow In conKei.GetDataTable(strSql).Rows
          lngUriage = ElrezoFunc.CnvCLng(drKei("金額計"), 0)
        Next
        ' Example: 請負金 total 1,000,000 and provisional 1,000,000 gives YES; any difference gives
        ' NO.
        If lngUriage = lngKariUriage Then
          intFlg = KRS_KOJIKANSEI.YES
        Else
          intFlg = KRS_KOJIKANSEI.NO
        End If
      Next

      Return intFlg

    Catch ex As Exception
      ElrezoMessage.ShowErrorMessage(ex, "")
      Return KRS_KOJIKANSEI.ERR
    End Try
  End Function
  ''' <summary>
  ''' 経理用現在年度・本年期首年月日・本年期末年月日
  ''' </summary>
  Public Shared Function MakeKeiriGenzaiNendoString(ByVal p_Mode As ENM_MAKE_GENZAINENDO) As String
    ' conCom is needed only for era conversion; the value itself is read from KF02 through conKei.
    Dim conCom As New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
    Dim conKei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
    Dim strRet As String = String.Empty
    Dim strSql As String
    Dim strField As String = String.Empty
    Dim intRet As Integer
    ' フィールド名取得
    Select Case p_Mode
      Case ENM_MAKE_GENZAINENDO.Nendo
        strField = "経理現在年度"
      Case ENM_MAKE_GENZAINENDO.FirstDay
        strField = "本年期首年月日"
      Case ENM_MAKE_GENZAINENDO.LastDay
        strField = "本年期末年月日"
    End Select
    ' This query uses ID=1, while the other KF02 reads in this class use
    ' ElrezoDefinition.KEIRI_CTLID.
    strSql = String.Format("SELECT {0} FROM KF02 WHERE ID=1", strField)
    intRet = ElrezoFunc.CnvCInt(conKei.ExecuteScaler(strSql), 0)

    Select Case p_Mode
      Case ENM_MAKE_GENZAINENDO.Nendo
        Select Case ElrezoEmsInfo.NengoKbn
          Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
            ' The stored year is padded to yyyy0101 so convertEra gets a full date. Example: 2024
            ' becomes 20240101, converted as year only.
            strRet = (ElrezoFunc.ConvertDate.convertEra(ElrezoFunc.CnvCInt(String.Format("{0}0101", intRet), 0), ElrezoDefinition.ENM_GNEGO_CONV.YearOnly, conCom))
          Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
            strRet = String.Format("{0}年", intRet)
        End Select
      Case ENM_MAKE_GENZAINENDO.FirstDay, ENM_MAKE_GENZAINENDO.LastDay
        Select Case ElrezoEmsInfo.NengoKbn
          Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
            ' Both the first-day and last-day columns are treated as yyyyMMdd integers. Example:
            ' Seireki with 20240401 gives 2024年4月1日 below.
            strRet = ElrezoFunc.ConvertDate.convertEra(intRet, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthAndDay, conCom)
          Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
            Dim dt As Date = ElrezoFunc.CnvDateToStr(intRet.ToString, "yyyyMMdd")
            strRet = String.Format("{0:yyyy年M月d日}", dt)
        End Select
    End Select

    Return strRet
  End Function
  ''' <summary>
  ''' 経理処理年月毎の文字列を返す
  ''' </summary>
  ''' <param name="GenzaiShoriMonth">処理月を現在処理月にするならTrue</param>
  ''' <param name="ShoriMonth">GenzaiShoriMonthをFalseにした場合に処理月数をセットする</param>
  ''' <returns>処理年月</returns>
  Public Shared Function GetKeiriShoriYM(ByVal GenzaiShoriMonth As Boolean, ByVal CtrlMode As ElrezoDefinition.ENM_SHORIYM_CTRLMODE, Optional ByRef ShoriMonth As Integer = 0) As String
    ' Gets the accounting processing month from KF02 or from the caller and always formats it in
    ' WindowDesp mode.
    Dim conDB As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
    Dim strSql As String
    Dim intMonthNo As Integer
    ' 現在処理月かどうかを判定
    If GenzaiShoriMonth = True Then
      ' Yotei reads 予定原価月数. Every other CtrlMode builds the column name from its integer value, so
      ' a mode whose value is 2 reads 現在月数システム2.
      Select Case CtrlMode
        Case ElrezoDefinition.ENM_SHORIYM_CTRLMODE.Yotei
          strSql = String.Format("SELECT 予定原価月数 FROM KF02 WHERE ID={0}", ElrezoDefinition.KEIRI_CTLID)
        Case Else
          strSql = String.Format("SELECT 現在月数システム{0} FROM KF02 WHERE ID={1}", CInt(CtrlMode), ElrezoDefinition.KEIRI_CTLID)
      End Select

      intMonthNo = ElrezoFunc.CnvCInt(conDB.ExecuteScaler(strSql), 0)
      ' The month read is written back through the ByRef ShoriMonth so the caller gets the number
      ' as well as the text.
      ShoriMonth = intMonthNo
    Else
      ' When GenzaiShoriMonth is False, the caller's ShoriMonth is formatted unchanged; its
      ' default of 0 falls outside every range MakeShoriYmString handles and yields an empty
      ' string.
      intMonthNo = ShoriMonth
    End If

    Return MakeShoriYmString(intMonthNo, ENM_MAKESHORIYM_MODE.WindowDesp)

  End Function
  ''' <summary>
  ''' 受注処理年月取得
  ''' </summary>
  ''' <param name="GenzaiShoriMonth">処理月を現在処理月にするならTrue</param>
  ''' <param name="ShoriMonth">GenzaiShoriMonthをFalseにした場合に処理月数をセットする</param>
  Public Shared Function GetJukiShoriYM(ByVal GenzaiShoriMonth As Boolean, Optional ByRef ShoriMonth As Integer = 0) As String
    ' Same pattern as GetKeiriShoriYM, but the month comes from JF000 in the order-entry database.
    Dim conDB As New DataConnection(ELREZOConnectionInfo.ConnectionStringJuk)
    Dim strSql As String
    Dim intMonthNo As Integer
    ' 現在処理月かどうかを判定
    If GenzaiShoriMonth = True Then
      strSql = String.Format("SELECT 現在月数 FROM JF000 WHERE ID=1")
      intMonthNo = ElrezoFunc.CnvCInt(conDB.ExecuteScaler(strSql), 0)
      ' Returned through the ByRef parameter as in GetKeiriShoriYM.
      ShoriMonth = intMonthNo
    Else
      intMonthNo = ShoriMonth
    End If

    Return MakeShoriYmString(intMonthNo, ENM_MAKESHORIYM_MODE.WindowDesp)

  End Function
  ''' <summary>
  ''' 給与処理年月取得
  ''' </summary>
  ''' <param name="GenzaiShoriMonth">処理月を現在処理月にするならTrue</param>
  ''' <param name="ShoriMonth">GenzaiShoriMonthをFalseにした場合に処理月数をセットする</param>
  Public Shared Function GetKyuyoShoriYM(ByVal GenzaiShoriMonth As Boolean, Optional ByRef ShoriMonth As Integer = 0 _
                                         , Optional ByVal Mode As ENM_MAKESHORIYM_MODE = ENM_MAKESHORIYM_MODE.WindowDesp) As String
    Dim conDB As New DataConnection(ELREZOConnectionInfo.ConnectionStringKyu)
    ' Joins the company settings row of the current company named in SF000 ID 1; if no row
    ' matches, all counters below stay 0.
    Dim strSql As String = "SELECT 現在処理月, 現在給与処理月数, 現在賞与処理月数, 区分2 FROM SF001 INNER JOIN SF000 ON SF001.会社コード = SF000.現在処理会社コード WHERE (SF000.ID = 1) "
    Dim cntKyu As Integer
    Dim cntSyou As Integer
    Dim updYN As Integer
    Dim tgtMode As Integer
    Dim cntShori As Integer
    Dim dt As DataTable = conDB.GetDataTable(strSql)

    Dim mode_ky As ENM_MAKESHORIYM_MODE_KY
    If dt.Rows.Count > 0 Then
      ' Each row overwrites the counters, so the last row read is used.
      For Each dr As DataRow In dt.Rows
        cntKyu = ElrezoFunc.CnvCInt(dr("現在給与処理月数"), 0)
        cntSyou = ElrezoFunc.CnvCInt(dr("現在賞与処理月数"), 0)
        updYN = ElrezoFunc.CnvCInt(dr("区分2"), 0)
        cntShori = ElrezoFunc.CnvCInt(dr("現在処理月"), 0)
      Next
    End If

    ' 現在処理月かどうかを判定
    If GenzaiShoriMonth = True Then
      ' tgtMode holds the month number being formatted; it is also returned through ShoriMonth
      ' when the current month is used.
      tgtMode = cntShori
      ShoriMonth = cntShori
    Else
      tgtMode = ShoriMonth
    End If

    ' Case clauses are tried in order. Months below 14 and 14 to 18 each pick an N variant only
    ' when 区分2 is at least 2 and the matching stored count equals tgtMode.
    Select Case tgtMode
      Case Is < 14
        ' Example: tgtMode 5, 区分2 = 2, 現在給与処理月数 = 5 gives KyuuyoN; with 現在給与処理月数 = 6, or 区分2 = 1,
        ' it gives Kyuuyo.
        If updYN >= 2 Then
          If cntKyu = tgtMode Then
            mode_ky = ENM_MAKESHORIYM_MODE_KY.KyuuyoN
          Else
            mode_ky = ENM_MAKESHORIYM_MODE_KY.Kyuuyo
          End If
        Else
          mode_ky = ENM_MAKESHORIYM_MODE_KY.Kyuuyo
        End If
      Case 14 To 18
        If updYN >= 2 Then
          If cntSyou = tgtMode Then
            mode_ky = ENM_MAKESHORIYM_MODE_KY.SyouyoN
          Else
            mode_ky = ENM_MAKESHORIYM_MODE_KY.Syouyo
          End If
        Else
          mode_ky = ENM_MAKESHORIYM_MODE_KY.Syouyo
        End If
      Case 20
        mode_ky = ENM_MAKESHORIYM_MODE_KY.Nencho
      ' Because earlier clauses take everything up to 18 and 20, Is < 34 receives 19 and 21 to 33.
      ' Likewise Is < 54 receives 39 and 41 to 53.
      Case Is < 34
        mode_ky = ENM_MAKESHORIYM_MODE_KY.KyuuyoZ
      Case 34 To 38
        mode_ky = ENM_MAKESHORIYM_MODE_KY.SyouyoZ
      Case 40
        mode_ky = ENM_MAKESHORIYM_MODE_KY.NenchoZ
      Case Is < 54
        mode_ky = ENM_MAKESHORIYM_MODE_KY.KyuuyoZZ
      Case 54 To 58
        mode_ky = ENM_MAKESHORIYM_MODE_KY.SyouyoZZ
      ' Values matched by no clause, such as 59 or 61, leave mode_ky at its default Kyuuyo.
      Case 60
        mode_ky = ENM_MAKESHORIYM_MODE_KY.NenchoZZ
    End Select

    ' The caller's Mode is passed through, but MakeShoriYmStringKy formats only WindowDesp,
    ' YearMonth and MonthOnly.
    Return MakeShoriYmStringKy(tgtMode, Mode, mode_ky)
  End Function
  ''' <summary>
  ''' 処理年月を作成する
  ''' </summary>
  ''' <param name="SyoriMonth">処理月数</param>
  ''' <param name="Mode">整形モード</param>
  Public Shared Function MakeShoriYmString(ByVal SyoriMonth As Integer, Optional ByVal Mode As ENM_MAKESHORIYM_MODE = ENM_MAKESHORIYM_MODE.WindowDesp) As String
    Dim conCom As New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
    Dim conKei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
    Dim strRet As String = String.Empty
    Dim strSql As String
    ' The column read from KF05 depends on the mode: 年月 for modes 0 to 4, the month-start or
    ' month-end date for the others.
    If Mode = ENM_MAKESHORIYM_MODE.WindowDesp _
    OrElse Mode = ENM_MAKESHORIYM_MODE.YearMonth _
    OrElse Mode = ENM_MAKESHORIYM_MODE.YearMonthSimple _
    OrElse Mode = ENM_MAKESHORIYM_MODE.MonthOnly _
    OrElse Mode = ENM_MAKESHORIYM_MODE.PrintHead Then
      strSql = String.Format("SELECT 年月 FROM KF05 WHERE 処理月数={0}", SyoriMonth)
    ElseIf Mode = ENM_MAKESHORIYM_MODE.FirstDay _
    OrElse Mode = ENM_MAKESHORIYM_MODE.FirstDayYM Then
      strSql = String.Format("SELECT 処理日範囲月初 FROM KF05 WHERE 処理月数={0}", SyoriMonth)
    ElseIf Mode = ENM_MAKESHORIYM_MODE.LastDay _
   OrElse Mode = ENM_MAKESHORIYM_MODE.LastDayYM Then
      strSql = String.Format("SELECT 処理日範囲月末 FROM KF05 WHERE 処理月数={0}", SyoriMonth)
    Else
      ' Returned before any query for a Mode outside the enum.
      Return String.Empty
    End If

    ' KF05 is looked up by 処理月数; a missing row leaves intYM at the 0 fallback.
    Dim intYM As Integer = ElrezoFunc.CnvCInt(conKei.ExecuteScaler(strSql), 0)

    ' 年月を文字列に変換
    Dim MakeStr As New Func(Of Integer, String)(
      Function(YM As Integer) As String
        Dim strWk As String = String.Empty
        Dim YMD As Integer
        ' Relies on the numeric order of ENM_MAKESHORIYM_MODE: modes 0 to 4 hold yyyyMM and get
        ' "01" appended (202404 becomes 20240401), modes 5 to 8 already hold yyyyMMdd. Reordering
        ' the enum would break this test.
        If Mode <= 4 Then
          YMD = ElrezoFunc.CnvCInt(YM.ToString + "01", 0)
        Else
          YMD = YM
        End If

        Select Case Mode
          Case ENM_MAKESHORIYM_MODE.WindowDesp
            Select Case ElrezoEmsInfo.NengoKbn
              Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
                strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonth, conCom) & "度"
              Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
                Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
                strWk = String.Format("{0:yyyy年M月度}", dt)
            End Select
          Case ENM_MAKESHORIYM_MODE.YearMonth
            Select Case ElrezoEmsInfo.NengoKbn
              Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
                strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonth, conCom)
              Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
                Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
                strWk = String.Format("{0:yyyy年M月}", dt)
            End Select
          Case ENM_MAKESHORIYM_MODE.YearMonthSimple
            Select Case ElrezoEmsInfo.NengoKbn
              Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
                strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthDelimiterSlash, conCom)
              Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
                Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
                strWk = String.Format("{0:yyyy/M}", dt)
            End Select
          Case ENM_MAKESHORIYM_MODE.MonthOnly
            Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
            strWk = String.Format("{0:M月}", dt)
          Case ENM_MAKESHORIYM_MODE.PrintHead
            Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
            Select Case ElrezoEmsInfo.NengoKbn
              Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
                ' A print heading shows the full year only for 処理月数 1 or a January month; other
                ' months show just the month. Example: Seireki 20240401 with 処理月数 4 gives 4月度.
                If SyoriMonth = 1 OrElse dt.Month = 1 Then
                  strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonth, conCom) & "度"
                Else
                  strWk = String.Format("{0:M月}", dt) & "度"
                End If
              Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
                If SyoriMonth = 1 OrElse dt.Month = 1 Then
                  strWk = String.Format("{0:yyyy年M月度}", dt)
                Else
                  strWk = String.Format("{0:M月}", dt) & "度"
                End If
            End Select
          Case ENM_MAKESHORIYM_MODE.FirstDay, ENM_MAKESHORIYM_MODE.LastDay
            Select Case ElrezoEmsInfo.NengoKbn
              Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
                strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthAndDay, conCom)
              Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
                Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
                strWk = String.Format("{0:yyyy年M月d日}", dt)
            End Select
          Case ENM_MAKESHORIYM_MODE.FirstDayYM, ENM_MAKESHORIYM_MODE.LastDayYM
            ' Month and day with a slash delimiter, with no year; the year style setting is not
            ' consulted in this branch.
            strWk = ElrezoFunc.ConvertDate.ConvertDateToStringAuto(YMD, ElrezoDefinition.ENM_GNEGO_CONV.MonthAndDayDelimiterSlash, False)
        End Select
        Return strWk
      End Function)
    ' 期を文字列に変換
    Dim MakeKiStr As New Func(Of String, String)(
      Function(Kessan As String) As String
        Dim strWk As String = String.Empty
        Dim intRet As Integer
        ' The year shown for closing periods is the current accounting year from KF02, not the
        ' KF05 value in intYM.
        strSql = String.Format("SELECT 経理現在年度 FROM KF02 WHERE ID={0}", ElrezoDefinition.KEIRI_CTLID)
        intRet = ElrezoFunc.CnvCInt(conKei.ExecuteScaler(strSql), 0)
        Select Case ElrezoEmsInfo.NengoKbn
          Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
            Dim strGENGO As String = String.Empty
            Dim ZENKI As Integer
            For Each dr As DataRow In ElrezoEmsInfo.CF000.Rows
              ' Walks the CF000 era columns from 5 down to 1, keeping the first whose offset
              ' leaves a positive year difference.
              For index = 5 To 1 Step -1
                strGENGO = ElrezoFunc.CnvCStr(dr(String.Format("年号{0}年号名称", index)), "")
                ZENKI = (intRet - ElrezoFunc.CnvCInt(dr(String.Format("年号{0}西暦変換数値", index)), 0))
                If ZENKI > 0 Then
                  Exit For
                End If
              Next
            Next

            ' Year 1 of an era is written as 元年. Example: a difference of 3 with the column 5 name
            ' gives that name followed by 3年.
            If ZENKI = 1 Then
              strWk = String.Format("{0}元年", strGENGO)
            Else
              strWk = String.Format("{0}{1}年", strGENGO, ZENKI)
            End If
          Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
            strWk = String.Format("{0}年", intRet)
        End Select
        ' The year and the closing label are joined with a full-width space.
        Return String.Format("{0}　{1}", strWk, Kessan)
      End Function)

    Select Case Mode
      Case ENM_MAKESHORIYM_MODE.WindowDesp
        ' Only 1 to 12, the three ENM_KESSAN_MONTH values and 16 to 19 produce text; any other
        ' SyoriMonth leaves strRet empty.
        Select Case SyoriMonth
          Case 1 To 12
            strRet = String.Format("当期：{0}", MakeStr(intYM))
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan1
            strRet = MakeKiStr("決算１")
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan2
            strRet = MakeKiStr("決算２")
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan3
            strRet = MakeKiStr("決算３")
          Case 16 To 19
            strRet = String.Format("翌期：{0}", MakeStr(intYM))
        End Select
      Case ENM_MAKESHORIYM_MODE.YearMonth
        Select Case SyoriMonth
          Case 1 To 12
            strRet = MakeStr(intYM)
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan1
            strRet = MakeKiStr("決算１")
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan2
            strRet = MakeKiStr("決算２")
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan3
            strRet = MakeKiStr("決算３")
          Case 16 To 19
            strRet = MakeStr(intYM)
        End Select
      ' FirstDay formats the date for any SyoriMonth, with no closing label and no range check.
      Case ENM_MAKESHORIYM_MODE.FirstDay
        strRet = MakeStr(intYM)
      Case ENM_MAKESHORIYM_MODE.LastDay, ENM_MAKESHORIYM_MODE.FirstDayYM, ENM_MAKESHORIYM_MODE.LastDayYM
        Select Case SyoriMonth
          Case 1 To 12
            strRet = MakeStr(intYM)
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan1
            ' Closing periods get the date followed by a full-width space and the closing label.
            strRet = String.Format("{0}　決算１", MakeStr(intYM))
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan2
            strRet = String.Format("{0}　決算２", MakeStr(intYM))
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan3
            strRet = String.Format("{0}　決算３", MakeStr(intYM))
          Case 16 To 19
            strRet = MakeStr(intYM)
        End Select
      ' These compact modes show the bare closing label instead of a date for closing periods.
      Case ENM_MAKESHORIYM_MODE.YearMonthSimple, ENM_MAKESHORIYM_MODE.MonthOnly, ENM_MAKESHORIYM_MODE.PrintHead
        Select Case SyoriMonth
          Case 1 To 12
            strRet = MakeStr(intYM)
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan1
            strRet = "決算１"
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan2
            strRet = "決算２"
          Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan3
            strRet = "決算３"
          Case 16 To 19
            strRet = MakeStr(intYM)
        End Select
    End Select

    Return strRet
  End Function

  Public Enum ENM_MAKESHORIYM_MODE2
    WindowDesp = 0
    YearMonth = 1
    MonthOnly = 2
  End Enum
  Public Enum ENM_MAKESHORIYM_MODE
    WindowDesp = 0
    YearMonth = 1
    YearMonthSimple = 2
    MonthOnly = 3
    PrintHead = 4
    FirstDay = 5
    LastDay = 6
    FirstDayYM = 7
    LastDayYM = 8
  End Enum
  Public Enum ENM_MAKESHORIYM_MODE_KY
    Kyuuyo = 0
    KyuuyoN = 1
    KyuuyoY = 2
    KyuuyoZ = 3
    KyuuyoZZ = 4
    Syouyo = 5
    SyouyoN = 6
    SyouyoZ = 7
    SyouyoZZ = 8
    Nencho = 9
    NenchoZ = 10
    NenchoZZ = 11
  End Enum
  ''' <summary>
  ''' 処理年月を作成する
  ''' </summary>
  ''' <param name="SyoriMonth">処理月数</param>
  Public Shared Function MakeShoriYmStringKy(ByVal SyoriMonth As Integer _
                                             , Optional ByVal Mode As ENM_MAKESHORIYM_MODE = ENM_MAKESHORIYM_MODE.WindowDesp _
                                             , Optional ByVal KyuMode As ENM_MAKESHORIYM_MODE_KY = ENM_MAKESHORIYM_MODE_KY.Kyuuyo) As String
    ' Used only by the era conversion inside the MakeStr lambda below.
    Dim conCom As New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
    Dim strRet As String = String.Empty

    ' 給与処理年月取得
    Dim intYM As Integer = GetShoriNengetuKy(SyoriMonth)

    ' 年月を文字列に変換
    Dim MakeStr As New Func(Of Integer, ENM_MAKESHORIYM_MODE, String)(
      Function(YM As Integer, formatmode As ENM_MAKESHORIYM_MODE) As String
        Dim strWk As String = String.Empty
        ' Always appends "01", so every value is treated as yyyyMM. Example: 202406 becomes
        ' 20240601.
        Dim YMD As Integer = ElrezoFunc.CnvCInt(YM.ToString + "01", 0)

        ' Only WindowDesp, YearMonth and MonthOnly are handled; any other mode yields an empty
        ' string.
        Select Case formatmode

          Case ENM_MAKESHORIYM_MODE.WindowDesp
            Select Case ElrezoEmsInfo.NengoKbn
              Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
                strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonth, conCom) & "度"
              Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
                Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
                strWk = String.Format("{0:yyyy年M月度}", dt)
            End Select
          Case ENM_MAKESHORIYM_MODE.YearMonth
            Select Case ElrezoEmsInfo.NengoKbn
              Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
                strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonth, conCom)
              Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
                Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
                strWk = String.Format("{0:yyyy年M月}", dt)
            End Select
          Case ENM_MAKESHORIYM_MODE.MonthOnly
            Dim dt As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
            strWk = String.Format("{0:M月}", dt)
        End Select
        Return strWk

      End Function)
    ' 年調を文字列に変換
    Dim MakeNencho As New Func(Of String, String)(
      Function(Nencho As String) As String
        Dim strWk As String = String.Empty
        ' The year is the first four characters of intYM. Example: 202412 gives 2024.
        Dim intRet As Integer = ElrezoFunc.CnvCInt(Left(intYM.ToString(), 4), 0)
        Select Case ElrezoEmsInfo.NengoKbn
          Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
            Dim strGengo As String
            Dim intNen As Integer

            strGengo = String.Empty
            For Each dr As DataRow In ElrezoEmsInfo.CF000.Rows
              ' Same era lookup as MakeKiStr in MakeShoriYmString, scanning columns 5 down to 1
              ' for the first positive year difference.
              For index = 5 To 1 Step -1
                strGengo = ElrezoFunc.CnvCStr(dr(String.Format("年号{0}年号名称", index)), "")
                intNen = (intRet - ElrezoFunc.CnvCInt(dr(String.Format("年号{0}西暦変換数値", index)), 0))
                If intNen > 0 Then
                  Exit For
                End If
              Next
            Next
            If intNen = 1 Then
              strWk = String.Format("{0}元年", strGengo)
            Else
              strWk = String.Format("{0}{1}年", strGengo, intNen)
            End If
          Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
            strWk = String.Format("{0}年", intRet)
        End Select
        ' Label first, then year. Example: Seireki with 2024 gives 本年年調：, a full-width space, then
        ' 2024年.
        Return String.Format("{0}　{1}", Nencho, strWk)
      End Function)

    ' Only WindowDesp adds the payroll, bonus or year-end label chosen by KyuMode; other modes
    ' return the bare formatted month.
    If Mode = ENM_MAKESHORIYM_MODE.WindowDesp Then
      Select Case KyuMode
        Case ENM_MAKESHORIYM_MODE_KY.Kyuuyo
          strRet = String.Format("給与：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.KyuuyoN
          strRet = String.Format("給与年調：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.KyuuyoY
          strRet = String.Format("翌年給与：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.KyuuyoZ
          strRet = String.Format("前年給与：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.KyuuyoZZ
          strRet = String.Format("前々年給与：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.Syouyo
          strRet = String.Format("賞与：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.SyouyoN
          strRet = String.Format("賞与年調：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.SyouyoZ
          strRet = String.Format("前年賞与：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.SyouyoZZ
          strRet = String.Format("前々年賞与：{0}", MakeStr(intYM, Mode))
        Case ENM_MAKESHORIYM_MODE_KY.Nencho
          strRet = MakeNencho("本年年調：")
        Case ENM_MAKESHORIYM_MODE_KY.NenchoZ
          strRet = MakeNencho("前年年調：")
        Case ENM_MAKESHORIYM_MODE_KY.NenchoZZ
          strRet = MakeNencho("前々年年調：")
      End Select

    Else
      strRet = String.Format("{0}", MakeStr(intYM, Mode))
    End If

    Return strRet
  End Function

  ''' <summary>
  ''' SyoriMonth is passed straight to date conversion as a yyyyMMdd value. The year style comes
  ''' from 年表示 in CF000, not from ElrezoEmsInfo.NengoKbn.
  ''' </summary>
  Public Shared Function MakeShoriYmdStringKy(ByVal SyoriMonth As Integer) As String
    Dim conCom As New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)

    '管理日付のモードを取得
    Dim strSql As String = String.Format("SELECT * FROM CF000 WHERE ID={0}", CInt(ElrezoDefinition.ENM_KRS_OTHER.NengoID))
    ' Reads the CF000 row selected by NengoID; with several rows the last one wins, and with none
    ' ymdMode keeps its default of zero.
    Dim dt As DataTable = conCom.GetDataTable(strSql)
    Dim ymdMode As ElrezoDefinition.ENM_YEAR_DSP
    For Each dr As DataRow In dt.Rows
      ymdMode = ElrezoFunc.CnvCInt(dr("年表示"), 0)
    Next

    ' 年月を文字列に変換
    Dim MakeStr As New Func(Of Integer, String)(
      Function(YM As Integer) As String
        Dim strWk As String = String.Empty

        ' The lambda formats SyoriMonth whatever argument it receives. Example: Seireki with
        ' 20240315 gives 2024年3月15日.
        Dim YMD As Integer = SyoriMonth
        Select Case ymdMode
          Case ElrezoDefinition.ENM_YEAR_DSP.Gengou
            strWk = ElrezoFunc.ConvertDate.convertEra(YMD, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthAndDay, conCom)
          Case ElrezoDefinition.ENM_YEAR_DSP.Seireki
            Dim dtymd As Date = ElrezoFunc.CnvDateToStr(YMD.ToString, "yyyyMMdd")
            strWk = String.Format("{0:yyyy年M月d日}", dtymd)
        End Select
        Return strWk
      End Function)


    Return MakeStr(SyoriMonth)

  End Function

  ''' <summary>
  ''' 表示年月取得（給与）
  ''' </summary>
  ''' <returns>YYYYMMの数値で返す</returns>
  Private Shared Function GetShoriNengetuKy(ByVal intTuki As Integer) As Integer
    ' Returns the stored yyyyMM value for a payroll month number, read from the current company's
    ' SF001 row.
    Dim conKyu As New DataConnection(ELREZOConnectionInfo.ConnectionStringKyu)

    Dim strSql As String
    Dim StrSyoRi As String
    ' The column name comes from the month number. Example: 5 reads 年月5, 40 reads 年度40.
    Select Case intTuki
      Case 20, 40, 60
        StrSyoRi = String.Format("年度{0}", intTuki)
      Case Else
        StrSyoRi = String.Format("年月{0}", intTuki)
    End Select
    strSql = String.Format("SELECT {0} AS 年月 FROM SF001 INNER JOIN SF000 ON SF001.会社コード = SF000.現在処理会社コード WHERE SF000.ID = 1", StrSyoRi)

    ' Yields 0 if there is no matching row or the value cannot be converted.
    Return ElrezoFunc.CnvCInt(conKyu.ExecuteScaler(strSql), 0)
  End Function

  ''' <summary>
  ''' Looks up the time display setting for a payroll month, then formats through the overload that
  ''' takes ENM_TIMEDSP_MODE.
  ''' </summary>
  Public Shared Function ConvLongTime(ByVal intMin As Integer, Optional ByVal SyoriMonth As Integer = 0) As String
    Dim conKyu As New DataConnection(ELREZOConnectionInfo.ConnectionStringKyu)
    Dim strSyoriM As String
    ' A SyoriMonth of 0 means the current processing month, which is then taken by a subquery
    ' inside the SQL itself.
    If SyoriMonth <> 0 Then
      strSyoriM = String.Format("{0}", SyoriMonth)
    Else
      strSyoriM = "(SELECT 現在処理月 FROM SF001 WHERE 会社コード = (SELECT 現在処理会社コード FROM SF000 WHERE ID = 1))"
    End If

    Dim StrBld As New StringBuilder
    With StrBld
      .AppendLine("SELECT ")
      .AppendLine("時間換算区分 ")
      .AppendLine("FROM SF010 ")
      .AppendLine("WHERE ")
      ' The company is always the current company recorded in SF000 ID 1.
      .AppendLine("会社コード = (SELECT 現在処理会社コード FROM SF000 WHERE ID = 1) AND ")
      .AppendFormat("処理月数 = {0} ", strSyoriM)
    End With
    Dim dt As DataTable = conKyu.GetDataTable(StrBld.ToString)
    Dim DspKbn As ElrezoCmnFunc.ENM_TIMEDSP_MODE
    ' The last row read wins; with no row DspKbn stays 0, which matches neither display case, so
    ' the formatted result is empty.
    For Each dr As DataRow In dt.Rows
      DspKbn = ElrezoFunc.CnvCInt(dr("時間換算区分"), 0)
    Next
    ' The argument is typed ENM_TIMEDSP_MODE, so the overload taking a display mode is called
    ' rather than this one.
    Return ConvLongTime(intMin, DspKbn)
  End Function
  Public Shared Function ConvLongTime(ByVal intMin As Integer, Optional ByVal DspKbn As ElrezoCmnFunc.ENM_TIMEDSP_MODE = ElrezoCmnFunc.ENM_TIMEDSP_MODE.TIMEDSP_60) As String
    Dim minusflg As Boolean = False
    Dim WkStr As String = ""
    ' The sign is removed before splitting so integer division and Mod work on a positive value;
    ' it is added back at the end.
    If intMin < 0 Then
      minusflg = True
      intMin = intMin * -1
    End If
    ' Example: 90 minutes gives intH 1 and intM 30.
    Dim intH As Integer = intMin \ 60     ' ----- 時間
    Dim intM As Integer = intMin Mod 60   ' ----- 分

    Select Case DspKbn
      Case ElrezoCmnFunc.ENM_TIMEDSP_MODE.TIMEDSP_10
        ' Minutes are turned into hundredths of an hour and truncated. Example: 30 gives 50, so 90
        ' minutes prints 1.50; 20 gives 33, printing 1.33.
        Dim newM As Integer = (intM * 100) \ 60
        WkStr = String.Format("{0}.{1:00}", intH, newM)
      Case ElrezoCmnFunc.ENM_TIMEDSP_MODE.TIMEDSP_60
        ' Example: 90 minutes prints 1:30.
        WkStr = String.Format("{0}:{1:00}", intH, intM)
    End Select
    ' Example: -90 minutes with TIMEDSP_60 prints -1:30.
    If minusflg = True Then
      WkStr = "-" & WkStr
    End If

    Return WkStr

  End Function
  ''' <summary>
  ''' Matches the 時間換算区分 values read from SF010: 1 prints hours with a decimal fraction, 2 prints
  ''' h:mm.
  ''' </summary>
  Public Enum ENM_TIMEDSP_MODE
    TIMEDSP_10 = 1
    TIMEDSP_60 = 2
  End Enum
End Class
