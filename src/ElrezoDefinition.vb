''' <summary>
''' Collects shared enums, the STC_UDL structure of connection-file names, and string and integer
''' constants, with no methods, so everything is reached through the class name. Several enums
''' repeat codes held in CkrCmn: ENM_KRS_OTHER, ENM_KF04_BUNRUI, ENM_KOJI_INPUT, ENM_TIME_DSP and
''' ENM_YEAR_DSP carry the same numbers as matching KrsEnm and KysEnm sets, so a change on one side
''' needs the same change on the other. Constants are fixed at compile time, so code in other
''' assemblies keeps the old value until it is rebuilt.
''' </summary>
Public Class ElrezoDefinition
	Public Enum ENM_GNEGO_CONV
		''' <summary>
		''' Codes start at 1 and no member is 0, so an unset value matches none of them.
		''' </summary>
		GengoOnly = 1
		YearOnly = 2
		YearAndMonth = 3
		YearAndMonthAndDay = 4
		MonthAndDay = 5
		MonthAndDayDelimiterSlash = 6
		DelimiterHyphen = 7
		YearValue = 8
		YearAndMonthValue = 9
		YearAndMonthDelimiterSlash = 10
		YearAndMonthAndDayValue = 11		'ADD 2020/06/30
	End Enum

	Public Enum ENM_SHORIYM_CTRLMODE
		''' <summary>
		''' Listed from 5 down to 2; no member has code 1, and listing order does not affect values.
		''' </summary>
		Furikae = 5
		Siire = 4
		Siharai = 3
		Yotei = 2
	End Enum

	Public Enum ENM_KESSAN_MONTH
		''' <summary>
		''' Codes start at 13, so they never overlap 1 to 12.
		''' </summary>
		Kessan1 = 13
		Kessan2 = 14
		Kessan3 = 15
	End Enum
	Public Enum ENM_KOJI_INPUT
		No = 1
		Misei = 2
		Genka = 3
		Shunyu = 4
		Kansei = 5
	End Enum

	''' <summary>CO2Editingの種類</summary>
	Public Enum ENM_CO2EDIT_FLG
		''' <summary>
		''' No explicit values are given, so members are 0, 1 and 2, and an unset value reads as
		''' Editing_Proposal.
		''' </summary>
		Editing_Proposal
		Editing_Standard
		Editing_Remake
	End Enum

	Public Enum ENM_KRS_OTHER
		''' <summary>
		''' Both members equal 1, so they compare equal, and a lookup from 1 back to a name is
		''' ambiguous.
		''' </summary>
		NengoID = 1
		KeiriCtlID = 1
	End Enum

	Public Enum ENM_KF04_BUNRUI
		Miharai = 4
	End Enum
	''' <summary>
	''' Holds only constants, which are shared, so they are read through the class as STC_UDL.Mst
	''' without an instance.
	''' </summary>
	Public Structure STC_UDL
		''' <summary> Master.udl</summary>
		Public Const Mst As String = "Master.udl"
		''' <summary> 管理.udl</summary>
		Public Const Knr As String = "管理.udl"
		''' <summary> 管理Master.udl</summary>
		Public Const KnM As String = "管理Master.udl"
		''' <summary> 共通.udl</summary>
		Public Const Com As String = "共通.udl"
		''' <summary> 経理.udl</summary>
		Public Const Kei As String = "経理.udl"
		''' <summary> 重機.udl</summary>
		Public Const Juk As String = "重機.udl"
		''' <summary> 給与.udl</summary>
		Public Const Kyu As String = "給与.udl"
	End Structure

	''' <summary>プレビュー区分</summary>
	Public Enum ENM_PRINT_MODE
		''' <summary>印刷</summary>
		Print
		''' <summary>プレビュー</summary>
		Preview
		''' <summary>Excel</summary>
		Excel
		''' <summary>PDFファイル</summary>
		Pdf
		''' <summary>CSVファイル</summary>
		Csv
		''' <summary>簡易Excel</summary>
		Easy_Excel
	End Enum

	''' <summary>新データ区分</summary>
	Public Enum ENM_NEWDATA_KBN
		''' <summary>通常データ</summary>
		NormalData
		''' <summary>新データ</summary>
		NewData
	End Enum

	Public Enum ENM_PRINT_LAYOUT
		''' <summary>
		''' Implicit values 0 and 1, so Meisai is the default.
		''' </summary>
		Meisai
		Tanpyo
	End Enum

	Public Enum ENM_TIME_DSP
		Dsp10 = 1       '追加　2019/08/02
		Dsp60 = 2       '追加　2019/08/02
	End Enum

	Public Enum ENM_YEAR_DSP
		Gengou = 1      	'追加　2020/02/06
		Seireki = 2     	'追加　2020/02/06
	End Enum

	'共通定数
	''' <summary>インスタンスヘッダー</summary>
	Public Const G_STR_INSTANCE_HEADER As String = "CISA"
	'カスタム作成起動 added start -------------------------------------------
	'DB名定数 add 20190418
	''' <summary>管理DB名</summary>
	Public Const G_STR_DBNAME_KANRI As String = "Keiri2_database"
	''' <summary>共通DB名</summary>
	Public Const G_STR_DBNAME_COM As String = "Cmn_database"
	''' <summary>経理DB名</summary>
	Public Const G_STR_DBNAME_KEIRI As String = "Kr_database"
	''' <summary>重機DB名</summary>
	Public Const G_STR_DBNAME_JUKI As String = "Jk_database"
	''' <summary>給与DB名</summary>
	Public Const G_STR_DBNAME_KYUYO As String = "Ky_database"
	'カスタム作成起動 added end ------------------------------------------------------

	'add 20190507 カスタム作成起動：コンテキスト
	''' <summary>会社マスタ</summary>
	Public Const KEIRI_CTLID As Integer = 1               'デフォルト経理CTLID
	'ini　追加

	''' <summary>CKRのiniファイル</summary>
	Public Const G_CKR_INI As String = "Ckr.ini"

	'DB接続系
	Public Const G_STR_DBPASS As String = "YOUR_DB_PASSWORD"

	'パスワードマスタメンテナンス
	Public Const KrCmnPwd_EXE_NAME As String = "\Bin\KrCmnPwd_EXE.exe"
	'現在日付変更
	Public Const KrDateSet_EXE_NAME As String = "\Bin\KrDateSet_EXE.exe"
	'領収書用紙連番チェック
	Public Const KrChkLRKingk_KrZanChk_NAME As String = "\Bin\KrChkLRKingk_KrZanChk.exe"
	'給与モジュールサブ起動名
	Public Const KYDY0010_SUB_NAME As String = "\Bin\KYDY0010_SUB.exe"

	'#### 20190325 expression for initialize system titlebar
	''' <summary>レジストリ　 システム区分</summary>
	Public Const G_STR_REGEDITKEY_SYSKBN As String = "SystemKbn"
	''' <summary>システム名</summary>
	Public Const G_STR_SYSTEM_NAME As String = "CISA経理R"

End Class
