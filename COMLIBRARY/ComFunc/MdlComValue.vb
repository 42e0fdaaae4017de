Imports Microsoft.Win32

Namespace ComFunc

    ''' <summary>
    ''' システムのパス・登録情報。The suite keeps them as values of one registry key,
    ''' HKEY_LOCAL_MACHINE\SOFTWARE\CISA経理R; every folder returned ends with a separator.
    ''' </summary>
    Public Module MdlComValue

#Region "定数定義"
        Private Const STR_REGISTRY_KEY As String = "SOFTWARE\CISA経理R"
        Private Const STR_CONFIG_FOLDER As String = "Config"
        Private Const STR_BIN_FOLDER As String = "Bin"
#End Region

        ''' <summary>
        ''' レジストリ値の取得（キーまたは値がない場合は空文字）
        ''' </summary>
        ''' <param name="p_strName">値の名前（SystemKbnなど）</param>
        Public Function GetRegistryInfo(ByVal p_strName As String) As String
            ' OpenSubKey opens the key read-only and returns Nothing when it does not exist; Using
            ' releases the key handle whether a value is found or not.
            Using objKey As RegistryKey = Registry.LocalMachine.OpenSubKey(STR_REGISTRY_KEY)
                If objKey Is Nothing Then
                    Return String.Empty
                End If
                ' GetValue returns the String.Empty default when the name is absent, and CStr
                ' turns a numeric registry value into its text, so callers always receive a
                ' String.
                Return CStr(objKey.GetValue(p_strName, String.Empty))
            End Using
        End Function

        ''' <summary>インストールパス（EXE, DLL）</summary>
        Public Function GetSystemPath() As String
            ' Every path getter goes through GetFolder, so its result ends with a separator even
            ' when the registry value does not.
            Return GetFolder("SystemPath")
        End Function

        ''' <summary>データパス（Udls, Db, Config, EFileを持つ）</summary>
        Public Function GetDataPath() As String
            Return GetFolder("DataPath")
        End Function

        ''' <summary>Excelパス</summary>
        Public Function GetExcelPath() As String
            Return GetFolder("ExcelPath")
        End Function

        ''' <summary>
        ''' 構成ファイルのフォルダ。ComVal.ConfigFilePathが設定されていればその値、なければデータパスのConfig。
        ''' </summary>
        Public Function GetConfigFilePath() As String
            ' The override is returned exactly as set, with no separator appended, unlike the
            ' registry branch below.
            If Not String.IsNullOrEmpty(ComVal.ConfigFilePath) Then
                Return ComVal.ConfigFilePath
            End If
            ' With a data path of D:\Data\ this gives D:\Data\Config\; if DataPath is missing,
            ' GetFolder yields a lone separator and the result is \Config\.
            Return IO.Path.Combine(GetDataPath(), STR_CONFIG_FOLDER) & IO.Path.DirectorySeparatorChar
        End Function

        ''' <summary>
        ''' プログラムと並ぶ構成ファイルのフォルダ（末尾に区切り文字なし）
        ''' </summary>
        Public Function GetBinConfigFilePath() As String
            ' No separator is appended here, so callers must combine file names with Path.Combine
            ' rather than by concatenation.
            Return IO.Path.Combine(GetSystemPath(), STR_BIN_FOLDER)
        End Function

        Private Function GetFolder(ByVal p_strName As String) As String
            Dim strPath As String = GetRegistryInfo(p_strName)
            ' A missing value arrives as an empty string and leaves GetFolder as the separator
            ' alone, not as an empty string.
            If strPath.EndsWith(IO.Path.DirectorySeparatorChar) Then
                Return strPath
            End If
            Return strPath & IO.Path.DirectorySeparatorChar
        End Function

    End Module

End Namespace
