' Gathers the program's Japanese user-facing messages as public string constants in one class, so
' that screens and routines show the same wording for several kinds of situation: database
' connection failures, missing master or control records, confirmation prompts, completion
' notices, input validation errors, record-locking conflicts, and report or file output failures.
' The class has no methods, fields or runtime state, and every member is a Const. So each value is
' fixed at compile time and copied into the code that references it, including values joined with
' & and vbCrLf, and a wording change reaches callers only when they are rebuilt. Most members
' whose names start with ASK end with a よろしいですか question for a yes/no dialog, and a few others
' such as NYUKINOVER also end with one. The rest state a result or an error and ask nothing. The
' class only supplies text: every check that decides which message to show lives in the code that
' references these constants.
Imports DALLAVIK.ElrezoCmn

Namespace ElrezoCmn
''' <summary>
''' 各種メッセージをまとめた定数クラス
''' </summary>
Public Class KrsMsg
    ''' <summary> データベース接続失敗</summary>
    Public Const DBCONNECTFAILED_KEIRI2 As String = "管理データベースの接続に失敗しました。"
    ''' <summary> データベース接続失敗(ＪＫ)</summary>
    Public Const DBCONNECTFAILED_JK As String = "重機データベースの接続に失敗しました。"
    ''' <summary> データベース接続失敗(ＫＹ)</summary>
    Public Const DBCONNECTFAILED_KY As String = "給与データベースの接続に失敗しました。"
    ''' <summary> データベース接続失敗(ＣＭＮ)</summary>
    Public Const DBCONNECTFAILED_CMN As String = "共通データベースの接続に失敗しました。"
    ''' <summary> データベース接続失敗(ＫＲ)</summary>
    Public Const DBCONNECTFAILED_KR As String = "経理データベースの接続に失敗しました。"
    ''' <summary>データベース接続失敗(ＷＫ)</summary>
    Public Const DBCONNECTFAILED_WK As String = "ワークデータベースの接続に失敗しました。"
    ''' <summary> データベース障害</summary>
    Public Const DBERROR As String = "データベース障害が発生しました。"
    ''' <summary> データベース接続失敗</summary>
    Public Const DBCONNECTFAILED_MST As String = "masterデータベースの接続に失敗しました。"
    ''' <summary> 年号マスタ未登録</summary>
    Public Const CMNNENGONOENTRY As String = "年号マスタが登録されていません。"
    ''' <summary> カレンダファイル未登録</summary>
    Public Const CALENDARNOENTRY As String = "カレンダファイルが正しく登録されていません。"
    ''' <summary> 経理ＣＴＬ未登録</summary>
    Public Const KRCTLNOENTRY As String = "経理コントロールが登録されていません。"
    ''' <summary>経理月別情報未登録</summary>
    Public Const KRMONTHLYNOENTRY As String = "経理月別情報が正しく登録されていません。"
    ''' <summary>固定科目マスタ未登録</summary>
    Public Const KOTEKMKNOENTRY As String = "固定科目マスタが正しく登録されていません。"
    ''' <summary>システム管理ファイル未登録</summary>
    Public Const SYSTEMNOENTRY As String = "システム管理ファイルが正しく登録されていません。"
    ''' <summary>単位テーブルファイル未登録</summary>
    Public Const TANINOENTRY As String = "単位テーブルファイルが登録されていません。"
    ''' <summary>管理ファイル未登録</summary>
    Public Const KANRINOENTRY As String = "システム管理ファイルが正しく登録されていません。"
    ''' <summary>パスワード設定ファイル未登録</summary>
    Public Const PASSNOENTRY As String = "パスワード設定ファイルが正しく登録されていません。"
    ''' <summary>処理年月情報未登録</summary>
    Public Const SHORIYMNOENTRY As String = "会社別処理年月テーブルが正しく登録されていません。"
    ''' <summary>バージョン情報ファイル未登録</summary>
    Public Const VERINFONOENTRY As String = "バージョン情報ファイルが正しく登録されていません。"
    ''' <summary>支払情報未登録</summary>
    Public Const SIHARINOENTRY As String = "支払情報が登録されていません。"
    ''' <summary> ＣＳＶ出力確認</summary>
    Public Const ASKCSVOUT As String = "ＣＳＶ出力を開始します。よろしいですか？"
    ''' <summary> 印刷確認</summary>
    Public Const ASKPRINT As String = "印刷を開始します。よろしいですか？"
    ''' <summary> 取消確認</summary>
    Public Const ASKCANCEL As String = "入力された内容をクリアします。よろしいですか？"
    ''' <summary> 破棄確認</summary>
    Public Const ASKBACK As String = "入力された内容は破棄されます。よろしいですか？"
    ''' <summary> 登録確認</summary>
    Public Const ASKADD As String = "入力された内容を登録します。よろしいですか？"
    ''' <summary> 印刷プレビュー</summary>
    Public Const ASKPRINTVIEW As String = "変更された内容を登録した後、印刷・印刷プレビューします。よろしいですか？"
    ''' <summary> 自動仕訳確認</summary>
    Public Const ASKMAKESHIWAKE As String = "自動仕訳を開始します。よろしいですか？"
    ''' <summary> 自動仕訳削除確認</summary>
    Public Const ASKDELSHIWAKE As String = "自動仕訳を削除します。よろしいですか？"
    ''' <summary>削除確認</summary>
    Public Const ASKDELETE As String = "指定されたデータを削除します。よろしいですか？"
    ''' <summary>
    ''' Unlike ASKDELETE, this text asks no question. It announces the deletion and then, after a
    ''' blank line, notes in parentheses that the deletion only takes effect once the confirm button
    ''' is pressed. That suits screens that mark rows for deletion and commit them later. The two
    ''' vbCrLf pairs belong to the compiled constant value, so a message box shows three lines with
    ''' an empty middle one, and trimming or splitting the string in a caller would change that
    ''' layout.
    ''' </summary>
    Public Const ASKDELETE2 As String = "指定されたデータを削除します。" & vbCrLf & vbCrLf & "（削除は確定ボタンを押した後に有効になります。）"
    ''' <summary>更新確認</summary>
    Public Const ASKUPDATE As String = "入力された内容を更新します。よろしいですか？"
    ''' <summary>追加完了メッセージ</summary>
    Public Const ADDED As String = "データが登録されました。"
    ''' <summary>更新完了メッセージ</summary>
    Public Const UPDATED As String = "データが更新されました。"
    ''' <summary>削除完了メッセージ</summary>
    Public Const DELETED As String = "データが削除されました。"
    ''' <summary>複製確認メッセージ</summary>
    Public Const ASKCOPY As String = "選択されたデータを複写します。よろしいですか？"
    ''' <summary>一括複製確認メッセージ</summary>
    Public Const ASKBULKCOPY As String = "選択されたデータを一括複写します。よろしいですか？"
    ''' <summary>複写時上書き確認</summary>
    Public Const ASKFILEOVERWRITE As String = "既存のファイルが存在します。上書きしますか？"
    ''' <summary> データ退避確認</summary>
    Public Const ASKBKUP As String = "データの退避を行います。よろしいですか？"
    ''' <summary>処理完了メッセージ</summary>
    Public Const ENDED As String = "処理が完了しました。"
    ''' <summary>データ復元確認</summary>
    Public Const ASKRSTR As String = "データの復元を行います。よろしいですか？"
    ''' <summary>請負金額超過時確認メッセージ</summary>
    Public Const NYUKINOVER As String = "収入金額が請負金額を超過しています。" & vbCrLf _
                                                & vbCrLf & "入力された内容を更新します。よろしいですか？"
    ''' <summary> 未選択エラーメッセージ</summary>
    Public Const KERIYMNOSELECTED As String = "経理システムの処理対象年月が選択されていません。"
    ''' <summary>科目コード未入力時</summary>
    Public Const KAMKCDNOINPUT As String = "科目コードが未入力です。"
    ''' <summary>補助コード未入力時</summary>
    Public Const HOJYOCDNOINPUT As String = "補助コードが未入力です。"
    ''' <summary>業者コード未入力時</summary>
    Public Const GYOSYACDNOINPUT As String = "業者コードが未入力です。"
    ''' <summary>発注者コード未入力時</summary>
    Public Const HACUCDNOINPUT As String = "発注者コードが未入力です。"
    ''' <summary>担当者コード未入力時</summary>
    Public Const TANTOCDNOINPUT As String = "担当者コードが未入力です。"
    ''' <summary> 内部科目コードが未入力</summary>
    Public Const NKMKCDNOINPUT As String = "内部科目コードが未入力です。"
    ''' <summary>業種コード未入力時</summary>
    Public Const GYOSYUCDNOINPUT As String = "業種コードが未入力です。"
    ''' <summary>工種名コード未入力時</summary>
    Public Const KOUSYUNMCDNOINPUT As String = "工種名コードが未入力です。"
    ''' <summary>決算書№未入力時</summary>
    Public Const KESSANNONOINPUT As String = "決算書№が未入力です。"
    ''' <summary>科目コード未登録時</summary>
    Public Const KAMKCDNOENTRY As String = "入力された科目コードは登録されていません。"
    ''' <summary> 未払科目設定不可</summary>
    Public Const MIHARAICANNOTUSE As String = "未払科目は設定できません。"
    ''' <summary>補助コード未登録時</summary>
    Public Const HOJYOCDNOENTRY As String = "入力された補助コードは登録されていません。"
    ''' <summary>業者コード未登録時</summary>
    Public Const GYOSYACDNOENTRY As String = "入力された業者コードは登録されていません。"
    ''' <summary>発注者コード未登録時</summary>
    Public Const HACUCDNOENTRY As String = "入力された発注者コードは登録されていません。"
    ''' <summary>担当者コード未登録時</summary>
    Public Const TANTOCDNOENTRY As String = "入力された担当者コードは登録されていません。"
    ''' <summary>業種コード未登録時</summary>
    Public Const GYOSYUCDNOENTRY As String = "入力された業種コードは登録されていません。"
    ''' <summary>売上科目コード未登録時</summary>
    Public Const URIKMKCDNOENTRY As String = "入力された売上科目コードは登録されていません。"
    ''' <summary>工事コード未登録時</summary>
    Public Const KOJICDNOENTRY As String = "入力された工事コードは登録されていません。"
    ''' <summary>工種名コード未登録時</summary>
    Public Const KOUSYUNMCDNOENTRY As String = "入力された工種名コードは登録されていません。"
    ''' <summary>決算書№未登録時</summary>
    Public Const KESSANNONOENTRY As String = "入力された決算書№は登録されていません。"
    ''' <summary>システム設定未登録時</summary>
    Public Const CF001NOENTRY As String = "システム設定ファイルは登録されていません。"
    ''' <summary>売上科目コード(売上科目以外)</summary>
    Public Const URIKMKCDNOURI As String = "入力された売上科目コードは売上科目ではありません。"
    ''' <summary>科目コード登録済時</summary>
    Public Const KAMKCDENTRY As String = "入力された科目コードは既に登録されています。"
    ''' <summary>補助コード登録済時</summary>
    Public Const HOJYOCDENTRY As String = "入力された補助コードは既に登録されています。"
    ''' <summary>業者コード登録済時</summary>
    Public Const GYOSYACDENTRY As String = "入力された業者コードは既に登録されています。"
    ''' <summary>発注者コード登録済時</summary>
    Public Const HACUCDENTRY As String = "入力された発注者コードは既に登録されています。"
    ''' <summary>担当者コード登録済時</summary>
    Public Const TANTOCDENTRY As String = "入力された担当者コードは既に登録されています。"
    ''' <summary>業種コード登録済時</summary>
    Public Const GYOSYUCDENTRY As String = "入力された業種コードは既に登録されています。"
    ''' <summary>工事コード登録済時</summary>
    Public Const KOJICDENTRY As String = "入力された工事コードは既に登録されています。"
    ''' <summary>工種名コード登録済時</summary>
    Public Const KOUSYUNMCDENTRY As String = "入力された工種名コードは既に登録されています。"
    ''' <summary>決算書№登録済時</summary>
    Public Const KESSANNOENTRY As String = "入力された決算書№は既に登録されています。"
    ''' <summary> 項目区分違い</summary>
    Public Const KOUMOKUKBNENTRY As String = "入力された決算書№は項目区分が違うか" & vbCrLf & "また" & _
                                              "は、登録されていません。"
    ''' <summary> 保守不可:業者</summary>
    Public Const HOJYONOGYO As String = "業者の修正・削除は出来ません。" & vbCrLf & _
                                "　業者を修正する場合は、業者マスタ保守にて処理して下さい。"
    ''' <summary> 保守不可:業者内訳</summary>
    Public Const GYOSYANOHJY As String = "内訳の修正・削除は出来ません。" & vbCrLf & _
                                    "　内訳を修正する場合は、補助内訳マスタ保守にて処理して下さい。"
    ''' <summary> 対象外科目</summary>
    Public Const MIBARAIKMK As String = "未払科目以外は指定できません。" & vbCrLf & _
                                        "　内訳を登録する場合は、補助内訳マスタ保守にて登録して下さい。"
    ''' <summary>科目名称未入力</summary>
    Public Const KMKNMNOINPUT As String = "科目名称が未入力です。"
    ''' <summary>借方科目コード未登録時</summary>
    Public Const KARIKMKNOENTRY As String = "入力された借方科目コードは登録されていません。"
    ''' <summary>貸方科目コード未登録時</summary>
    Public Const KASHIKMKNOENTRY As String = "入力された貸方科目コードは登録されていません。"
    ''' <summary>工事コード未登録時</summary>
    Public Const KASHIKOJINOENTRY As String = "入力された工事コードは登録されていません。"
    ''' <summary>伝票Ｎｏ未登録時</summary>
    Public Const DENPYONOENTRY As String = "入力された伝票番号は登録されていません。"
    ''' <summary>工種コード未登録時</summary>
    Public Const KOSHUCDNOENTRY As String = "入力された工種コードは登録されていません。"
    ''' <summary>摘要未入力時</summary>
    Public Const TEKIYOUNOINPUT As String = "摘要が未入力です。"
    ''' <summary>借方科目コード未入力時</summary>
    Public Const KARIKMKNOINPUT As String = "借方科目コードが未入力です。"
    ''' <summary>貸方科目コード未入力時</summary>
    Public Const KASHIKMKNOINPUT As String = "貸方科目コードが未入力です。"
    ''' <summary>貸方工事コード未入力時</summary>
    Public Const KASHIKOJINOINPUT As String = "貸方工事コードが未入力です。"
    ''' <summary>伝票Ｎｏ未入力時</summary>
    Public Const DENPYONOINPUT As String = "伝票番号が未入力です。"
    ''' <summary>日付（日）未入力時</summary>
    Public Const DAYNOINPUT As String = "日付が未入力です。"
    ''' <summary>工事コード未入力時</summary>
    Public Const KOJICDNOINPUT As String = "工事コードが未入力です。"
    ''' <summary>対象項目年月該当なし時</summary>
    Public Const TARGETYMNOTHING As String = "対象になる年月が有りません。"
    ''' <summary>システム区分範囲エラー</summary>
    Public Const SKBNCDRANGEERR As String = "システム区分範囲の下限が上限を上回っています。"
    ''' <summary>日付範囲エラー</summary>
    Public Const DATERANGEERR As String = "日付範囲の下限が上限を上回っています。"
    ''' <summary>処理月外日付時</summary>
    Public Const DAYRANGEOUT As String = "処理対象年月内の日付を指定して下さい。"
    ''' <summary>借方科目コード無効値時</summary>
    Public Const KARIKMKINVALID As String = "入力された借方科目コードが不正です。"
    ''' <summary>貸方科目コード無効値時</summary>
    Public Const KASHIKMKINVALID As String = "入力された貸方科目コードが不正です。"
    ''' <summary>日付（日）無効時</summary>
    Public Const DAYINVALID As String = "日付に無効な値が入力されています。"
    ''' <summary>科目範囲エラー時</summary>
    Public Const KMKCDRANGEERR As String = "科目範囲の下限が上限を上回っています。"
    ''' <summary>工事範囲エラー時</summary>
    Public Const KOJCDRANGEERR As String = "工事範囲の下限が上限を上回っています。"
    ''' <summary>業種範囲エラー時</summary>
    Public Const GYOCDRANGEERR As String = "業種範囲の下限が上限を上回っています。"
    ''' <summary>
    ''' Warns that the summed carry-forward balances of the subsidiary breakdown differ from the
    ''' carry-forward balance of the account itself. Then, after a blank line, it asks whether to
    ''' register anyway. Because it ends in a question, it fits a yes/no dialog in which the caller
    ''' decides whether to save despite the mismatch. The string enforces nothing: the balance
    ''' comparison and the handling of each answer must happen in the code that shows it.
    ''' </summary>
    Public Const KAMHOJUNMACH As String = "補助内訳の繰越残高合計と科目の繰越残高に相違があります。" & vbCrLf & vbCrLf & _
                                                    "強制的に登録しますか？"
    ''' <summary> 前期未収工事登録済時</summary>
    Public Const KOJICDMISYUENTRY As String = "入力された工事コードは前期未収工事" & _
                                                        "として登録されています。"
    ''' <summary> 前期未収工事登録なし時</summary>
    Public Const KOJICDNOTMISYUENTRY As String = "入力された工事コードは前期未収工事" & _
                                                        "として登録されていません。"
    ''' <summary> 内税、外税両設定</summary>
    Public Const ZEIBOTHSET As String = "外税と内税が両方設定されています。"
    ''' <summary> 税額エラー</summary>
    Public Const ZEIRANGEERR As String = "税額を確認して下さい。"
    ''' <summary> 消費税区分未既存</summary>
    Public Const ZEIKBNNOENTRY As String = "消費税区分マスタが登録されていません。"
    ''' <summary> 課税区分未登録時</summary>
    Public Const KAZEIKBNNOENTRY As String = "入力された課税区分は登録されていません。"
    ''' <summary> パスワードエラー</summary>
    Public Const PASSWORDINVALID As String = "現在のパスワードが違います。"
    ''' <summary> 新パスワードエラー</summary>
    Public Const OLDNEWPASSINVALID As String = "新しいパスワードと確認用パスワードが異なっています。"
    ''' <summary> 情報ファイル名未入力</summary>
    Public Const DATAOUTNOINPUT As String = "情報ファイル名が入力されていません。"
    ''' <summary> データベース名未選択時</summary>
    Public Const DBNOSELECT As String = "処理対象のデータベースが選択されていません。"
    ''' <summary> ファイル未指定</summary>
    Public Const FILESETERROR As String = "ファイルの指定が不正です。"
    ''' <summary> 未成工事支出金－内訳未入力</summary>
    Public Const MISEICDNOINPUT As String = "未成工事支出金－内訳が未入力です。"
    ''' <summary> 未成工事支出金－内訳未登録</summary>
    Public Const MISEICDNOENTRY As String = "入力された未成工事支出金－内訳は登録されていません。"
    ''' <summary>品名コード未入力時</summary>
    Public Const HINCDNOINPUT As String = "品名コードが未入力です。"
    ''' <summary>品名コード未登録時</summary>
    Public Const HINCDNOENTRY As String = "品名コードが登録されていません。"
    ''' <summary>消費税情報未入力</summary>
    Public Const SHOHINOINPUT As String = "消費税情報が未入力です。"
    ''' <summary>支払入力一覧表</summary>
    Public Const SIHARAIDATANOERR As String = "指定の伝票Noは支払入力明細一覧表を印刷するまでは使用できません。"
    ''' <summary>金額未入力時</summary>
    Public Const PRCNOINPUT As String = "金額が未入力です。"
    ''' <summary>未成工事支出金－内訳科目範囲エラー</summary>
    Public Const MISEIKMKRANGEERR As String = "未成工事支出金－内訳に範囲外の科目コードが入力されています。"
    ''' <summary>伝票Ｎｏ重複時</summary>
    Public Const DENPYOUSED As String = "入力された伝票番号は既に登録されています。"
    ''' <summary>
    ''' Reports that an entered slip number is larger than the latest number. DENPYORANGEERR further
    ''' down carries nearly the same meaning in different words ("larger than the final slip
    ''' number"). Which text the user sees therefore depends only on which constant a caller names,
    ''' and swapping one for the other changes the wording but no behaviour.
    ''' </summary>
    Public Const DENPYOOVER As String = "入力された伝票番号が最新の番号を超えています。"
    ''' <summary>仕入入力一覧表</summary>
    Public Const SHIIREDENPYOYET As String = "指定の伝票Noは仕入入力明細一覧表を印刷するまでは使用できません。"
    ''' <summary>課税区分未入力</summary>
    Public Const KAZEIKBNNOINPUT As String = "課税区分が未入力です。"
    ''' <summary>科目コード無効時</summary>
    Public Const KMKCDINVALID As String = "入力された科目コードが不正です。"
    ''' <summary>伝票No範囲エラー時</summary>
    Public Const DENPYORANGEERR As String = "入力された伝票番号は、最終伝票番号より大きな値です。"
    ''' <summary>前期完成工事・完成工事に未成工事支出金を指定した時</summary>
    Public Const MISEIKOUJIERROR As String = "科目に未成工事支出金を入力されていますが、指定工事は『前期完成』の工事です。"
    ''' <summary>
    ''' Second variant of MISEIKOUJIERROR, with the same complaint that a work-in-progress
    ''' construction expenditure account was entered. Here the job's status is 完成 (completed) rather
    ''' than 前期完成 (completed in the prior period). The two texts differ only in the quoted job
    ''' state, so a caller should pick the constant matching the state it actually tested.
    ''' </summary>
    Public Const MISEIKOUJIERROR2 As String = "科目に未成工事支出金を入力されていますが、指定工事の状態が『完成』の工事です。"
    ''' <summary>登録年月、工事状態でのエラー</summary>
    Public Const GENKAKAERROR As String = "科目に原価科目を入力されていますが、指定工事は『前期完成』の工事です。"
    ''' <summary>
    ''' Belongs to the group opened by the summary above GENKAKAERROR, messages tied to registration
    ''' month and job state. Here an advance-received account is entered against a job already
    ''' completed in the prior period. Like GENKAKAERROR and KANSEIERROR, it names 前期完成 as the
    ''' blocking state, and the wording pattern "科目に…を入力されていますが、指定工事は…" is shared across the group.
    ''' </summary>
    Public Const MAEUKEKINERROR As String = "科目に前受金科目を入力されていますが、指定工事は『前期完成』の工事です。"
    ''' <summary>
    ''' States the opposite condition from its neighbours. An income account is entered while the
    ''' job is not yet in the 完成 state, so this message rejects jobs that are incomplete. The
    ''' surrounding messages reject jobs that are already complete, either in the prior period or
    ''' currently.
    ''' </summary>
    Public Const NYUKINERROR As String = "科目に収入金科目を入力されていますが、指定工事の状態が『完成』ではありません。"
    ''' <summary>
    ''' Shown when a completed-work revenue account is entered against a job completed in the prior
    ''' period. It follows the same sentence pattern as GENKAKAERROR and MAEUKEKINERROR, so this
    ''' family of job-state errors reads consistently to the user whichever account type triggered
    ''' the check.
    ''' </summary>
    Public Const KANSEIERROR As String = "科目に完成高科目を入力されていますが、指定工事は『前期完成』の工事です。"
    ''' <summary>入金超過エラー</summary>
    Public Const UKEOVERERROR As String = "工事の契約額を超過する入金がある為、" & vbCrLf & _
                                          "「未成工事受入金の売上振替」、" & vbCrLf & _
                                          "「工事入金残の売上振替」は行えません。" & vbCrLf & _
                                          "契約内容と入金額のチェックを行い、再度実行して下さい。"
    ''' <summary>業種がブランクの場合の振替処理の時</summary>
    Public Const GYOURIRERROR As String = "設定された業種には売上科目が登録されていません。" & vbCrLf & vbCrLf & "業種マスタ保守で確認して再度実行して下さい。"
    ''' <summary>翌月以降登録の工事登録時</summary>
    Public Const INPKOJBEFORE As String = "指定の工事は、登録月数が翌月以降で設定されています。" & vbCrLf & vbCrLf & _
                                          "確認してください。"
    ''' <summary>
    ''' Shorter companion of INPKOJBEFORE. That message asks the user to check a job whose
    ''' registration month lies in a later month. This one states outright that the registration
    ''' year-month cannot be moved to the following month or later. It contains no line breaks,
    ''' unlike INPKOJBEFORE with its blank line, so it shows as a single line.
    ''' </summary>
    Public Const INPKOJBEFORE2 As String = "翌月以降への登録年月変更はできません。"
    ''' <summary>伝票削除テーブル重複チェック</summary>
    Public Const KPF1000DELERR As String = "指定した伝票Noは、削除済伝票Noと重複しています。"
    ''' <summary>品名コードの選択時、仕入科目が未入力の時</summary>
    Public Const SIRKMKNOENTRY As String = "入力された品名コードに仕入科目コードが登録されていません。"
    ''' <summary>明細入力時にエラー情報が残っている時</summary>
    Public Const INPUTERRCHECK As String = "入力された内容にエラーが発生しています。確認してください。"
    ''' <summary>倉庫コントロール未登録</summary>
    Public Const SOKOCTLCHECK As String = "倉庫コントロールを登録してください。"
    ''' <summary>職種コード未入力時</summary>
    Public Const HIN10_NOINPUT As String = "職種コードが未入力です。"
    ''' <summary>職種コード重複時</summary>
    Public Const HIN10_CDENTRY As String = "入力された職種コードは既に登録されています。"
    ''' <summary>職種コード未登録時</summary>
    Public Const HIN10_CDNOENTRY As String = "入力された職種コードは登録されていません。"
    ''' <summary>機種コード未入力時</summary>
    Public Const HIN20_NOINPUT As String = "機種コードが未入力です。"
    ''' <summary>機種コード重複時</summary>
    Public Const HIN20_CDENTRY As String = "入力された機種コードは既に登録されています。"
    ''' <summary>機種コード未登録時</summary>
    Public Const HIN20_CDNOENTRY As String = "入力された機種コードは登録されていません。"
    ''' <summary>摘要コード未入力時</summary>
    Public Const HIN30_NOINPUT As String = "摘要コードが未入力です。"
    ''' <summary>摘要コード重複時</summary>
    Public Const HIN30_CDENTRY As String = "入力された摘要コードは既に登録されています。"
    ''' <summary>摘要コード未登録時</summary>
    Public Const HIN30_CDNOENTRY As String = "入力された摘要コードは登録されていません。"
    ''' <summary>品名コード未入力</summary>
    Public Const HIN40_NOINPUT As String = "品名コードが未入力です。"
    ''' <summary>品名コード重複時</summary>
    Public Const HIN40_CDENTRY As String = "入力された品名コードは既に登録されています。"
    ''' <summary>品名コード未登録時</summary>
    Public Const HIN40_CDNOENTRY As String = "入力された品名コードは登録されていません。"
    ''' <summary>摘要未入力時</summary>
    Public Const HIN50_NOINPUT As String = "摘要コードが未入力です。"
    ''' <summary>摘要重複時</summary>
    Public Const HIN50_CDENTRY As String = "入力された摘要コードは既に登録されています。"
    ''' <summary>摘要未登録時</summary>
    Public Const HIN50_CDNOENTRY As String = "入力された摘要コードは登録されていません。"
    ''' <summary>開始コード未取得</summary>
    Public Const NOFROMDATA As String = "印刷開始コードを取得できません。"
    ''' <summary>終了コード未取得</summary>
    Public Const NOTODATA As String = "印刷終了コードを取得できません。"
    ''' <summary>印刷対象データなし</summary>
    Public Const NOPRINTDATA As String = "印刷対象がありません。"
    ''' <summary>作成対象なし</summary>
    Public Const NOMAKEDATA As String = "作成対象のデータがありません。"
    ''' <summary>表示対象なし</summary>
    Public Const NODSPDATA As String = "表示対象のデータが有りません。"
    ''' <summary>プリンタ設定未取得</summary>
    Public Const NOPRINTER As String = "プリンタの設定が不正です。"
    ''' <summary>データロック中</summary>
    Public Const DATALOCKED As String = "選択されたデータは他の端末で編集中です。"
    ''' <summary> データ登録済（更新時）</summary>
    Public Const DATAINSERTED As String = "他の端末で既に追加されているため、更新出来ません。"
    ''' <summary>データ登録済（削除時）</summary>
    Public Const DATAUSED As String = "他の端末で処理中のため、更新出来ません。"
    ''' <summary>伝票移動時メッセージ</summary>
    Public Const NEEDSHIWAKE As String = "科目・工事が変更されたため、自動仕訳の再処理が必要です。"
    ''' <summary>経理システム無し時</summary>
    Public Const NOKEIRISYS As String = "経理システムが無いため、実行出来ません。"
    ''' <summary>データロック中</summary>
    Public Const OTHERLOCK As String = "他の端末で更新中のため、更新出来ませんでした。"
    ''' <summary> 未払科目未設定時</summary>
    Public Const MIHARAIKMKNOENTRY As String = "未払科目が未設定です。"
    ''' <summary> 業者マスタ未登録時</summary>
    Public Const GYOSHANOENTRY As String = "業者が登録されていません。"
    ''' <summary> ファイルオープン失敗</summary>
    Public Const FILEFAILOPEN As String = "ファイルがオープンできません。"
    ''' <summary> Diskフル</summary>
    Public Const FILEDISKFULL As String = "ディスクの容量が不足しています。"
    ''' <summary>他端末使用中エラー</summary>
    Public Const RSTRERROR_USINGSYS As String = "他の端末で使用中のため復元作業が失敗しました。" & vbCrLf _
                                                & "すべての端末で処理を終了させ、もう一度やり直して下さい。"
    ''' <summary>ファイルエラー</summary>
    Public Const FILEERROR As String = "ファイルエラーが発生しました。"
    ''' <summary>アクセス拒否</summary>
    Public Const ACCESS_DENIED As String = "指定されたファイルへのアクセスが拒否されました。"

    ''' <summary> 手動仮伝票発番エラー</summary>
    Public Const KYS_MSG_DENPYONOMAKEERR As String = "伝票番号の発番が出来ませんでした。"
    ''' <summary>他端末退避中エラー</summary>
    Public Const OTHERBACKUP As String = "他の端末で退避中のため、実行出来ません。"
    ''' <summary> 手動仮伝票発番エラー</summary>
    Public Const KYS_MSG_DENPYONOMAKEERR2 As String = "最大件数(999999)を超えた為、伝票番号の発番が出来ませんでした。"
    ''' <summary>データ更新エラー</summary>
    Public Const UPDATEERROR As String = "更新中に何らかのエラーが発生した為、データ更新できませんでした。" & vbCrLf & vbCrLf & "データを更新前の内容に強制的に戻します。"
    ''' <summary> 進捗率未登録</summary>
    Public Const KOJNOMISERROR As String = "進捗率入力の対象となる工事がありません。"
    ''' <summary>日付の不一致がない場合のみに表示されるメッセージ</summary>
    Public Const LRCHECKNOERR As String = "貸借不一致が発生した日はありませんでした。　　"
    ''' <summary>出力処理完了時</summary>
    Public Const RPTMSG_CSVKANRYO As String = "出力処理が完了しました。"
    ''' <summary>
    ''' Reported when a check finds no detail lines that use a deleted code. Like LRCHECKNOERR, the
    ''' text ends with two full-width spaces that are part of the constant's value. Any length,
    ''' padding or equality comparison a caller makes on the string includes them, and they widen
    ''' the message as displayed.
    ''' </summary>
    Public Const CDUMUCHKNOERR As String = "削除コードを使用している明細はありませんでした。　　"

    ''' <summary>
    ''' General notice that printing did not finish correctly. The RPT_FAIL constants that follow
    ''' each name one stage instead: printer setup, opening the report engine, opening the form
    ''' file, starting the document, writing it, and opening it with a hint to check folder names. A
    ''' caller can use this text when it cannot tell which stage failed.
    ''' </summary>
    Public Const RPT_ERROR As String = "印刷処理は正しく終了しませんでした。"
    ''' <summary>プリンタの設定が不正の場合に表示されるメッセージ</summary>
    Public Const RPT_FAILPRTSET As String = "プリンタの設定に失敗しました。"
    ''' <summary>ジャイブレポートオープンエラー</summary>
    Public Const RPT_FAILJIVESET As String = "ジャイブレポートのオープンに失敗しました。"
    ''' <summary>オープンエラー</summary>
    Public Const RPT_FAILOPENFILE As String = "フォームファイルのオープンに失敗しました。"
    ''' <summary>ドキュメントスタートエラー</summary>
    Public Const RPT_FAILSTART As String = "ドキュメント出力の開始処理に失敗しました。"
    ''' <summary>ドキュメント書込みエラー</summary>
    Public Const RPT_FAILOUTPUT As String = "ドキュメントの書き込みに失敗しました。"
    ''' <summary>CSV出力完了時</summary>
    Public Const RPT_CSVKANRYO As String = "出力処理が完了しました。"
    ''' <summary>報告書作成時レポートオープンエラー</summary>
    Public Const RPT_FAILOPEN As String = "ドキュメントのOPENに失敗しました。" & _
                                        vbCrLf & "フォルダ名等確認してください。"
    ''' <summary>前々期以前は更新できません。</summary>
    Public Const KOSHIN_OVER As String = "前々期以前は更新できません。"
    ''' <summary>前期の更新処理を行う前の確認</summary>
    Public Const KOSHIN_CHECK As String = "前期の更新処理になる為、今期のデータがクリアされます。更新を行ってもよろしいですか？。"

End Class


End Namespace
