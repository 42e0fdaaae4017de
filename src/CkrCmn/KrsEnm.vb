' Groups integer code sets into two holder classes, KrsEnm and KysEnm, which have no methods;
' KrsEnm holds only nested enums, and KysEnm adds four Integer constants. Callers compare stored
' codes against these members, so each member's number is the contract: renaming a member keeps
' stored data valid, while changing its value does not. Many sets encode yes/no but disagree on
' which number means yes, using 1 in some sets, 2 in others and 0 in one, and one set puts YES at
' 2 and NO at 3. Several sets repeat across the two classes with the same numbers, so paired sets
' must change together.
Namespace CkrCmn
''' <summary>
''' Holds nested enums only, so members are reached through the class name, for example
''' KrsEnm.KRS_DATKBN.SHIIRE, with no instance needed.
''' </summary>
Public Class KrsEnm

	''' <summary>
	''' Mixes IDs, counts and limits in one enum. JUKICTLID, NENGOID, KEIRICTLID, ZEICTLID,
	''' TANITBLID and KYUYOCTLID all equal 1, so they compare equal to each other, and turning the
	''' number 1 back into a name cannot tell which was meant.
	''' </summary>
	Public Enum KRS
		JUKICTLID = 1
		NENGOID = 1                                         '元号ID
		KEIRICTLID = 1                                      '会社CTLID
		''' <summary>
		''' Same value as KysEnm.KYS_NENGOENUM; change both together.
		''' </summary>
		NENGOENUM = 5
		ZEICTLID = 1
		TANITBLID = 1
		ZEIURSR = 50
		ZEIMAX = 99
		NKMCDTS = 5000
		KYUYOCTLID = 1 'ADD 2019/10/01
	End Enum

	Public Enum KRS_BUNRUI
		''' <summary>
		''' Matches ENM_KF04_BUNRUI.Miharai in the shared definitions class, which is also 4.
		''' </summary>
		MIHARAI = 4
	End Enum

	Public Enum KRS_CNRTN
		''' <summary>
		''' OK is 0, the default of any unset variable of this type, so a result that was never
		''' assigned reads as OK; ERR sits apart at -1.
		''' </summary>
		OK = 0                                              'データコントロールチェック処理成功
		NOTCHK = 1                                          'データコントロールチェック処理失敗
		CHKOK = 2                                           'データコントロールチェック成功
		CANCEL = 3                                          'データコントロールチェックキャンセル
		''' <summary>
		''' These three share a note but are distinct codes 4, 5 and 6, so each needs its own test.
		''' </summary>
		KRCTLNOENTRY = 4                                    '科目コード(未入力エラー)
		KARKMKNOENTRY = 5                                   '科目コード(未入力エラー)
		KASKMKNOENTRY = 6                                   '科目コード(未入力エラー)
		SHOHICTLNOENTRY = 7                                 '消費税コード(未入力エラー)
		KOJINOENTRY = 8                                     '工事番号(未入力エラー)

		KEIYAKUINVALID = 9

		ERR = -1                                            'データコントロールチェック処理失敗
	End Enum

	''' <summary>データ種別</summary>
	Public Enum KRS_DATKBN
		''' <summary>
		''' Codes are sparse (30, 40, 41, 44, 46, 50, 60, 90). A stored number between them matches
		''' no member, so a Select over this type needs Case Else.
		''' </summary>
		SHIHARAI = 30
		SHIIRE = 40
		ZAIRYO = 41
		GAICHU = 44
		KEIHI = 46
		FURIKAE = 50
		SOUKO = 60
		EFILE = 90
	End Enum

#Region "###003 Added Start 2020/04/06"
	''' <summary>
	''' クラス用定数
	''' </summary>
	''' <remarks></remarks>
	Public Enum KRS_HASUSHORI
		''' <summary>
		''' Same codes 1 to 3 as KysEnm.KYS_SYOYOHASU and the first three of KYS_HASUKBN, which adds
		''' NO = 4.
		''' </summary>
		KIRISUTE = 1                ''切り捨て
		SISYAGONYU = 2              ''四捨五入
		KIRIAGE = 3                 ''切り上げ
	End Enum
#End Region


	''' <summary>経費振分 原価・その他区分</summary>
	Public Enum KRS_KEHIFURI
		''' <summary>
		''' No member is 0, so an unset variable of this type matches neither GENK nor SONR.
		''' </summary>
		GENK = 1                        '原価
		SONR = 2                        'その他
	End Enum

	Public Enum KRS_KOJIINPUT
		''' <summary>
		''' Same codes 1 to 5 as KysEnm.KYS_KOJIINPUT and ENM_KOJI_INPUT in the shared definitions
		''' class.
		''' </summary>
		NO = 1                          '不要
		MISEI = 2                       '未請
		GENKA = 3                       '原価明細
		SHUNYU = 4                      '収入明細
		KANSEI = 5                      '完成明細

	End Enum

	Public Enum KRS_KOJIYOSO
		''' <summary>
		''' Only GENKA_ST and GENKA_ED are named, at 1 and 6; codes 2 to 5 have no member of their
		''' own, and MAEUKE continues at 7.
		''' </summary>
		GENKA_ST = 1
		GENKA_ED = 6
		MAEUKE = 7
		NYUKIN = 8
		KANSEI = 9
	End Enum

	''' <summary>個別・一括</summary>
	Public Enum KRS_SYOKYAKUKBN
		''' <summary>
		''' KOBETU is 1 here but 2 in KRS_ZEIKOJYOCALC, where IKATU is 1, so the two sets cannot be
		''' swapped by number.
		''' </summary>
		KOBETU = 1                                              '１．個別償却
		IKKATU = 2                                              '２．一括償却
	End Enum


	Public Enum KRS_KOJIKANSEI
		''' <summary>
		''' Shares codes 1, 2, 8, 9 and -1 with KRS_ZENKIKOJI below, while MISYU = 3 exists only
		''' here. Casting between the two keeps the number, not the meaning.
		''' </summary>
		YES = 1                                             '有
		NO = 2                                              '無
		MISYU = 3                                           '未済有
		BEFORE = 8                                          '前期改定工事なし
		NODATA = 9                                          '改訂工事データ不一致
		ERR = -1                                            'エラー
	End Enum


	Public Enum KRS_MISEFURIKAE
		NO = 1                                              '振り替え行わない
		YES = 2                                             '振り替え行う
	End Enum

	Public Enum KRS_KOJIKEIYAKU
		KEIYAKU = 1                         '契約額
		ZUIJI = 2                           '随時
		DEKIDAKA = 3                        '出来高
		KYOUTUU = 9                         '共通
	End Enum

	Public Enum KRS_KOTEKANRI
		YES = 1                         '個別管理する
		NO = 2                          'しない
	End Enum


	Public Enum KRS_TIMEDSP
		''' <summary>
		''' Same codes as ENM_TIME_DSP in the shared definitions class and as KysEnm.KYS_TIMECNV,
		''' where the members are listed with 2 before 1.
		''' </summary>
		DSP_10 = 1      '追加　2019/12/16
		DSP_60 = 2      '追加　2019/12/16
	End Enum
	Public Enum KRS_YEARDS
		GEN = 1         '追加　2020/02/05
		SEI = 2         '追加　2020/02/05
	End Enum
	
#Region "760"
	''' <summary>前期工事判定</summary>
	Public Enum KRS_ZENKIKOJI
		YES = 1                                             '完成工事あり
		NO = 2                                              '工事未済あり
		BEFORE = 8                                          '前期
		NODATA = 9                                          '改訂工事なし
		ERR = -1                                            'エラー
	End Enum
#End Region


	''' <summary>長・短期区分</summary>
	Public Enum KRS_TAIYOUY

		''' <summary>
		''' This is the only member, and it equals xxKRS_SYOKYAKUHOUx.KINTOU; codes 1 and 2 of that
		''' set have no counterpart here.
		''' </summary>
		KINTOU = 3                                          'きん等額償却
	End Enum

	Public Enum xxKRS_SYOKYAKUHOUx

		TEIRITU = 1                     '定率法
		TEIGAKU = 2                     '定額法
		KINTOU = 3                      'きん等額償却(開業費対応)←変更

	End Enum

	Public Enum KRS_ZEIINPUTKBN
		FURIKAE = 1                                         '振替データ
		SONOTA = 9                                          'その他
	End Enum

	Public Enum KRS_LEN
		''' <summary>
		''' Values repeat inside the set: JUKINM and KOJINM are both 41, and KOSHUNM and HINNM are
		''' both 49. They are copied into KysEnm.KYS_LEN and KYS_LENJYUKI, so a change here needs
		''' the same change there.
		''' </summary>
		KISHU = 9                                           '機種名

		JUKINM = 41                                         '重機名称
		JUKIKBNNM = 13                                      '重機区分名称
		KOJINM = 41                                         '工事名称
		KOSHUNM = 49                                        '工種名称
		HINNM = 49                                          '品名称
	End Enum


	Public Enum KRS_ZEITAISHAKUKBN
		KARI = 1                                            '借方
		KASI = 2                                            '貸方
	End Enum

	''' <summary>
	''' ALL is 3, which is numerically TAISYAKU Or SONEKI, though the enum carries no Flags
	''' attribute.
	''' </summary>
	Public Enum KRS_ZEIHYOJIKBN
		TAISYAKU = 1                                        '貸借
		SONEKI = 2                                          '損益
		ALL = 3                                             '全て
	End Enum


	Public Enum KRS_YUSHUTSUUMU
		''' <summary>
		''' KRS_YUSHUTSUUMU, KRS_YUNYUUMU, KRS_ZEIYUNYUKBN and KRS_ZEIYUSHUTUKBN all use NO = 1 and
		''' YES = 2, but they are separate types, so comparing across them takes a cast.
		''' </summary>
		NO = 1
		YES = 2
	End Enum

	Public Enum KRS_YUNYUUMU
		NO = 1
		YES = 2
	End Enum

	Public Enum KRS_KOTEKMK
		MISESISHUTU = 5                                     '工事費未請求判定用（3行目～（給与は4行目～でしか見ていない。））
	End Enum


	Public Enum KRS_ZEITORIHIKIKBN
		SIIRE = 1
		URIAGE = 2
		TAISYOGAI = 8
		''' <summary>
		''' KONZAI is 9 here and in KRS_ZEIZEIRITUKBN; equal numbers in different enum types still
		''' need a cast to compare.
		''' </summary>
		KONZAI = 9
	End Enum

	Public Enum KRS_ZEIZEIRITUKBN
		ZEI1 = 1
		ZEI2 = 2
		ZEI3 = 3
		KONZAI = 9
	End Enum

	Public Enum KRS_ZEIYUNYUKBN
		NO = 1
		YES = 2
	End Enum

	Public Enum KRS_ZEIYUSHUTUKBN
		NO = 1
		YES = 2
	End Enum

	Public Enum KRS_ZEIKOJYOCALC
		IKATU = 1
		KOBETU = 2
	End Enum

	Public Enum KRS_ZEISINKOKU
		KANIKAZEI = 2
	End Enum

#Region "ST KRS用列拳体"

	Public Enum KRS_RTN
		''' <summary>
		''' NORMAL is 1 rather than 0, so the default value 0 is no member at all and cannot be
		''' taken as success.
		''' </summary>
		NORMAL = 1         ' 正常機能
		NODATA = 2         ' 該当データなし
		ABEND = -1         ' 正常終了不可発生
	End Enum
#End Region 'KRS_RTN

	End Class
	''' <summary>
	''' Mixes four Integer constants with nested enums. The constants are plain Integers, so unlike
	''' enum members they compare with numbers without a cast.
	''' </summary>
	Public Class KysEnm

	''' <summary>
	''' Same values as the KrsEnm.KRS members NENGOID, KEIRICTLID, NENGOENUM and KYUYOCTLID.
	''' </summary>
	Public Const KYS_NENGOID As Integer = 1
	Public Const KYS_KEIRICTLID As Integer = 1
	Public Const KYS_NENGOENUM As Integer = 5
	Public Const KYS_KYUYOCTLID As Integer = 1


#Region "KYLST列拳体"
		'KY09LST.CKY 　「給与・課税区分科目」用リスト　　クラス

	''' <summary>性別</summary>
	Public Enum KYS_SEIBETU
		MAN = 1                                             '男
		WOMAN = 2                                           '女
		KOUNAIFU = 3                                        '法人
		FRNMAN = 4                                          '外国人男  #U-003 追加
		FRNWOMAN = 5                                        '外国人女  #U-003 追加
	End Enum

	''' <summary> 節句 </summary>
	Public Enum KYS_SETUZOKUSI
		''' <summary>
		''' The leading underscore lets keyword names such as OR, AND and END serve as member names.
		''' </summary>
		_OR = 1                                             ' ・・また | OR
		_AND = 2                                            ' ・・そして & AND
		_END = 3                                            ' ・・おわり
	End Enum

	''' <summary>項目・定数区分</summary>
	Public Enum KYS_KOUMOKUKBN
		KOTEIKOMOKU = 1												'固定項目
		KOTEITANKA = 2												'固定単価
		HENDOKOMOKU = 3												'変動項目
		KEISANKOMOKU = 4											'計算項目
		AUTOKEISAN = 5												'自動計算ボタンで計算した項目
	End Enum

	''' <summary>計算・条件区分</summary>
	Public Enum KYS_KEISANJOKEN
		KEISAN = 1                                          '計算
		JOKEN = 2                                           '条件
		NO = 3                                              '無
	End Enum

	''' <summary>常時・補助区分</summary>
	Public Enum KYS_JYOKENKBN
		MATCH = 1                                           '常時計算
		NOMATCH = 2                                         '補正
	End Enum

	''' <summary>演算子</summary>
	Public Enum KYS_ENZANSI
		_ADD = 1                                            '加算
		_SUB = 2                                            '減算
		_MULTI = 3                                          '乗算
		_DIVIDE = 4                                         '除算
		_EQUAL = 5                                          '代入
	End Enum

	Public Enum KYS_FUTOUGOU
		EQUAL = 1                                           '等号
		SYOU = 2                                            '小なり
		DAI = 3                                             '大なり
		IKA = 4                                             '以下
		IJYOU = 5                                           '以上
		NOTEQUAL = 6
	End Enum

	''' <summary>項目・定数区分</summary>
	Public Enum KYS_TEISUKBN
		KOUMOKU = 1                                         '項目
		TEISU = 2                                           '定数
	End Enum

	Public Enum KYS_DOUKYO
		YES = 1                                             '有
		NO = 2                                              '無
	End Enum

	Public Enum KYS_MISEINEN
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_NMLPAPER
		A4 = 1
		B4 = 2
	End Enum

	Public Enum KYS_ZEI
		KOU = 1                                             '甲
		OTSU = 2                                            '乙
		ZEIRITU = 3                                         '税率
		ZEIGAKU = 4                                         '税額
		FUYOU = 5
	End Enum


	Public Enum KYS_KINTAIKBN
		NISSU = 1                                           '日数
		KAISU = 2                                           '回数
		TIME = 3                                            '時間
		KINGAKU = 4                                         '金額
	End Enum

	Public Enum KYS_TINGINSYORI
		KYUYO = 1                                           '給与
		SYOYO = 2                                           '賞与
	End Enum


	Public Enum KYS_ITEMPRINT
		YES = 1                                             '有
		NO = 2                                              '無
	End Enum

	''' <summary>処理対象／処理除外</summary>
	Public Enum KYS_JYOKENMATCH
		''' <summary>
		''' YES is 2 and NO is 3, so neither 0 nor 1 is a member, unlike the 1/2 layout of
		''' KYS_USEKBN just below.
		''' </summary>
		YES = 2
		NO = 3
	End Enum

	''' <summary>使用区分（USEKBN）</summary>
	Public Enum KYS_USEKBN
		YES = 1                                             '有
		NO = 2                                              '無
	End Enum

#End Region

#Region "PMM列拳体  共有列拳体"
	'                　　　　　　　　　KYDBSQLH.PMM を読む。

	Public Enum KYS_ZANGYOADD
		YES = 1										'残業控除をする
		NO = 2										'残業控除をしない
	End Enum

	Public Enum KYS_ROUJIN
		YES = 1                                             '老人控除対象者
		NO = 2                                              'しない
	End Enum


	Public Enum KYS_HOKENADD
		YES = 1                                             '社会保険控除をする
		NO = 2                                              '社会保険控除をしない
	End Enum

	Public Enum KYS_GENGAKUADD
		YES = 1                                             '源泉控除をする
		NO = 2                                              '源泉控除をしない
	End Enum

	Public Enum KYS_TUUKINTEATE
		YES = 1                                             '通勤手当控除をする
		NO = 2                                              '通勤手当控除をしない
	End Enum

	Public Enum KYS_ROUMUHAIFU
		''' <summary>
		''' Flips the layout of the sets just above: here NO is 1 and YES is 2, as in KYS_ROUNENYA.
		''' </summary>
		NO = 1                                              '対象外
		YES = 2                                             '対象
	End Enum

	Public Enum KYS_ROUNENYA
		NO = 1                                              '対象外
		YES = 2                                             '対象
	End Enum


	Public Enum KYS_KYUYOHOKEN
		''' <summary>
		''' Same names and codes 1 to 6 as KYS_SYOYKOYOU; only the note on HENDOU differs.
		''' </summary>
		ZEIRITU1 = 1                                        '算出元１税率１
		ZEIRITU2 = 2                                        '算出元２税率２
		ZEIRITU3 = 3                                        '算出元２税率３
		KOTEI = 4                                           '固定無
		HENDOU = 5                                          '変動有
		FUYOU = 6                                           '変動無
	End Enum

	Public Enum KYS_SYOYOHOKEN
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_SYOYOKAIGO
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_SYOYOHASU
		KIRISUTE = 1
		SISYAGONYU = 2
		KIRIAGE = 3
	End Enum


	Public Enum KYS_SYOYKOYOU
		ZEIRITU1 = 1                                        '算出元１税率１
		ZEIRITU2 = 2                                        '算出元２税率２
		ZEIRITU3 = 3                                        '算出元２税率３
		KOTEI = 4                                           '固定無
		HENDOU = 5                                          'DE標準
		FUYOU = 6                                           '変動無
	End Enum

	Public Enum KYS_SAIGAISYA
		''' <summary>
		''' NO is 0 here, so an unset value reads as NO; KYS_DEATH, KYS_CHOKAZANGYO and
		''' KYS_TOTALZANGYOIN follow the same layout.
		''' </summary>
		NO = 0                                              '対象外
		YES = 1                                             '対象
	End Enum


	Public Enum KYS_KAZEIKBN

		KAZEI = 1                                           '課税者
		HIKAZEI = 2                                         '非課税
		NO = 3                                              '無
	End Enum


	Public Enum KYS_DEATH
		NO = 0                                              '但し死亡した者以外
		YES = 1                                             '但し死亡した者
	End Enum

	Public Enum KYS_GIMUNISSU
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_TOKUBETUSYOGAI
		YES = 1
		NO = 2
	End Enum

	Public Enum KYS_FUTUSYOGAI
		YES = 1
		NO = 2
	End Enum

	Public Enum KYS_TOKUTEI
		YES = 1
		NO = 2
	End Enum

	Public Enum KYS_HIYATOIHOKEN
		HITAISYO = 1
		TAISYO = 2
	End Enum


	Public Enum KYS_CHOSEIKOJYO
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_NENCHO
		SYOTOKU1 = 9000000
		SYOTOKU2 = 9500000
		SYOTOKU3 = 10000000
	End Enum

	Public Enum KYS_NENSYOU
		YES = 1
		NO = 2

	End Enum

	Public Enum KYS_SYOYOSIKYU
		GENKIN = 1
		FURIKOMI = 2
	End Enum

	Public Enum KYS_SYOYOKIKIN
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_BANKKOUZA
		FUTUU = 1
		TOUZA = 2
	End Enum

	Public Enum KYS_KOSHINKIJYUN As Integer
		NIPPO = 0
		SIKYUBI = 1
	End Enum

	Public Enum KYS_ZANGYOKEISAN
		NO = 1
		YES = 2
	End Enum


	Public Enum KYS_KYUYOSIHARAI
		KOBETU = 1
		GENKIN = 2
		FURIKOMI = 3
	End Enum


	Public Enum KYS_SYOYOSIHARAI
		KOBETU = 1
		GENKIN = 2
		FURIKOMI = 3
	End Enum

	Public Enum KYS_KOTEKMK
		MISESISHUTU = 5                                     '工事費未請求判定用（3行目～（給与は4行目～でしか見ていない。））
	End Enum


	Public Enum KYS_CHOKAZANGYO
		NO = 0                                              '該当なし
		YES = 1                                             '該当する
	End Enum

	Public Enum KYS_SYOGAISYA
		NO = 1											'該当なし
		FUTSU = 2
		TOKU = 3										'特　別
	End Enum

	Public Enum KYS_CHINGINDAICYO
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_COMPNMPRINT
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_DAITYOKEISAN
		''' <summary>
		''' YES is 0 and NO is 1, so an unset value reads as YES.
		''' </summary>
		YES = 0
		NO = 1
	End Enum

	Public Enum KYS_DELKBN
		USUAL = 1
		EDIT = 2
		DEL = 3
	End Enum

	Public Enum KYS_FUYOUKBN
		FUYOU = 1
		FUYOUGAI = 2
		MITOUROKU = 3
		NENSHOSYA = 4
	End Enum

	Public Enum KYS_GENZEI
		YES = 1
		NO = 2
	End Enum

	Public Enum KYS_HAIFUKEISAN
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_HASUKBN
		KIRISUTE = 1
		SISYAGONYU = 2
		KIRIAGE = 3
		NO = 4
	End Enum

	Public Enum KYS_HASUUKEISAN
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_HASUYOKIN
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_HOKENHAIFU
		HIHOKENSYA = 1
		KAISYA = 2
	End Enum

	Public Enum KYS_HOLIDAYKBN
		WEEKDAY = 1
		HOLIDAY = 2
		KOUKYU = 3
	End Enum

	Public Enum KYS_JOKENSIKI
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_KAFU
		NO = 1
		WOMAN = 2
		MAN = 3
		TOKUBETU = 4
		KAFU = 5
		HITORI = 6
	End Enum

	Public Enum KYS_KINROUGAKUSEI
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_KOJIINPUT
		NO = 1
		MISEI = 2
		GENKA = 3
		SHUNYU = 4
		KANSEI = 5
	End Enum

	Public Enum KYS_KYUSYOKU
		SYUGYO = 1
		TAISYOKU = 2
	End Enum

	Public Enum KYS_KYUYOKEITAI
		MONTH = 1
		DAYMONTH = 2
		DAY = 3
		TIME = 4
	End Enum

	Public Enum KYS_KYUYOMEISAI
		COPY = 1
		DOT = 2
	End Enum

	Public Enum KYS_KYUYOSIKYU
		GENKIN = 1
		FURIKOMI = 2
	End Enum

	Public Enum KYS_LASTLINECTL
		YES = 1
		NO = 2
	End Enum

	Public Enum KYS_LEN
		KOJINM = 41
		KOSHUNM = 49
		HINNM = 49
	End Enum

	Public Enum KYS_LENJYUKI
		KISHU = 9
		JUKINM = 41
		JUKIKBNNM = 13
	End Enum

	Public Enum KYS_MEISAIKUGIRI
		YES = 1
		NO = 2
	End Enum

	Public Enum KYS_MISEFURIKAE
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_NENCYOKEISAN
		TANDOKU = 1
		KYUYO = 2
		SYOYO = 3
		''' <summary>
		''' NOCALC is 0 though it is listed last. Declaration order does not affect values, and an
		''' unset value reads as NOCALC.
		''' </summary>
		NOCALC = 0
	End Enum

	Public Enum KYS_NENCYOSYORI
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_NIPPOINPUT
		DENPYO = 1
		TIMECARD = 2
		RYORITU = 3
	End Enum

	Public Enum KYS_NIPPOKIJUN
		DAY = 1
		SYAIN = 2
	End Enum

	Public Enum KYS_RYOGAKUHASU
		''' <summary>
		''' Values are not in listed order: _50SENIKA (49) is below _50SENMIMAN (50), so any
		''' ordering comparison follows these numbers, not the declaration sequence.
		''' </summary>
		_KIRISUTE = 0
		_50SENMIMAN = 50
		_50SENIKA = 49
		_KIRIAGE = 99
	End Enum

	Public Enum KYS_SYOYOMEISAI
		COPY = 1
		DOT = 2
	End Enum

	Public Enum KYS_SYOYONENKIN
		NO = 1
		YES = 2
	End Enum

	Public Enum KYS_SYUUROU
		SYUUGYO = 1
		TAISYOKU = 2
		KYUSYOKU = 3
	End Enum

	Public Enum KYS_TIMECNV
		_60 = 2
		_10 = 1
	End Enum

	Public Enum KYS_TOTALZANGYOIN
		NO = 0
		YES = 1
	End Enum

	Public Enum KYS_YEARDSP
		GEN = 1
		SEI = 2
	End Enum

	Public Enum KYS_YUKYUKANRI
		NO = 1
		YES = 2
	End Enum
#End Region

	End Class
End Namespace
