' Holds the program's fixed Japanese message texts as public String constants on a single class,
' so that callers name a message by its constant instead of repeating the wording. There are no
' methods, fields or shared state: every member is a Const, so each value is fixed at compile time
' and is read through the type name without creating an instance. The members fall into groups:
' database connection failures, missing master or control records, yes/no confirmation questions,
' completion notices, required-input warnings, range and invalid-value warnings, in-use and
' locking errors, and individual-number checks. Multi-line texts are built only by joining
' literals with vbCrLf, and the compiler folds each one into a single constant string.
Namespace ElrezoCmn
''' <summary>
''' Because these are Const members, .NET copies each string into every compiled caller at its point
''' of use. After a text is changed, any separately built assembly that uses it must be rebuilt, or
''' it keeps the old wording. No constructor is declared, so VB supplies a public default one, but
''' an instance adds nothing. Refer to members as KysMsg.KYS_MSG_DBERROR and so on.
''' </summary>
Public Class KysMsg
    ''共通メッセージ
    Public Const KYS_MSG_DBCONNECTFAILED_KEIRI2 As String = "管理データベースの接続に失敗しました。"                                           '給与・経理システム共通データベース接続エラー 
    ''' <summary>
    ''' The DBCONNECTFAILED constants share the same closing phrase, "connection to the … database
    ''' failed", and differ only in the database named before it. The suffix (KEIRI2, KY, CMN, KR,
    ''' WK, MST, HKN) is the only thing a caller uses to choose among them, so an added database
    ''' follows the same pattern with its own suffix.
    ''' </summary>
    Public Const KYS_MSG_DBCONNECTFAILED_KY As String = "給与データベースの接続に失敗しました。"                                              '給与システム・データベース接続エラー 
    Public Const KYS_MSG_DBCONNECTFAILED_CMN As String = "共通データベースの接続に失敗しました。"                                                          '共通データベース接続エラー
    Public Const KYS_MSG_DBCONNECTFAILED_KR As String = "経理データベースの接続に失敗しました。"                                                          '経理システム・データベース接続エラー
    Public Const KYS_MSG_DBCONNECTFAILED_WK As String = "ワークデータベースの接続に失敗しました。"                                                          'ワークシステム・データベース接続エラー
    Public Const KYS_MSG_DBCONNECTFAILED_MST As String = "マスタデータベースの接続に失敗しました。"                                                          'マスタシステム・データベース接続エラー
    ''' <summary>
    ''' Closes the connection-failure set. Below it the texts switch to other kinds of message, so a
    ''' caller looking for a database-specific wording will find it only in the group above.
    ''' </summary>
    Public Const KYS_MSG_DBCONNECTFAILED_HKN As String = "保険データベースの接続に失敗しました。"                                                          '保険情報・データベース接続エラー
    ''' <summary>
    ''' Unlike the error statements around it, this text is a question asking whether to run the
    ''' annual aggregation. It fits a prompt where the caller branches on the user's answer, not a
    ''' plain notice.
    ''' </summary>
    Public Const KYS_MSG_NENKANSYUKEI As String = "年間集計処理を行いますか？"                                                                              '年間集計確認
    ''' <summary>
    ''' A general database-failure text that names no particular database. The DBCONNECTFAILED set
    ''' above is the one to use when the failing database is known.
    ''' </summary>
    Public Const KYS_MSG_DBERROR As String = "データベース障害が発生しました。"                                                                             '共通データベースエラー
    ''' <summary>
    ''' The NOENTRY texts that start here report that a required master, control, calendar or
    ''' parameter record is absent. Some say the record is "not correctly registered", such as the
    ''' calendar file and the monthly accounting information; others say only "not registered". The
    ''' wording is fixed per constant and is not assembled from parts.
    ''' </summary>
    Public Const KYS_MSG_CMNNENGONOENTRY As String = "年号マスタが登録されていません。"                                                                    '年号未登録
    Public Const KYS_MSG_CALENDARNOENTRY As String = "カレンダファイルが正しく登録されていません。"                                                          'カレンダ未登録
    Public Const KYS_MSG_KRCTLNOENTRY As String = "経理コントロールが登録されていません。"                                                                  '経理コントロール未登録
    Public Const KYS_MSG_KRMONTHLYNOENTRY As String = "経理月別情報が正しく登録されていません。"                                                            '月別データ未登録
    Public Const KYS_MSG_KOTEKMKNOENTRY As String = "固定科目マスタが正しく登録されていません。"                                                            '固定科目未登録
    Public Const KYS_MSG_KYCTLNOENTRY As String = "給与コントロールが登録されていません。"                                                                  '給与コントロール未登録
    Public Const KYS_MSG_SHORIYMNOENTRY As String = "会社別処理年月テーブルが正しく登録されていません。"                                                    '会社別処理年月未登録
    Public Const KYS_MSG_KAISHANOENTRY As String = "会社情報ファイルが登録されていません。"                                                                 '会社情報未登録
    ''' <summary>
    ''' Reports that a data number could not be issued. This is a numbering failure, not a missing
    ''' record, even though it sits among the NOENTRY texts.
    ''' </summary>
    Public Const KYS_MSG_NIPPODATANOERR As String = "データ№の発番が出来ませんでした。"                                                                    'データ№発番エラー
    Public Const KYS_MSG_TINGINPARANOENTRY As String = "賃金台帳パラメータが登録されていません。"                                                          '賃金台帳パラメータ未登録
    ''' <summary>
    ''' SHOZEIKOUNOENTRY and SHOZEIOTSUNOENTRY differ only in the bracketed column marker, 【甲欄】 or
    ''' 【乙欄】. A caller must pick the one that matches the bonus tax table it failed to find.
    ''' </summary>
    Public Const KYS_MSG_SHOZEIKOUNOENTRY As String = "賞与税率テーブル【甲欄】が登録されていません。"
    Public Const KYS_MSG_SHOZEIOTSUNOENTRY As String = "賞与税率テーブル【乙欄】が登録されていません。"
    ''' <summary>
    ''' The two employee-master texts are told apart by the bracket after the master name. This one
    ''' names 【計算情報】; SYAINNIPPONOENTRY below names 【日報集計】.
    ''' </summary>
    Public Const KYS_MSG_SYAINCALCMSTNOENTRY As String = "社員マスタ【計算情報】が登録されていません。"
    ''' <summary>
    ''' States that the history record for the chosen month has already been made. It reports a
    ''' duplicate, so it suits the case where creating the record again is refused.
    ''' </summary>
    Public Const KYS_MSG_RIREKIEXIST As String = "指定された月の履歴レコードは既に作成されています。"
    Public Const KYS_MSG_NENDONOENTRY As String = "会社別処理年月に年度が未登録です。"                                                                      'KSWNYT 年度未登録
    Public Const KYS_MSG_SYAINNIPPONOENTRY As String = "社員マスタ【日報集計】が登録されていません。"                                                      'SYSYAI
    Public Const KYS_MSG_HIYATOINOENTRY As String = "日雇健康保険テーブルが登録されていません。"                                                            'HIHKNTBL
    Public Const KYS_MSG_KYUYOPARANOENTRY As String = "給与パラメータが登録されていません。"                                                                 'KYUPARA
    ''' <summary>
    ''' The account master and prefecture master texts both say "not correctly registered". This
    ''' matches the stronger wording used for the calendar and monthly information above.
    ''' </summary>
    Public Const KYS_MSG_KMKNOENTRY As String = "科目マスタが正しく登録されていません。"                                                                   '科目マスタ未登録
    Public Const KYS_MSG_KYKENNOENTRY As String = "都道府県マスタが正しく登録されていません。"                                                             '都道府県マスタ未登録
    ''' <summary>
    ''' Every ASK constant from here through ASKCOPY ends with "よろしいですか？" (is that all right?). Each
    ''' one is a yes/no confirmation, and the caller is expected to go on only on a positive answer.
    ''' </summary>
    Public Const KYS_MSG_ASKCSVOUT As String = "ＣＳＶ出力を開始します。よろしいですか？"                                                                  'ＣＳＶ出力問いかけ
    Public Const KYS_MSG_ASKPRINT As String = "印刷を開始します。よろしいですか？"                                                                          '印刷問いかけ
    ''' <summary>
    ''' ASKCANCEL warns that the entered content will be cleared, while ASKBACK on the next line
    ''' warns that it will be discarded. Choose by the action the screen takes, since the two texts
    ''' are not interchangeable.
    ''' </summary>
    Public Const KYS_MSG_ASKCANCEL As String = "入力された内容をクリアします。よろしいですか？"                                                             '中止問いかけ
    Public Const KYS_MSG_ASKBACK As String = "入力された内容は破棄されます。よろしいですか？"                                                              '戻る問いかけ
    ''' <summary>
    ''' The pair ASKMAKESHIWAKE and ASKDELSHIWAKE confirm starting and deleting the automatic
    ''' journal entries. They differ only in the verb.
    ''' </summary>
    Public Const KYS_MSG_ASKMAKESHIWAKE As String = "自動仕訳を開始します。よろしいですか？"                                                                '自動仕訳問いかけ
    Public Const KYS_MSG_ASKDELSHIWAKE As String = "自動仕訳を削除します。よろしいですか？"                                                                '自動仕訳削除問いかけ
    Public Const KYS_MSG_ASKADD As String = "入力された内容を登録します。よろしいですか？"                                                                 '登録問いかけ
    Public Const KYS_MSG_ASKDELETE As String = "指定されたデータを削除します。よろしいですか？"                                                            '削除問いかけ
    Public Const KYS_MSG_ASKUPDATE As String = "入力された内容を更新します。よろしいですか？"                                                              '更新問いかけ
    ''' <summary>
    ''' This copy confirmation speaks of "selected" data, while ASKDELETE speaks of "specified"
    ''' data. The wording belongs to each constant.
    ''' </summary>
    Public Const KYS_MSG_ASKCOPY As String = "選択されたデータを複写します。よろしいですか？"                                                              '複写確認
    ''' <summary>
    ''' ADDED, UPDATED and DELETED are past-tense completion notices that ask nothing. They pair
    ''' with ASKADD, ASKUPDATE and ASKDELETE, which ask before the action.
    ''' </summary>
    Public Const KYS_MSG_ADDED As String = "データが登録されました。"                                                                                      '登録通知
    Public Const KYS_MSG_UPDATED As String = "データが更新されました。"                                                                                     '更新通知
    Public Const KYS_MSG_DELETED As String = "データが削除されました。"                                                                                     '削除通知
    ''' <summary>
    ''' The file-output confirmation and the overwrite question below it are separate texts. The
    ''' overwrite one says that an existing file was found and asks whether to overwrite it.
    ''' </summary>
    Public Const KYS_MSG_ASKFILEOUT As String = "ファイルを出力します。よろしいですか？"                                                                    'ファイル出力問いかけ
    Public Const KYS_MSG_ASKFILEOVERWRITE As String = "既存のファイルが存在します。上書きしますか？"                                                        'ファイル上書き問いかけ
    ''' <summary>
    ''' Joining with vbCrLf is allowed in a Const because vbCrLf is itself a constant. The result is
    ''' two lines: the statement that the processing year-month will be created, then the
    ''' confirmation question on a line of its own.
    ''' </summary>
    Public Const KYS_MSG_ASKMAKENEWYM As String = "処理年月を作成します。" & vbCrLf & "よろしいですか？"                                                    '処理年月作成問い合わせ
    ''' <summary>
    ''' Despite the constant's name, the text asks whether to start year-end adjustment processing.
    ''' It is laid out like ASKMAKENEWYM, with the question on a second line.
    ''' </summary>
    Public Const KYS_MSG_ASKMAKENEW As String = "年調処理を開始します。" & vbCrLf & "よろしいですか？"                                                      '年調処理確認
    ''' <summary>
    ''' Each "vbCrLf &amp; vbCrLf" makes one blank line, so this text has five lines. They are: the
    ''' bulk-change statement, a blank line, the warning that the affiliation master and all work
    ''' daily reports up to the current month are changed, a blank line, and the question. The
    ''' question's leading spaces only indent it, so how they look depends on the display font. The
    ''' statement runs over three source lines through implicit continuation after "&amp;".
    ''' </summary>
    Public Const KYS_MSG_ASKYOTEIUP As String = "予定日当単価を一括変更します。" & vbCrLf & vbCrLf & " " &
                                                "所属マスタ と 作業日報 の当月以前が全て変更されます。 " & vbCrLf & vbCrLf &
    "                   よろしいですか？"                                                                  '予定単価一括更新確認
    ''' <summary>
    ''' Same five-line layout as ASKYOTEIUP, but the warning limits the change to the current
    ''' month's work daily reports only. The middle line contains a full-width space around 当月分,
    ''' which is part of the text.
    ''' </summary>
    Public Const KYS_MSG_ASKYOTEIUPM As String = "当月分の予定日当単価を一括変更します。   " & vbCrLf & vbCrLf &
                                                 "作業日報 の　当月分　全てが変更されます。 " & vbCrLf & vbCrLf &
    "              よろしいですか？"                                                                 '予定単価(当月のみ)一括更新確認
    ''' <summary>
    ''' A two-part warning: data that has been initialised cannot be restored, then, after a blank
    ''' line, a question asking whether to really recreate it. It is a confirmation, so the caller
    ''' branches on the answer before clearing anything.
    ''' </summary>
    Public Const KYS_MSG_DATADELETE As String = "初期化されたデータは復元できません！ " & vbCrLf & vbCrLf &
                                                " 本当に再作成してもよろしいですか？ "                                                                '再作成初期化メッセージ
    'エラーメッセージ
    Public Const KYS_MSG_NENTYOU_KYUYO As String = "現在、給与同時処理の年末調整計算中です。 " & vbCrLf & vbCrLf & vbCrLf &
                                                " ★年調給与同時を取消す場合は、 " & vbCrLf & vbCrLf & _
                                                "   単独で給与計算を行って下さい。"                                       '給与処理時の年調メッセージ
    ''' <summary>
    ''' The NENTYOU texts all open with the same "year-end adjustment calculation in progress"
    ''' sentence. They differ by mode: alongside salary (KYUYO), alongside bonus (SYOUYO), or alone
    ''' (TANDOKU). This variant tells the user to run the salary-simultaneous adjustment again after
    ''' daily-report processing.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_KYUYO2 As String = "現在、給与同時処理の年末調整計算中です。 " & vbCrLf & vbCrLf &
                                                " 日報処理後は再度、給与同時年調処理を実行して下さい。  "                                                             '給与処理時の年調メッセージ
    ''' <summary>
    ''' Ends in a question asking whether to cancel the simultaneous adjustment and run the salary
    ''' calculation. The caller needs a yes/no answer here, unlike the instruction-only variants.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_KYUYO3 As String = "現在、給与同時処理の年末調整計算中です。 " & vbCrLf & vbCrLf &
                                                " 年調同時処理を取消し、給与計算を行いますか？"                              '給与処理時の年調メッセージ
    ''' <summary>
    ''' Three vbCrLf give two blank lines before the starred line. That line says only the salary
    ''' month now being calculated can be chosen.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_KYUYO4 As String = "現在、給与同時処理の年末調整計算中です。 " & vbCrLf & vbCrLf & vbCrLf &
                                                " ★現在計算中の給与処理月以外は選択できません。"                                              '給与処理時の年調メッセージ
    ''' <summary>
    ''' Mirrors the salary version for bonuses: the same three-then-two line breaks, and an explicit
    ''' " _" continuation mixed with implicit continuation after "&amp;". Both forms join into one
    ''' constant.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_SYOUYO As String = "現在、賞与同時処理の年末調整計算中です。 " & vbCrLf & vbCrLf & vbCrLf &
                                                " ★年調賞与同時を取消す場合は、 " & vbCrLf & vbCrLf & _
                                                "   単独で賞与計算を行って下さい。"                                       '賞与処理時の年調メッセージ
    ''' <summary>
    ''' Asks whether to cancel the bonus-simultaneous adjustment and run the bonus calculation. It
    ''' is the bonus counterpart of NENTYOU_KYUYO3.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_SYOUYO2 As String = "現在、賞与同時処理の年末調整計算中です。 " & vbCrLf & vbCrLf &
                                                " 年調同時処理を取消し、賞与計算を行いますか？"                               '賞与処理時の年調メッセージ
    ''' <summary>
    ''' The TANDOKU texts open with a shorter sentence that does not mention salary or bonus. This
    ''' one tells the user to redo the adjustment after daily-report processing.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_TANDOKU As String = "現在、年末調整計算中です。 " & vbCrLf & vbCrLf &
                                                " 日報処理後は再度、年調処理を実行して下さい。  "                             '単独年末調整メッセージ
    ''' <summary>
    ''' Asks the user to reprocess the adjustment later, without naming daily reports. Choose
    ''' between this and TANDOKU by which instruction applies.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_TANDOKU2 As String = "現在、年末調整計算中です。 " & vbCrLf & vbCrLf &
                                                " 後ほど、年調処理を再処理して下さい。  "                             '単独年末調整メッセージ
    ''' <summary>
    ''' Asks whether to switch from the standalone adjustment to the salary-simultaneous one.
    ''' TANDOKU4 below asks the same for the bonus-simultaneous one.
    ''' </summary>
    Public Const KYS_MSG_NENTYOU_TANDOKU3 As String = "現在、単独年末調整計算中です。 " & vbCrLf & vbCrLf & _
                                                " 給与同時年調処理に切り替えますか？  "                               '単独年末調整メッセージ
    Public Const KYS_MSG_NENTYOU_TANDOKU4 As String = "現在、単独年末調整計算中です。 " & vbCrLf & vbCrLf & _
                                                " 賞与同時年調処理に切り替えますか？  "                               '単独年末調整メッセージ
    ''' <summary>
    ''' Combines a success notice, that the year-end update finished normally, with a question. The
    ''' question asks whether to change the wage ledger's deduction columns to the same layout as
    ''' the payslip, and the last line warns that this can be done only right after the year-end
    ''' update. Full-width spaces at the start of the later lines indent them under the bullet.
    ''' </summary>
    Public Const KYS_MSG_DAICHONOCHG As String = "年調更新は正常に終了しました。" & vbCrLf & vbCrLf & vbCrLf &
                                                   "● 新年度に更新するにあたり、賃金台帳の控除項目欄を    " & vbCrLf & vbCrLf &
                                                  "　　支給明細書と同一のレイアウトに変更設定しますか？" & vbCrLf & vbCrLf &
                                                  "　　（この処理は、年末調整更新直後しか処理できません）"
    ''''2014/06 追加START
    '''2014/07/24 配賦計算有無チェックメッセージ
    Public Const KYS_MSG_HAIFUKBNCHK As String = "所属マスタと配賦計算有無区分が異なります！ " & vbCrLf & vbCrLf &
                                              " 訂正して下さい。 "
    ''''2014/06 追加END

    '2014/12追加START
    Public Const KYS_MSG_JUKISYUNOENTRY As String = "入力された機種は登録されていません。"                                                              '機種未登録
    ''' <summary>
    ''' Reports that the asset account entered is not registered. Like the texts that follow, it
    ''' starts with "入力された", meaning it concerns a value the user typed in.
    ''' </summary>
    Public Const KYS_MSG_SISANCDNOENTRY As String = "入力された資産科目は登録されていません。"                                                              '資産科目未登録
    ''' <summary>
    ''' The KARI and KASHI constants differ by debit (借方) or credit (貸方), and by account kind: plain
    ''' account code, salary account, or statutory welfare cost account. Six separate texts cover
    ''' the six combinations.
    ''' </summary>
    Public Const KYS_MSG_KARIKMKNOENTRY As String = "入力された借方科目コードは登録されていません。"                                                        '科目未登録
    Public Const KYS_MSG_KARIKYUKMKNOENTRY As String = "入力された借方給与科目コードは登録されていません。"                                                '科目未登録
    Public Const KYS_MSG_KARIFUKURINOENTRY As String = "入力された借方法定福利費科目コードは登録されていません。"                                          '科目未登録
    Public Const KYS_MSG_KASHIKMKNOENTRY As String = "入力された貸方科目コードは登録されていません。"                                                      '科目未登録
    Public Const KYS_MSG_KASHIKYUKMKNOENTRY As String = "入力された貸方給与科目コードは登録されていません。"                                               '科目未登録
    Public Const KYS_MSG_KASHIFUKURINOENTRY As String = "入力された貸方法定福利費科目コードは登録されていません。"                                         '科目未登録
    ''' <summary>
    ''' Although its name carries KASHI, the text says only "construction code not registered". It
    ''' is identical to KOJICDNOENTRY, but each is its own constant, so editing one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Const KYS_MSG_KASHIKOJINOENTRY As String = "入力された工事コードは登録されていません。"                                                          '工事未登録
    ''' <summary>
    ''' Same text as JOSUNOENTRY further down: the slip number entered is not registered. The two
    ''' are independent constants.
    ''' </summary>
    Public Const KYS_MSG_DENPYONOENTRY As String = "入力された伝票番号は登録されていません。"                                                              '仕訳未登録
    '2014/12追加END
    '2014/07 追加START
    Public Const KYS_MSG_KOJICDNOENTRY As String = "入力された工事コードは登録されていません。"                                                            '工事コード未登録
    ''' <summary>
    ''' The code-not-registered texts from here on share the form "入力された&lt;code&gt;は登録されていません".
    ''' Each constant names one kind of code, so a lookup failure should use the one for the field
    ''' that was checked.
    ''' </summary>
    Public Const KYS_MSG_KOSHUCDNOENTRY As String = "入力された工種コードは登録されていません。"                                                            '工種コード未登録
    Public Const KYS_MSG_SYAINCDNOENTRY As String = "入力された社員コードは登録されていません。"                                                            '社員コード未登録
    Public Const KYS_MSG_SHOKUCDNOENTRY As String = "入力された職種コードは登録されていません。"                                                           '職種コード未登録
    Public Const KYS_MSG_COMPCDNOENTRY As String = "入力された会社コードは登録されていません。"                                                             '会社コード未登録
    ''' <summary>
    ''' COMPBANKCDNOENTRY and KAISHAGINKONOENTRY carry the identical payout-bank text. Either
    ''' produces the same wording.
    ''' </summary>
    Public Const KYS_MSG_COMPBANKCDNOENTRY As String = "入力された払出銀行コードは登録されていません。"                                                     '払出銀行コード未登録
    Public Const KYS_MSG_BUCDNOENTRY As String = "入力された部コードは登録されていません。"                                                                '部コード未登録
    Public Const KYS_MSG_GINKONOENTRY As String = "入力された銀行コードは登録されていません。"                                                              '銀行コード未登録
    Public Const KYS_MSG_KAISHAGINKONOENTRY As String = "入力された払出銀行コードは登録されていません。"                                                    '払出銀行コード未登録
    Public Const KYS_MSG_SHITENNOENTRY As String = "入力された支店コードは登録されていません。"                                                             '支店コード未登録
    Public Const KYS_MSG_JOSUNOENTRY As String = "入力された伝票番号は登録されていません。"                                                                 '仕訳未登録
    Public Const KYS_MSG_KYUYOKMKNOENTRY As String = "入力された給与科目コードは登録されていません。"                                                       '科目未登録
    Public Const KYS_MSG_FUKURIKMKNOENTRY As String = "入力された法定福利費科目コードは登録されていません。"                                               '科目未登録
    Public Const KYS_MSG_MIHARAIKMKNOENTRY As String = "入力された未払費用科目コードは登録されていません。"                                                 '科目未登録
    Public Const KYS_MSG_HOJOUCHINOENTRY As String = "入力された補助内訳コードは登録されていません。"                                                       '補助内訳未登録
    Public Const KYS_MSG_KACDNOENTRY As String = "入力された課コードは登録されていません。"                                                                 '課コード未登録
    ''' <summary>
    ''' Refers to a parameter the user entered, not to a stored control record. That sets it apart
    ''' from the control-record texts near the top.
    ''' </summary>
    Public Const KYS_MSG_SYSPARANOENTRY As String = "入力されたパラメータは登録されていません。"                                                           'システムパラメータ未登録
    ''' <summary>
    ''' Reports that the entered year-month has no calendar entry. CALENDARNOENTRY, by contrast,
    ''' reports that the calendar file itself is not correctly registered.
    ''' </summary>
    Public Const KYS_MSG_CALENDARYMNOENTRY As String = "入力された年月はカレンダーに登録されていません。"                                                   'カレンダー未登録
    ''' <summary>
    ''' The NOINPUT texts all take the form "&lt;field&gt;が未入力です" and ask nothing. They report that
    ''' a required field was left empty, not that its value is wrong.
    ''' </summary>
    Public Const KYS_MSG_TOROKUNAMENOINPUT As String = "登録名が未入力です。"                                                                               '登録名未入力警告      
    ''' <summary>
    ''' TEKIYOUNOINPUT and TEKIYONOINPUT further down have the same text. So do DENPYONOINPUT and
    ''' JOSUNOINPUT, COMPBANKCDNOINPUT and KAISHAGINKONOINPUT, and TAISYOMONNOINPUT and
    ''' TAISHOTSUKINOINPUT.
    ''' </summary>
    Public Const KYS_MSG_TEKIYOUNOINPUT As String = "摘要が未入力です。"                                                                                    '摘要未入力警告      
    Public Const KYS_MSG_JUKISYUNOINPUT As String = "機種が未入力です。"                                                                                    '機種未入力警告      
    Public Const KYS_MSG_SISANCDNOINPUT As String = "資産科目が未入力です。"                                                                                '資産科目未入力警告      
    ''' <summary>
    ''' Unlike KARIKMKNOENTRY, this text names the debit salary-allowance account specifically.
    ''' KARIHTINOINPUT covers the debit statutory welfare cost account.
    ''' </summary>
    Public Const KYS_MSG_KARIKMKNOINPUT As String = "借方給与手当の科目コードが未入力です。"                                                               '科目未入力警告      
    Public Const KYS_MSG_KARIHTINOINPUT As String = "借方法定福利費の科目コードが未入力です。"                                                             '科目未入力警告      
    Public Const KYS_MSG_KASHIKMKNOINPUT As String = "貸方給与手当の科目コードが未入力です。"                                                               '科目未入力警告      
    Public Const KYS_MSG_KASHIHTINOINPUT As String = "貸方法定福利費の科目コードが未入力です。"                                                             '科目未入力警告      
    ''' <summary>
    ''' The two auxiliary-code texts cover only the credit side, for salary allowance and statutory
    ''' welfare cost. No debit-side auxiliary text is declared here.
    ''' </summary>
    Public Const KYS_MSG_KASHIKMKHOJNOINPUT As String = "貸方給与手当の補助コードが未入力です。"                                                           '補助コード未入力警告  
    Public Const KYS_MSG_KASHIHTIHOJNOINPUT As String = "貸方法定福利費の補助コードが未入力です。"                                                         '補助コード未入力警告   
    Public Const KYS_MSG_KOTEISISANNOINPUT As String = "固定資産情報が未入力です。"                                                                         '固定資産情報未入力警告   
    Public Const KYS_MSG_SYUTOKUYMDNOINPUT As String = "取得日が未入力です。"                                                                               '取得日未入力警告   
    Public Const KYS_MSG_KASHIKOJINOINPUT As String = "貸方工事コードが未入力です。"                                                                        '工事コード未入力警告 
    Public Const KYS_MSG_TEKIYONOINPUT As String = "摘要が未入力です。"                                                                                     '摘要未入力警告   
    Public Const KYS_MSG_DENPYONOINPUT As String = "伝票番号が未入力です。"                                                                                 '伝票番号未入力警告 
    Public Const KYS_MSG_DAYNOINPUT As String = "日付が未入力です。"                                                                                        '日付未入力警告   
    Public Const KYS_MSG_KOJICDNOINPUT As String = "工事コードが未入力です。"                                                                               '工事未入力警告   
    Public Const KYS_MSG_SYAINCDNOINPUT As String = "社員コードが未入力です。"                                                                              '社員コード未入力警告    
    Public Const KYS_MSG_KYUKBNNOINPUT As String = "休日区分が未入力です。"                                                                                 '休日区分未入力警告 
    ''' <summary>
    ''' Concerns the number of companies in operation, a count rather than a code.
    ''' </summary>
    Public Const KYS_MSG_COMPNONOINPUT As String = "運用会社数が未入力です。"                                                                               '運用会社数未入力警告    
    Public Const KYS_MSG_COMPCDNOINPUT As String = "会社コードが未入力です。"                                                                              '会社コード未入力警告   
    Public Const KYS_MSG_TAISYONOINPUT As String = "対象データが未入力です。"                                                                              '対象データ未入力警告  
    Public Const KYS_MSG_COMPBANKCDNOINPUT As String = "払出銀行コードが未入力です。"                                                                       '払出銀行コード未入力警告 
    Public Const KYS_MSG_BUCDNOINPUT As String = "部コードが未入力です。"                                                                                   '部コード未入力警告 
    Public Const KYS_MSG_GINKONOINPUT As String = "銀行コードが未入力です。"                                                                                '銀行コード未入力警告 
    Public Const KYS_MSG_KAISHAGINKONOINPUT As String = "払出銀行コードが未入力です。"                                                                      '払出銀行コード未入力警告  
    Public Const KYS_MSG_JOSUNOINPUT As String = "伝票番号が未入力です。"                                                                                   '伝票番号未入力警告 
    Public Const KYS_MSG_DATAOUTNOINPUT As String = "データ出力が未入力です。"                                                                              'データ出力未入力警告    
    Public Const KYS_MSG_SHITENNOINPUT As String = "支店コードが未入力です。"                                                                               '支店コード未入力警告 
    ''' <summary>
    ''' Names the amount after social insurance deduction. KOJOGODUPL further down reports
    ''' duplicates of the same amount.
    ''' </summary>
    Public Const KYS_MSG_KOJOGONOINPUT As String = "社会保険控除後額が未入力です。"                                                                         '社会保険控除後額未入力警告  
    Public Const KYS_MSG_TAISYOMONNOINPUT As String = "対象月が未入力です。"                                                                                '対象月未入力警告  
    Public Const KYS_MSG_KOSHUCDNOINPUT As String = "工種コードが未入力です。"                                                                              '工種コード未入力警告   
    Public Const KYS_MSG_SHORIYMNOINPUT As String = "処理年月が未入力です。"                                                                                '処理年月未入力警告  
    Public Const KYS_MSG_SHIKYUYMDNOINPUT As String = "支給年月日が未入力です。"                                                                            '支給年月日未入力警告 
    Public Const KYS_MSG_KACDNOINPUT As String = "課コードが未入力です。"                                                                                   '課未入力警告   
    Public Const KYS_MSG_SYOKUSYUCDNOINPUT As String = "職種コードが未入力です。"                                                                           '職種未入力警告   
    Public Const KYS_MSG_TAISHONENNOINPUT As String = "対象年度が未入力です。"                                                                              '対象年度未入力警告  
    Public Const KYS_MSG_TAISHOTSUKINOINPUT As String = "対象月が未入力です。"                                                                              '対象月未入力警告  
    ''' <summary>
    ''' Unlike the warnings around it, this is an instruction: allocation targets must have
    ''' daily-report entry set to slip format.
    ''' </summary>
    Public Const KYS_MSG_HAIFUDENPYO As String = "配賦対象者は日報入力を『伝票形式』に設定して下さい。"                                                   '入力形式が伝票形式以外の社員が伝票入力タブで指定された場合

    ''' <summary>
    ''' The RANGEERR texts describe a violated limit in words. Some carry the bounds as literal
    ''' text, such as 10万円以上20万円未満, 1～10, 120～256 and 24:00, with no numeric constant behind them.
    ''' If a check's limit changes, its text here must be edited separately.
    ''' </summary>
    Public Const KYS_MSG_KISYUPRCRANGEERR As String = "期首帳簿価額が取得価額を上回っています。"                                                           '期首帳簿価額範囲外警告  
    ''' <summary>
    ''' The text states the accepted acquisition price as at least 100,000 yen and under 200,000
    ''' yen. By that wording, 150,000 is accepted and 200,000 is not, because 未満 excludes the upper
    ''' bound.
    ''' </summary>
    Public Const KYS_MSG_SYUTOKUPRCRANGEERR As String = "取得価格が10万円以上20万円未満に設定されていません。"                                           '取得価格範囲外警告  
    Public Const KYS_MSG_KYOYOFYMDRANGEERR As String = "供用開始日が取得日以前になっています。"                                                           '供用開始日範囲外警告 
    Public Const KYS_MSG_KYOYOTYMDRANGEERR As String = "供用終了日が供用開始日以前になっています。"                                                       '供用終了日範囲外警告 
    Public Const KYS_MSG_SYOKYAKUPRCRANGEERR As String = "償却額が償却限度額を超えています。"                                                             '償却額範囲外警告
    Public Const KYS_MSG_SYAINCDRANGEERR As String = "社員コードの下限が上限を上回っています。"                                                            '社員コード範囲外警告
    Public Const KYS_MSG_YMRANGEERR As String = "開始年月が終了年月以降です。"                                                                             '年月範囲外警告     
    ''' <summary>
    ''' The text gives payout bank codes from 1 to 10. A value of 11 or 0 would be outside the
    ''' stated range.
    ''' </summary>
    Public Const KYS_MSG_KAISHAGINKORANGEERR As String = "払出銀行コードが1～10の間に設定されていません。"                                                 '払出銀行コード 範囲外警告
    ''' <summary>
    ''' The text gives record lengths from 120 to 256. For example, 100 or 300 would fall outside
    ''' it.
    ''' </summary>
    Public Const KYS_MSG_RECLENRANGEERR As String = "レコード長が120～256の間に設定されていません。"                                                       'レコード長範囲外警告
    Public Const KYS_MSG_SAGYOYMDRANGEERR As String = "作業日下限の上限を上回っています。"                                                                  '作業日範囲外警告
    Public Const KYS_MSG_KOJICDRANGEERR As String = "工事コードの下限が上限を上回っています。"                                                             '工事コード範囲外警告
    ''' <summary>
    ''' Concerns hours over the company's standard working hours. KIJUNHMOVER24H is about the 24:00
    ''' ceiling instead.
    ''' </summary>
    Public Const KYS_MSG_KIJUNHMRANGEERR As String = "会社の基準内労働時間を上回っています。"                                                              '基準内時間範囲外警告
    ''' <summary>
    ''' Despite RANGEERR in the name, the text reports a total working time of zero, not a value
    ''' past a limit.
    ''' </summary>
    Public Const KYS_MSG_RODOHMRANGEERR As String = "労働時間の合計が０です。"                                                                              '労働時間入力警告
    Public Const KYS_MSG_SHINYARANGEERR As String = "内深夜が時間外時間を上回っています。"                                                                  '内深夜時間範囲外警告
    ''' <summary>
    ''' "24:00以内" includes 24:00 itself. By this wording 24:00 is allowed and 24:01 is not.
    ''' </summary>
    Public Const KYS_MSG_JIKANGAIHMRANGEERR As String = "時間外時間は24:00以内で入力して下さい。"                                                          '時間外時間範囲外警告
    Public Const KYS_MSG_SHORIYMRANGEERR As String = "前月以前の処理年月が指定されています。"                                                               '処理年月範囲外警告
    Public Const KYS_MSG_SHIKYUYMDRANGEERR As String = "前月の支給年月日以前の日付が指定されています。"                                                     '支給年月日範囲外警告
    Public Const KYS_MSG_OUTOFRANGEERR As String = "入力値が、有効範囲を超えています。"                                                                     '入力範囲超過警告
    ''' <summary>
    ''' Asks that the company and individual denominators be the same. This is a consistency rule
    ''' between two inputs, not a single bound.
    ''' </summary>
    Public Const KYS_MSG_KOYOUBUNBORANGEERR As String = "会社と個人の分母は、同じにしてください。"                                                         '雇用分摘要分母違い警告
    Public Const KYS_MSG_YMDRANGEERR As String = "開始年月日が終了年月日以降です。"                                                                         '年月日範囲外警告   
    ''' <summary>
    ''' The allowed year-month span is written into the text. The message does not follow any
    ''' configured calendar range.
    ''' </summary>
    Public Const KYS_MSG_CALENDARRANGEERR As String = "対象年月は2000/01～2020/12間で指定して下さい。"                                                     'カレンダー範囲外警告 
    Public Const KYS_MSG_KIJUNHMOVER24H As String = "基準内時間は24:00以内で入力して下さい。"                                                             '基準内時間範囲外警告 
    Public Const KYS_MSG_NIPOYMDRANGEERR As String = "前月の作業日報期間以前の日付が指定されています。"                                                     '作業日報期間範囲外警告  
    ''' <summary>
    ''' The INVALID texts say a value is "invalid" or "not proper". They differ from RANGEERR, where
    ''' a value is well-formed but outside a limit.
    ''' </summary>
    Public Const KYS_MSG_SYUTOKUYMDINVALID As String = "取得日に無効な値が入力されています。"                                                               '取得日不正警告
    Public Const KYS_MSG_KYOYOFYMDINVALID As String = "供用開始日に無効な値が入力されています。"                                                             '供用開始日不正警告
    Public Const KYS_MSG_KYOYOTYMDINVALID As String = "供用終了日に無効な値が入力されています。"                                                             '供用終了日不正警告 
    Public Const KYS_MSG_KARIKMKINVALID As String = "入力された借方科目コードが不正です。"                                                                   '科目入力不正警告       
    Public Const KYS_MSG_KASHIKMKINVALID As String = "入力された貸方科目コードが不正です。"                                                                 '科目入力不正警告   
    Public Const KYS_MSG_DAYINVALID As String = "日付に無効な値が入力されています。"                                                                       '日付不正警告   
    Public Const KYS_MSG_DAYOUTSIDE As String = "期間外の日付が入力されています。"                                                                         '範囲外日付不正警告      
    Public Const KYS_MSG_SYAINCDINVALID As String = "入力された社員コードが不正です。"                                                                   '社員コード入力不正警告    
    ''' <summary>
    ''' Reports that the employee entered has retired. This is a status check on a valid code, not a
    ''' format error.
    ''' </summary>
    Public Const KYS_MSG_SYAIN_TAISYOKU As String = "入力された社員は退職者です。"                                                                        '社員退職済み警告    
    Public Const KYS_MSG_KYUKBNINVALID As String = "入力された休日区分が不正です。"                                                                       '休日区分入力不正警告  
    Public Const KYS_MSG_KIJUNHMINVALID As String = "入力された基準内時間が不正です。"                                                                     '基準内時間入力不正警告  
    Public Const KYS_MSG_JIKANGAIHMINVALID As String = "入力された時間外時間が不正です。"                                                                   '時間外時間入力不正警告  
    Public Const KYS_MSG_SHINYAHMINVALID As String = "入力された内深夜時間が不正です。"                                                                     '内深夜時間入力不正警告  
    Public Const KYS_MSG_TAISYOINVALID As String = "対象データに無効な値が入力されています。"                                                               '対象入力不正警告    
    Public Const KYS_MSG_GINKOKANAINVALID As String = "銀行カナ名に無効な値が入力されています。"                                                            '銀行カナ名入力不正警告  
    Public Const KYS_MSG_SHITENKANAINVALID As String = "支店カナ名に無効な値が入力されています。"                                                           '支店カナ名入力不正警告
    Public Const KYS_MSG_KOZAKBNINVALID As String = "口座区分に無効な値が入力されています。"                                                                '口座区分不正警告  
    Public Const KYS_MSG_DTLCTLINVALID As String = "明細行制御に無効な値が入力されています。"                                                               '明細行制御不正警告  
    Public Const KYS_MSG_LASTCTLINVALID As String = "最終行制御に無効な値が入力されています。"                                                             '最終行制御不正警告  
    ''' <summary>
    ''' TAISYOMONINVALID and MONTHINVALID have identical text about the target month. They remain
    ''' separate constants.
    ''' </summary>
    Public Const KYS_MSG_TAISYOMONINVALID As String = "対象月に無効な値が入力されています。"                                                                '対象月不正警告   
    Public Const KYS_MSG_ROUDOHMINVALID As String = "入力された労働時間が不正です。"                                                                       '労働時間入力不正警告   
    Public Const KYS_MSG_EARLYHMINVALID As String = "入力された早出残業時間が不正です。"                                                                  '早出残業時間入力不正警告   
    Public Const KYS_MSG_NIGHTHMINVALID As String = "入力された深夜労働時間が不正です。"                                                                  '深夜労働時間入力不正警告
    Public Const KYS_MSG_HOLIHMINVALID As String = "入力された休日労働時間が不正です。"                                                                   '休日労働時間入力不正警告  
    Public Const KYS_MSG_TIKOKUHMINVALID As String = "入力された遅刻早退時間が不正です。"                                                                 '遅刻早退時間入力不正警告  
    Public Const KYS_MSG_SHORIYMINVALID As String = "入力された処理年月が不正です。"                                                                       '処理年月入力不正警告  
    Public Const KYS_MSG_SHIKYUYMDINVALID As String = "入力された支給年月日が不正です。"                                                                   '支給年月日入力不正警告   
    Public Const KYS_MSG_SYAINKANAINVALID As String = "社員カナ名に無効な値が入力されています。"                                                           '社員カナ名入力不正警告  
    ''' <summary>
    ''' The two settings texts, the person-applies flag and the dependants information, say the
    ''' setting is wrong rather than that input is invalid.
    ''' </summary>
    Public Const KYS_MSG_HONNININVALID As String = "本人該当の設定が不正です。"                                                                             '本人該当入力不正警告  
    Public Const KYS_MSG_FUYOINVALID As String = "扶養者情報の設定が不正です。"                                                                             '扶養者情報入力不正警告  
    Public Const KYS_MSG_TIMEINVALID As String = "時間に無効な値が入力されています。"                                                                       '時間入力不正警告   
    Public Const KYS_MSG_COMPKANAINVALID As String = "カナ名称に無効な値が入力されています。"                                                               'カナ名称入力不正警告   
    Public Const KYS_MSG_MONTHINVALID As String = "対象月に無効な値が入力されています。"                                                                    '対象月入力不正警告   
    Public Const KYS_MSG_SHORIYINVALID As String = "処理年度に無効な値が入力されています。"                                                                 '処理年度入力不正警告   
    ''' <summary>
    ''' Two lines split by a blank line. The first says the chosen construction job's registration
    ''' month count is set to next month or later; the second asks the user to check it.
    ''' </summary>
    Public Const KYS_MSG_INPKOJBEFORE As String = "指定の工事は、登録月数が翌月以降で設定されています。" & vbCrLf & vbCrLf & _
                                                  "確認してください。"                                                     '工事の登録月数確認
    ''' <summary>
    ''' Says the construction job was completed in the previous period and refuses input. It is a
    ''' refusal, not a request to check.
    ''' </summary>
    Public Const KYS_MSG_INPKOJZENKI As String = "指定の工事は、前期完成工事です。" & vbCrLf & vbCrLf & _
                                                  "入力できません。"                                                       '工事の分割（前期完成）
    Public Const KYS_MSG_FILESETERROR As String = "ファイルの指定が不正です。"                                                                              'ファイルの指定が不正
    Public Const KYS_MSG_ACCESS_DENIED As String = "指定されたファイルへのアクセスが拒否されました。"                                                       'アクセス拒否
    ''' <summary>
    ''' Reports that another terminal is running a backup, so the action cannot run. It matches the
    ''' other-terminal texts further down.
    ''' </summary>
    Public Const KYS_MSG_OTHERBACKUP As String = "他の端末で退避中のため、実行出来ません。"                                                                 '他の端末で退避中のため、実行出来ません。
    Public Const KYS_MSG_KANRINOENTRY As String = "システム管理ファイルが正しく登録されていません。"                                                       'システム管理ファイル未登録
    Public Const KYS_MSG_NIPOSYMDINVALID As String = "入力された作業日報期間（開始）が不正です。"                                                           '作業日報開始入力不正警告
    Public Const KYS_MSG_NIPOEYMDINVALID As String = "入力された作業日報期間（終了）が不正です。"                                                           '作業日報終了入力不正警告
    Public Const KYS_MSG_VERINFONOENTRY As String = "バージョン情報ファイルが正しく登録されていません。"                                                    'バージョン情報未登録
    ''' <summary>
    ''' The USED texts report that an entered code already exists. They suit a refused add or
    ''' rename, as distinct from the USEDBY texts below.
    ''' </summary>
    Public Const KYS_MSG_GINKOUSED As String = "入力された銀行コードは既に使用されています。"                                                               '銀行コードが使用中
    Public Const KYS_MSG_KAISHAGINKOUSED As String = "入力された払出銀行コードは既に使用されています。"                                                     '払出銀行コードが使用中
    Public Const KYS_MSG_SHITENUSED As String = "入力された支店コードは既に使用されています。"                                                              '支店コードが使用中
    Public Const KYS_MSG_BUUSED As String = "入力された部コードは既に使用されています。"                                                                   '部コードが使用中
    Public Const KYS_MSG_KAUSED As String = "入力された課コードは既に使用されています。"                                                                   '課コードが使用中
    Public Const KYS_MSG_SYAINUSED As String = "入力された社員コードは既に使用されています。"                                                               '社員コードが使用中
    Public Const KYS_MSG_SYORITUNOTGET As String = "償却率が取得されていません。"                                                                           '償却率未設定
    Public Const KYS_MSG_KERIYMNOSELECTED As String = "経理システムの処理対象年月が選択されていません。"                                                    '年月が未選択
    Public Const KYS_MSG_TARGETYMNOTHING As String = "対象になる年月が有りません。"                                                                         '対象年月が無い
    ''' <summary>
    ''' The USEDBY texts say a code cannot be removed because another record refers to it. The
    ''' suffix names the referrer: SHAIN for the employee master, SHITEN for branches, KAIGIN for
    ''' the payout bank master, KA for sections, NIPPO for daily reports, TINGIN for the wage
    ''' ledger.
    ''' </summary>
    Public Const KYS_MSG_BUCDUSEDBYSHAIN As String = "入力された部／課コードは社員マスタで使用されています。"                                               '部コードを使用中の為削除出来ない
    Public Const KYS_MSG_GINKOUSEDBYSHITEN As String = "入力された銀行コード配下に支店が登録されています。"                                                '銀行コードを使用中の為削除出来ない
    Public Const KYS_MSG_GINKOUSEDBYSHAIN As String = "入力された銀行コードは社員マスタで使用されています。"                                                '銀行コードを使用中の為削除出来ない
    Public Const KYS_MSG_GINKOUSEDBYKAIGIN As String = "入力された銀行コードは払出銀行マスタで使用されています。"                                           '銀行コードを使用中の為削除出来ない
    Public Const KYS_MSG_BUUSEDBYKA As String = "入力された部コード配下に課が登録されています。"                                                           '部コードを使用中の為削除出来ない
    ''' <summary>
    ''' Reports a duplicated value in the amount after social insurance deduction (under). This is
    ''' the only DUPL text declared.
    ''' </summary>
    Public Const KYS_MSG_KOJOGODUPL As String = "社会保険控除後額(未満)が重複しています。"                                                                 '控除後額が重複している
    Public Const KYS_MSG_SYAINUSEDBYNIPPO As String = "入力された社員コードに作業日報が登録されています。"                                                  '社員コードを使用中の作業日報が存在
    Public Const KYS_MSG_SYAINUSEDBYTINGIN As String = "入力された社員コードに賃金台帳が登録されています。"                                                '社員コードを使用中の賃金台帳が存在
    ''' <summary>
    ''' Says the year-end withholding slip cannot be printed because year-end adjustment is not in
    ''' progress.
    ''' </summary>
    Public Const KYS_MSG_NENTYOUERR As String = "年調処理中でない為、年調用の源泉徴収票は印刷できません。"                                                  '年調処理印刷指定エラー
    ''' <summary>
    ''' Says the bulk change of employee codes is refused because salary has already been
    ''' calculated.
    ''' </summary>
    Public Const KYS_MSG_SYAINCHGERR As String = "給与計算済みの為、社員コードの一括変換は出来ません。"                                                     '社員コード一括変更の給与計算済みチェック
    Public Const KYS_MSG_KAIGINSEDBYSHAIN As String = "入力された払出銀行コードは社員マスタで使用されています。"                                           '会社銀行コードを使用中の為、削除出来ない
    ''' <summary>
    ''' The three no-data texts separate nothing to print, nothing to create and nothing to display.
    ''' Pick the one matching the action.
    ''' </summary>
    Public Const KYS_MSG_NOPRINTDATA As String = "印刷対象がありません。"                                                                                   '出力対象無し警告
    Public Const KYS_MSG_NOMAKEDATA As String = "作成対象のデータがありません。"                                                                            '作成対象無し警告
    Public Const KYS_MSG_NODSPDATA As String = "表示対象のデータが有りません。"                                                                            '表示対象無し警告
    Public Const KYS_MSG_NOPRINTER As String = "プリンタの設定が不正です。"                                                                                 'プリンタ設定不正
    ''' <summary>
    ''' The lock texts cover three cases: data being edited on another terminal, a record already
    ''' added by another terminal, and processing in progress on another terminal.
    ''' </summary>
    Public Const KYS_MSG_DATALOCKED As String = "選択されたデータは他の端末で編集中です。"                                                                 'ロック
    Public Const KYS_MSG_DATAINSERTED As String = "他の端末で既に追加されているため、更新出来ません。"                                                     '既定データ追加DBエラー
    Public Const KYS_MSG_DATAUSED As String = "他の端末で処理中のため、更新出来ません。"                                                                   '仮データ追加DBエラー
    ''' <summary>
    ''' Tells the user the automatic journal must be run again because an account or construction
    ''' job changed. It is a notice, not a question.
    ''' </summary>
    Public Const KYS_MSG_NEEDSHIWAKE As String = "科目・工事が変更されたため、自動仕訳の再処理が必要です。"                                                 '自動仕訳再処理通知
    Public Const KYS_MSG_NOKEIRISYS As String = "経理システムが無いため、実行出来ません。"                                                                  '経理システム無し
    ''' <summary>
    ''' Same situation as DATAUSED but in past tense, meaning the update could not be done. Use it
    ''' after a failed attempt, not before one.
    ''' </summary>
    Public Const KYS_MSG_OTHERLOCK As String = "他の端末で更新中のため、更新出来ませんでした。"                                                            '他の端末で更新中
    ''' <summary>
    ''' The file-open text asks the user to check the destination and file name and try again.
    ''' DISKFULL and FILEERROR cover the other two outcomes.
    ''' </summary>
    Public Const KYS_MSG_FILEFAILOPEN As String = "出力先やファイル名等をチェックし、再度実行して下さい。"                                                 'ファイルオープンエラー
    Public Const KYS_MSG_FILEDISKFULL As String = "ディスクの容量が不足しています。"                                                                        'ディスク容量不足
    Public Const KYS_MSG_FILEERROR As String = "ファイルエラーが発生しました。"                                                                            'ファイルエラー

    ''印刷エラーメッセージ
    Public Const KYS_RPTMSG_ERROR As String = "印刷処理は正しく終了しませんでした。"                                                                        '印刷エラー
    ''プリンタの設定に失敗しました。
    Public Const KYS_RPTMSG_FAILPRTSET As String = "プリンタの設定に失敗しました。"                                                                         'プリンタセットエラー
    ''ジャイブレポートのオープンに失敗しました。
    Public Const KYS_RPTMSG_FAILJIVESET As String = "ジャイブレポートのオープンに失敗しました。"                                                            'ジャイブオープンエラー
    ''フォームファイルのオープンに失敗しました。
    Public Const KYS_RPTMSG_FAILOPENFILE As String = "フォームファイルのオープンに失敗しました。"                                                           'フォームオープンエラー
    ''ドキュメント出力の開始処理に失敗しました。
    Public Const KYS_RPTMSG_FAILSTART As String = "ドキュメント出力の開始処理に失敗しました。"                                                              'ドキュメント出力開始処理エラー
    ''ドキュメントの書き込みに失敗しました。
    Public Const KYS_RPTMSG_FAILOUTPUT As String = "ドキュメントの書き込みに失敗しました。"                                                                'ドキュメント書込に失敗
    ''出力処理が完了しました。
    Public Const KYS_RPTMSG_CSVKANRYO As String = "出力処理が完了しました。"                                                                                '出力処理の完了
    ''ドキュメントのオープンに失敗しました。
    Public Const KYS_RPTMSG_FAILOPEN As String = "ドキュメントのオープンに失敗しました。"                                                                   'ドキュメントのオープン

    'マイナンバーエラーメッセージ
    Public Const KYS_MSG_MYNOINVALID As String = "マイナンバーの設定が不正です。"                                                                           'マイナンバー不正警告   
    ''' <summary>
    ''' The text asks for a twelve-digit number. By that wording, an eleven-digit entry or one
    ''' containing a letter fits this message, while MYNOINVALID covers a setting that is wrong in
    ''' other ways.
    ''' </summary>
    Public Const KYS_MSG_MYNORANGEERR As String = "マイナンバーは、１２桁の数字で入力してください。"                                                         'マイナンバー範囲警告   
    Public Const KYS_MSG_MYNONOENTRY As String = "マイナンバー情報が登録されていません。" & vbCrLf & vbCrLf & vbCrLf &
                                                "「給与システム」－「特殊処理」－「コントロール設定」にて        " & vbCrLf & vbCrLf &
                                                "マイナンバー情報を設定してください。" & vbCrLf & "　"                                                          'マイナンバー情報未登録警告   

    '雇用保険料更新
    Public Const KYS_MSG_KOYOUPDATE As String = "雇用保険料率を更新しました。"                                                                              '雇用保険料更新通知
End Class
End Namespace
