Imports System.Data
Imports COMLIBRARY

''' <summary>
''' All members are Shared, so one set of values serves the whole process. They start empty, zero,
''' False or Nothing until assigned.
''' </summary>
Public Class ElrezoEmsInfo

#Region "フィールド、プロパティ定義"
#Region "パス：パス系はすべて最後に\を付ける"
    ''' <summary>
    ''' インストールパス（EXE, \DLLなど）
    ''' </summary>
    ''' <value>パス（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property SystemPath As String = String.Empty

    ''' <summary>
    ''' 開発ファイルなどのデータパス
    ''' </summary>
    ''' <value>パス（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property DataPath As String = String.Empty

    ''' <summary>
    ''' システム区分(いわゆるプロジェクト)
    ''' </summary>
    ''' <value>区分名称（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property SystemKbn As String = String.Empty

    ''' <summary>
    ''' Excelパス
    ''' </summary>
    ''' <value>パス（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property ExcelPath As String = String.Empty

    ''' <summary>
    ''' 工事予定表パス
    ''' </summary>
    ''' <value>パス（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property KoujiPath As String = String.Empty

    ''' <summary>
    ''' ＤＢ作成用の工事予定表パス
    ''' </summary>
    ''' <value>パス（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property DbMakeKoujiPath As String = String.Empty

    ''' <summary>
    ''' Frxパス
    ''' </summary>
    ''' <value>パス（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property TFormPath As String = String.Empty

    ''' <summary>
    ''' Frv文字列パス
    ''' </summary>
    ''' <value>パス（最後に\を付ける）</value>
    ''' <remarks></remarks>
    Public Shared Property VFormPath As String = String.Empty

#End Region

    ''' <summary>
    ''' Excelインストール（true or false）
    ''' </summary>
    ''' <value>true or false</value>
    ''' <remarks></remarks>
    Public Shared Property blnEXCEL_INSTALLED As Boolean = False

    ''' <summary>
    ''' Excelのバージョン（INSTALL時に取得）
    ''' </summary>
    ''' <value>バージョン値</value>
    ''' <remarks></remarks>
    Public Shared Property dblEXCEL_VERSION As Double = 0.0

    ''' <summary>
    ''' システム名
    ''' </summary>
    ''' <value>名称</value>
    ''' <remarks></remarks>
    Public Shared Property SystemName As String = String.Empty

#Region "SKM.ini"
    ''' <summary>
    ''' 期首年度
    ''' </summary>
    ''' <value>年度(yyyy)</value>
    ''' <remarks></remarks>
    Public Shared Property SYS_NENDO As String = String.Empty

    ''' <summary>
    ''' 期首年度（元年）
    ''' </summary>
    ''' <value>年度(99)</value>
    ''' <remarks></remarks>
    Public Shared Property SYS_NENDO_H99 As String = String.Empty

    ''' <summary>
    ''' DBサーバー名
    ''' </summary>
    ''' <value>名称</value>
    ''' <remarks></remarks>
    Public Shared Property SYS_SERVER_NAME As String = String.Empty

    ''' <summary>
    ''' 社区分
    ''' </summary>
    ''' <value>社区分</value>
    ''' <remarks></remarks>
    Public Shared Property SYS_CS_KBN As Integer = 0

    ''' <summary>
    ''' 使用する社番(複数入力可)
    ''' </summary>
    ''' <value>社番(,区切り)</value>
    ''' <remarks></remarks>
    Public Shared Property SYS_CS_CONNECT As Integer = 0

#End Region

#Region "ログイン情報"

    ''' <summary>
    ''' ユーザーID
    ''' </summary>
    ''' <value>ユーザー名称</value>
    ''' <remarks></remarks>
    Public Shared Property SYS_USER_ID As String = String.Empty

#End Region

#Region "工事情報"

    ''' <summary>
    ''' 工期（開始）
    ''' </summary>
    ''' <value>yyyy/mm/dd</value>
    ''' <remarks></remarks>
    Public Shared Property KOJI_KOKI_START As Date

    ''' <summary>
    ''' 工期（終了）
    ''' </summary>
    ''' <value>yyyy/mm/dd</value>
    ''' <remarks></remarks>
    Public Shared Property KOJI_KOKI_END As Date

#End Region

#Region "工事予定表選択"

    ''' <summary>
    ''' 工事予定表　工事名称１
    ''' </summary>
    ''' <value>名称</value>
    ''' <remarks></remarks>
    Public Shared Property CO2_KOJINAME1 As String = String.Empty

    ''' <summary>
    ''' 工事予定表　工事名称２
    ''' </summary>
    ''' <value>名称</value>
    ''' <remarks></remarks>
    Public Shared Property CO2_KOJINAME2 As String = String.Empty

    ''' <summary>
    ''' 工事予定表選択時にDBを保存する場合のDB名称
    ''' </summary>
    ''' <value>名称</value>
    ''' <remarks></remarks>
    Public Shared Property CO2_SELKOJI_DBNAME As String = String.Empty

    ''' <summary>
    ''' 工事予定表選択時にDBを保存する場合のDBNO
    ''' </summary>
    ''' <value>NO</value>
    ''' <remarks></remarks>
    Public Shared Property CO2_SELKOJI_SEQNO As Integer = 0

#End Region

#Region "パラメータ"

    ''' <summary>
    ''' プログラムID
    ''' </summary>
    ''' <value>ID</value>
    ''' <remarks></remarks>
    Public Shared Property PARAM_PG_ID As String = String.Empty

    ''' <summary>
    ''' ログインID
    ''' </summary>
    ''' <value>ログインID</value>
    ''' <remarks></remarks>
    Public Shared Property PARAM_LOGIN_ID As String = String.Empty

#End Region

#Region "年号"

    ''' <summary>
    ''' 年号区分
    ''' </summary>
    ''' <value>名称</value>
    ''' <remarks></remarks>
    Public Shared Property NengoKbn As ElrezoDefinition.ENM_YEAR_DSP

#End Region

#Region "CF000"

    ''' <summary>
    ''' CF000
    ''' </summary>
    ''' <value>ID</value>
    ''' <remarks></remarks>
    Public Shared Property CF000 As DataTable = Nothing

#End Region

#End Region

End Class
