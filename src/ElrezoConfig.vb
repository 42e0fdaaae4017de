' Reads and writes appSettings entries in a .config file located at
' ElrezoEmsInfo.DataPath\Config\<id>.config, using the .NET configuration API. Every constructor
' ends in the (String, Boolean) one. That constructor builds the path and runs FileExistsCheck. If
' the check passes, it opens the file through SetConfiguration; if not, it shows a message box,
' and m_mapfile stays Nothing, so later reads return Nothing and writes return False through their
' Catch blocks. GetValue and SetValue accept either a plain key or an enum member, whose name,
' plus an optional suffix, becomes the key. Changes are written at once while IsAlwaysSave is
' True; otherwise the caller must call Save. The shared ElrezoConfigValue property works through a
' separate ElrezoConfigSetting object built on "ElrezoApp.config".
Imports System
Imports System.Configuration
Imports System.IO
Imports System.Windows
Imports COMLIBRARY
''' <summary>
''' ElrezoVirboyユニットの設定情報を扱います
''' </summary>
Public Class ElrezoConfig

    ''' <summary>
    ''' Full path of the file, fixed in the constructor, and also shown in the missing-file message.
    ''' </summary>
    Private m_strConfigPath As String

    Private m_cfgFile As Configuration = Nothing
    Private m_cfgMap As New ExeConfigurationFileMap()
    ''' <summary>
    ''' The opened configuration that every read, write and save goes through. It stays Nothing when
    ''' FileExistsCheck fails.
    ''' </summary>
    Private m_mapfile As Configuration = Nothing
    Const STR_SETTING As String = ".config"

    Public ReadOnly Property ConfigPath As String
        Get
            Return m_strConfigPath
        End Get
    End Property

    ''' <summary>
    ''' When True, SetValue, Remove and KeyAdd save the file after each change. Set it to False to
    ''' batch several changes, then call Save once.
    ''' </summary>
    Public Property IsAlwaysSave As Boolean = True

#Region "コンストラクタ"

    Public Sub New(SystemID As String)
        Me.New(SystemID, True)
    End Sub

    ''' <summary>
    ''' Uses the enum member's name as the file id; for example, ENM_FILENAME.User opens
    ''' DataPath\Config\User.config.
    ''' </summary>
    Public Sub New(p_enmMode As ENM_FILENAME, p_blnFileCreate As Boolean)
        Me.New(System.Enum.GetName(p_enmMode.GetType, p_enmMode), p_blnFileCreate)
    End Sub

    Public Sub New(SystemId As String, p_blnFileCreate As Boolean)

        ' Example: with DataPath "C:\Data\" and SystemId "ElrezoApp", the path is
        ' "C:\Data\Config\ElrezoApp.config". Path.Combine adds a separator only where one is
        ' missing.
        m_strConfigPath = Path.Combine(ElrezoEmsInfo.DataPath, "Config", $"{SystemId}.config")

        'Configpath ファイルを開くコード
        If FileExistsCheck(p_blnFileCreate) Then
            SetConfiguration()
        Else
            'ファイル存在しない
            ShowErrMessage()

        End If

    End Sub

#End Region

    ''' <summary>
    ''' XMLから取得
    ''' </summary>
    ''' <param name="p_strKey"></param>
    ''' <returns></returns>
    Public Function GetValue(p_strKey As String) As String
        Dim strValueEntry As String = Nothing

        Try
            ' Checking AllKeys first makes a missing key return Nothing instead of touching a null
            ' element.
            If (m_mapfile.AppSettings.Settings.AllKeys).Contains(p_strKey) Then
                strValueEntry = m_mapfile.AppSettings.Settings(p_strKey).Value
            End If
        Catch ex As Exception
            Return strValueEntry
        End Try

        Return strValueEntry

    End Function

    ''' <summary>
    ''' Only an enum argument produces a key; any other type returns Nothing. Example:
    ''' ENM_CONFIG_KEY_SKM.KYUYO_CALC reads the key "KYUYO_CALC".
    ''' </summary>
    Public Function GetValue(Of enmType)(p_enmKey As enmType) As String
        Try
            Dim strValueEntry As String = Nothing
            If TypeOf (p_enmKey) Is [Enum] Then
                strValueEntry = GetValue([Enum].GetName(p_enmKey.GetType(), p_enmKey))
            End If

            Return strValueEntry
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetValue(Of enmType)(p_enmKey As enmType, p_option As String) As String
        Try
            Dim strValueEntry As String = Nothing
            If TypeOf (p_enmKey) Is [Enum] Then
                ' The suffix is appended directly to the name, so KYUYO_CALC with "_1" reads the
                ' key "KYUYO_CALC_1".
                strValueEntry = GetValue([Enum].GetName(p_enmKey.GetType(), p_enmKey) & p_option)
            End If

            Return strValueEntry
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    Public Function GetValue(Of enmType)(p_enmKey As String) As enmType
        Try
            ' Converts the stored text to enmType. A missing key or a failed conversion returns
            ' Nothing, which is the type's default value for value types, for example 0 for
            ' Integer.
            Return CType(CType(GetValue(p_enmKey), Object), enmType)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' CONFIGに設定
    ''' </summary>
    ''' <param name="p_strKey"></param>
    ''' <param name="p_strValue"></param>
    ''' <returns></returns>
    Public Function SetValue(p_strKey As String, p_strValue As String) As Boolean
        Try
            ' Updates an existing key in place; otherwise it adds the key.
            If m_mapfile.AppSettings.Settings(p_strKey) IsNot Nothing Then
                m_mapfile.AppSettings.Settings(p_strKey).Value = p_strValue
            Else
                ' With IsAlwaysSave set, a new key is saved once inside KeyAdd and again by the
                ' save below.
                Me.KeyAdd(p_strKey, p_strValue)
            End If

            If Me.IsAlwaysSave Then
                ' 変更を保存します。
                m_mapfile.Save()
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


    Public Function SetValue(Of enmType)(p_enmKey As enmType, p_strValue As String) As Boolean
        Dim blnRtn As Boolean = False

        Try
            If TypeOf (p_enmKey) Is [Enum] Then
                ' A non-enum argument writes nothing and returns False.
                blnRtn = SetValue([Enum].GetName(p_enmKey.GetType(), p_enmKey), p_strValue)
            End If
        Catch ex As Exception

        End Try

        Return blnRtn

    End Function

    Public Function SetValue(Of enmType)(p_enmKey As enmType, p_option As String, p_strValue As String) As Boolean
        Dim blnRtn As Boolean = False

        Try
            If TypeOf (p_enmKey) Is [Enum] Then
                blnRtn = SetValue([Enum].GetName(p_enmKey.GetType(), p_enmKey) & p_option, p_strValue)
            End If
        Catch ex As Exception

        End Try

        Return blnRtn

    End Function


    ''' <summary>
    ''' Needed to persist changes made while IsAlwaysSave is False.
    ''' </summary>
    Public Function Save() As Boolean

        Try
            m_mapfile.Save()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function Remove(p_strKey As String) As Boolean
        Try
            ' Removing a key that does not exist still returns True.
            If m_mapfile.AppSettings.Settings(p_strKey) IsNot Nothing Then
                m_mapfile.AppSettings.Settings.Remove(p_strKey)
            End If

            If Me.IsAlwaysSave Then
                ' 変更を保存します。
                m_mapfile.Save()
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' コンフィグ不存在
    ''' </summary>
    Private Sub ShowErrMessage()
        ' Only informs the user; the constructor returns normally with m_mapfile left as Nothing.
        MessageBox.Show("構成ファイルが存在しません" & vbCrLf & "対象パス：" & m_strConfigPath)
        Return
    End Sub

    Private Sub SetConfiguration()
        m_cfgMap.ExeConfigFilename = m_strConfigPath

        'dllから構成ファイル取得.アプリ側の構成ファイルと同じファイル名ならconfigがマージされて使える
        '※attached Files
        m_mapfile = ConfigurationManager.OpenMappedExeConfiguration(m_cfgMap, ConfigurationUserLevel.None)

    End Sub

    ''' <summary>
    ''' ディレクトリ、ファイルの存在
    ''' </summary>
    ''' <param name="p_blnCreate">ディレクトリ、ファイル作成</param>
    ''' <returns></returns>
    Private Function FileExistsCheck(p_blnCreate As Boolean) As Boolean

        Try
            ' AndAlso runs the file check only after the directory check succeeds, and any
            ' exception counts as "not available".
            Return ComFunc.MdlFile.IsDirExistsCreate(m_strConfigPath, p_blnCreate, True) AndAlso
                   ComFunc.MdlFile.IsFileExistsCreate(m_strConfigPath, p_blnCreate)
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Key追加
    ''' </summary>
    ''' <param name="p_strKeyName"></param>
    ''' <param name="p_strValue"></param>
    Private Sub KeyAdd(p_strKeyName As String, p_strValue As String)

        ' Guards against adding a duplicate element when KeyAdd is called for an existing key.
        If m_mapfile.AppSettings.Settings(p_strKeyName) Is Nothing Then

            Dim newElement As New KeyValueConfigurationElement(p_strKeyName, p_strValue)
            m_mapfile.AppSettings.Settings.Add(newElement)

            If Me.IsAlwaysSave Then
                ' 変更を保存します。
                m_mapfile.Save()
            End If
        End If

    End Sub

    ''' <summary>
    ''' CONFIGから取得
    ''' </summary>
    ''' <param name="strKey">キー名</param>
    ''' <returns>取得データ</returns>
    ''' <remarks>ファイルを開けない時はNothing</remarks>
    Public Shared Property ElrezoConfigValue(strKey As String) As String
        Get
            ' A new ConfigSetting for ElrezoApp.config is built on every get and set, so nothing
            ' is cached between calls.
            Return ElrezoConfig.MyConfig()?.GetValue(strKey)
        End Get
        Set(value As String)
            ' When MyConfig returns Nothing, the null-conditional call drops the assignment
            ' without an error.
            ElrezoConfig.MyConfig()?.SetValue(strKey, value)
        End Set
    End Property

    ''' <summary>
    ''' A failing constructor is reported through ElrezoMessage.ShowErrorMessage, and Nothing is
    ''' returned; the ?. calls in ElrezoConfigValue depend on this.
    ''' </summary>
    Friend Shared Function MyConfig() As ElrezoConfigSetting

        Dim config As ElrezoConfigSetting = Nothing

        Try
            config = New ElrezoConfigSetting("ElrezoApp.config")
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return config

    End Function

#Region "列挙系"

#Region "ElrezoApp.Config"

    Enum ENM_CONFIG_KEY_SKM

        '給与要素計算
        KYUYO_CALC
    End Enum

#End Region

    Public Enum ENM_FILENAME
        ElrezoApp      'ソフト全体共通
        User        'ユーザー.打刻の設定などを保存している

    End Enum

    Public Enum ENM_KYUYO_CALC
        None = 0
        Yes = 1

    End Enum

#End Region

End Class
