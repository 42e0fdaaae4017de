' Reads and writes the appSettings section of one .config file as string key/value pairs. A
' constructor builds the file path, checks it and possibly creates it through the library's
' directory and file helpers, and then opens it as a mapped configuration in m_mapfile. If that
' check fails, only a message box is shown and m_mapfile stays Nothing. Every later call then
' fails inside its own Try, so reads give Nothing and writes give False. Keys can be plain strings
' or enum members, whose names are the keys. Writes go to disk at once while IsAlwaysSave is True;
' otherwise the caller must call Save.
Imports System.Configuration
Imports COMLIBRARY.ComFunc.MdlFile
Imports COMLIBRARY.ComFunc.MdlComValue

Public Class ElrezoConfigSetting

#Region "コモンメンバ宣言"
    Private m_strConfigPath As String    '構成ファイルパス
    Private m_cfgFile As Configuration
    ''' <summary>
    ''' The map only carries the file name, which SetConfiguration fills in just before opening the
    ''' file.
    ''' </summary>
    Private m_cfgMap As ExeConfigurationFileMap = New ExeConfigurationFileMap    '構成マップ
    ''' <summary>
    ''' This holds the opened configuration that every get, set and remove works on; it is Nothing
    ''' until SetConfiguration runs.
    ''' </summary>
    Private m_mapfile As Configuration   'マップファイル
#End Region

#Region "定数定義"
    Private Const STR_SETTING As String = ".config"         'デフォルト構成ファイル名
    ''' <summary>
    ''' The value matches the name of ENM_CKRAPP_NAME.LogInID, so a lookup by this string and a
    ''' lookup by the enum reach the same key.
    ''' </summary>
    Public Const G_STR_LOGINID As String = "LogInID"        'ログインＩＤ
#End Region

#Region "列挙型定義"
    ''' <summary>
    ''' The generic GetValue and SetValue use the member names of these enums as keys, not their
    ''' numeric values, so renaming a member changes which key is read.
    ''' </summary>
    Public Enum ENM_CKRAPP_NAME
        SystemFullName
        SystemName
        LogInID
        KoujiCode
        CSConectSelect          'データベース選択
        CSConect                'サーバー名
        CliantAlone             'クライアント・スタンドアロン指定
        UseServerNo             '稼働サーバー番号
        UserFont                'ユーザー設定代用フォント
        UserZoom                'ユーザー設定代用拡大率
        VideoPlay               'ビデオ再生サーバー
        GraphicsAccelerator     'グラフィックスアクセラレーター

    End Enum
    Public Enum ENM_SETTING_NAME
        ServerName              'サーバー名
        UserId                  'ユーザーID
        Password                'パスワード
        InstanceName            'インスタンス名
    End Enum

    Public Enum ENM_USER_NAME
        User                    'メインユーザー名
        Busyo                   '部署名
        Zoom                    '表示ズーム率
    End Enum

    ''' <summary>
    ''' The member name becomes the file name, so ElrezoApp opens "ElrezoApp.config" in the folder
    ''' from GetBinConfigFilePath.
    ''' </summary>
    Public Enum ENM_FILENAME
        ElrezoApp                  'アプリ制御フォルダー
        InitialSetting          '初期設定値フォルダー
        User                    'ユーザーファイルフォルダー

    End Enum

#End Region

#Region "プロパティ・メソッド"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_enmMode">ファイル選択モード</param>
    Public Sub New(ByVal p_enmMode As ENM_FILENAME)
        Me.New(p_enmMode, True)
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_enmMode">ファイル選択モード</param>
    ''' <param name="p_blnFileCreate">ファイル存在しない場合の動作[TRUE:作成、FALSE:MsgBox表示]</param>
    Public Sub New(ByVal p_enmMode As ENM_FILENAME, ByVal p_blnFileCreate As Boolean)
        ''パス設定
        m_strConfigPath = GetBinConfigFilePath()
        m_strConfigPath &= "\"
        ' Enum.GetName returns Nothing for a value that is not a defined member, which would leave
        ' the name as just ".config".
        m_strConfigPath &= System.Enum.GetName(p_enmMode.GetType, p_enmMode)          '構成ファイル名
        m_strConfigPath &= STR_SETTING					'拡張子
        ''ファイル存在チェック
        If FileExistsCheck(p_blnFileCreate) Then
            SetConfiguration()
        Else
            ShowErrMessage()
        End If
    End Sub

    Public Sub New(ByVal p_strFullFileName As String)
        Me.New(p_strFullFileName, True)
    End Sub

    Public Sub New(ByVal p_strFileName As String, ByVal p_blnFileCreate As Boolean)
        'パス設定
        m_strConfigPath = GetConfigFilePath()
        ' Path.Combine returns p_strFileName unchanged when it is an absolute path, so a full file
        ' name replaces the base folder.
        m_strConfigPath = IO.Path.Combine(m_strConfigPath, p_strFileName)

        ''ファイル存在チェック
        If FileExistsCheck(p_blnFileCreate) Then
            SetConfiguration()
        Else
            ShowErrMessage()
        End If
    End Sub

    ''' <summary>
    ''' 構成ファイルパスの取得
    ''' </summary>
    Public ReadOnly Property ConfigPath() As String
        Get
            Return m_strConfigPath
        End Get
    End Property

    ''' <summary>
    ''' This defaults to True. Setting it to False lets many SetValue or Remove calls share one
    ''' later Save.
    ''' </summary>
    Public Property IsAlwaysSave As Boolean = True

    ''' <summary>
    ''' キー値の取得
    ''' </summary>
    ''' <param name="p_strKey">キー名称</param>
    ''' <returns>keyにより取得された値</returns>
    Public Function GetValue(ByVal p_strKey As String) As String
        Dim strRet As String = Nothing
        Try
            '該当キーが存在する場合値を取得
            If m_mapfile.AppSettings.Settings.AllKeys.Contains(p_strKey) Then
                strRet = m_mapfile.AppSettings.Settings(p_strKey).Value
            End If
        Catch ex As Exception
            Return strRet
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' キー値の取得
    ''' </summary>
    ''' <typeparam name="enmType">キー項目列挙型</typeparam>
    ''' <param name="p_enmKey">キー名称</param>
    ''' <returns>keyにより取得された値</returns>
    Public Function GetValue(Of enmType)(ByVal p_enmKey As enmType) As String
        Try
            Dim strRet As String = Nothing
            ' A key whose type is not an enum is never looked up, and the result is Nothing.
            If TypeOf p_enmKey Is [Enum] Then
                strRet = GetValue([Enum].GetName(p_enmKey.GetType, p_enmKey))
            End If
            Return strRet
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetValue(Of enmType)(ByVal p_enmKey As String) As enmType
        Try
            ' The stored String is converted to enmType, such as "1" to an Integer, Boolean or
            ' enum. A value that cannot be converted gives the default of enmType.
            Return CType(CType(GetValue(p_enmKey), Object), enmType)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' キー値の設定
    ''' </summary>
    ''' <param name="p_strKey">キー名称</param>
    ''' <param name="p_strValue">設定値</param>
    ''' <returns>True:設定成功、False:設定失敗</returns>
    '----変更履歴----------------------------------------------------
    'Ver.01.00.00.20130325   20130325   該当キーがない場合新規作成
    '----------------------------------------------------------------
    Public Function SetValue(ByVal p_strKey As String, ByVal p_strValue As String) As Boolean
        Try
            '該当キーが存在する場合値をセット
            If m_mapfile.AppSettings.Settings(p_strKey) IsNot Nothing Then
                m_mapfile.AppSettings.Settings(p_strKey).Value = p_strValue
            Else
                KeyAdd(p_strKey, p_strValue)
            End If
            ' If saving fails, the result is False, but the change stays in m_mapfile and is
            ' written by the next successful save. A new key has already been saved inside KeyAdd,
            ' so with IsAlwaysSave it is written twice.
            If IsAlwaysSave = True Then Call m_mapfile.Save()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' キー値の設定
    ''' </summary>
    ''' <typeparam name="enmType">キー項目列挙型</typeparam>
    ''' <param name="p_enmKey">キー名称</param>
    ''' <param name="p_strValue">設定値</param>
    ''' <returns>True:設定成功、False:設定失敗</returns>
    Public Function SetValue(Of enmType)(ByVal p_enmKey As enmType, ByVal p_strValue As String) As Boolean
        Dim retBln As Boolean = False
        Try
            ' A key that is not an enum leaves retBln False, and exceptions are swallowed, so
            ' False covers both cases.
            If TypeOf p_enmKey Is [Enum] Then
                retBln = SetValue([Enum].GetName(p_enmKey.GetType, p_enmKey), p_strValue)
            End If
        Catch ex As Exception
        End Try
        Return retBln
    End Function

    ''' <summary>
    ''' 変更した値を保存する
    ''' </summary>
    ''' <returns>True:保存成功、False:保存失敗</returns>
    Public Function Save() As Boolean
        Try
            ' This writes all pending changes from m_mapfile back to the file at m_strConfigPath.
            m_mapfile.Save()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' キー値の削除
    ''' </summary>
    ''' <param name="p_strKey">キー名称</param>
    ''' <returns>True:削除成功、False:削除失敗</returns>
    Public Function Remove(ByVal p_strKey As String) As Boolean
        Try
            '該当キーが存在する場合削除
            If m_mapfile.AppSettings.Settings(p_strKey) IsNot Nothing Then
                m_mapfile.AppSettings.Settings.Remove(p_strKey)
            End If
            If IsAlwaysSave = True Then Call m_mapfile.Save()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#End Region

#Region "内部処理"
    '================================================================================
    ' 機能: 上記ドライブ・フォルダーに該当ファイルが存在しない場合の動作
    ' 引数: なし
    ' 戻値: なし
    '================================================================================
    Private Sub ShowErrMessage()
        ' Only the message is shown; the constructor then finishes with m_mapfile still Nothing.
        System.Windows.MessageBox.Show("構成ファイルが存在しません" & vbCrLf & _
        "対象パス：" & m_strConfigPath)
    End Sub

    '================================================================================
    ' 機能: 構成ファイルの設定
    ' 引数: なし
    ' 戻値: なし
    '================================================================================
    Private Sub SetConfiguration()
        m_cfgMap.ExeConfigFilename = m_strConfigPath
        ' ConfigurationUserLevel.None opens the single mapped file with no per-user configuration
        ' layered on top of it.
        m_mapfile = ConfigurationManager.OpenMappedExeConfiguration(m_cfgMap, ConfigurationUserLevel.None)
    End Sub

    '================================================================================
    ' 機能: ファイル存在チェック
    ' 引数: p_blnCreate [I]存在しない場合の動作[TRUE:作成、FALSE:MsgBox表示]
    ' 戻値: True  - 初期設定成功
    ' 　　　False - 初期設定失敗
    '================================================================================
    Private Function FileExistsCheck(ByVal p_blnCreate As Boolean) As Boolean
        Try
            ' Both helpers must return True. OrElse skips the file check once the directory check
            ' fails, and p_blnCreate decides whether they may create what is missing. Any
            ' exception counts as failure.
            If IsDirExistsCreate(m_strConfigPath, p_blnCreate, True) = False OrElse IsFileExistsCreate(m_strConfigPath, p_blnCreate) = False Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    '================================================================================
    ' 機能: キー項目の追加
    ' 引数: p_strKeyName [I]キー名称
    ' 　　　p_strValue   [I]設定値
    ' 戻値: なし
    '================================================================================
    Private Sub KeyAdd(ByVal p_strKeyName As String, ByVal p_strValue As String)
        ' This check keeps Add from raising an error for a key that already exists.
        If m_mapfile.AppSettings.Settings(p_strKeyName) Is Nothing Then
            Dim key As New KeyValueConfigurationElement(p_strKeyName, p_strValue)
            m_mapfile.AppSettings.Settings.Add(key)
            If IsAlwaysSave = True Then Call m_mapfile.Save()
        End If
    End Sub
#End Region

End Class
