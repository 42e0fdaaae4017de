' Backs up and restores a set of SQL Server databases through one disk backup device, and keeps an
' INI-style text file beside it that describes the backup. The mode given to the constructor sets
' which databases are included, which server connection is used and how the default file name is
' built. The constructor also loads the selected company and year code, which become part of
' database names. ExecBackUp writes the text file header, registers the device SKR_BK_DEV at the
' text path minus its extension, backs up each selected database to it in a fixed order and
' records each set's position and size. GetBackupDbInfo reads that file back into m_dbInfo, and
' ExecRestore then restores each selected database from the position recorded there. The folder
' last used for each mode is saved in the BackupSetting configuration and offered again as the
' default.
Imports System.Text

Public Class CkrBackup
    ''' <summary>
    ''' Configuration store opened under "BackupSetting" in each constructor; it holds one saved
    ''' folder per backup mode, under keys built by SetBackupFilePath and GetBackupFilePath.
    ''' </summary>
    Dim m_config As ElrezoConfig

    ''' <summary>
    ''' Extension the text file must carry; CheckFilePath compares it ignoring case, and the device
    ''' file uses the same path without it.
    ''' </summary>
    Private Const STR_BACKUP_EXTENTION As String = ".txt"

    ''' <summary>
    ''' HResult that DropDevice treats as harmless, so a failed drop with this code still counts as
    ''' success.
    ''' </summary>
    Private Const INT_SQL_DROPERROR As Integer = -2146232060

    ''' <summary>
    ''' Fallback folder used by the TextFilePath getter when no folder has been saved for the
    ''' current mode; it is created on demand.
    ''' </summary>
    Private Const STR_DEFAULT_SAVE_PATH As String = "C:\CISA経理Rデータ\バックアップ"

    ''' <summary>
    ''' Connection used only by GetSelectCompany to read the selected company and year code.
    ''' </summary>
    Private m_conGenka As COMLIBRARY.OleDbDataConnection


    ''' <summary>
    ''' Server connection for backup and restore commands, replaced at the start of each ExecBackUp
    ''' and ExecRestore: the Knr connection string when IsKanriDB is set, otherwise the Mst one.
    ''' </summary>
    Private m_connection As COMLIBRARY.DataConnection

    ''' <summary>
    ''' Device file length measured after the previously recorded backup set, so WriteBkDbInfoMain
    ''' can report each set's size as the growth since then.
    ''' </summary>
    Private m_prevFileLngth As Long

    ''' <summary>
    ''' Number of backup sets written to the device in the current pass; reset to 0 after AddDevice
    ''' and raised by WriteBkDbInfoMain once per database actually backed up, so it matches the set
    ''' position RESTORE later asks for with WITH FILE.
    ''' </summary>
    Private m_fileNo As Integer

    ''' <summary>
    ''' Header and per-database entries read by GetBackupDbInfo; Restore takes its set positions
    ''' from here, so the file must be read before ExecRestore.
    ''' </summary>
    Private m_dbInfo As New clsDbInfo

    ''' <summary>テキストファイルのフルパス</summary>
    Private _FilePath As String

    ''' <summary>バックアップテキストファイル</summary>
    Private __TextFilePath As String

    ''' <summary>
    ''' Section names of the text file: the header goes under BACKUPINFO, the per-database position
    ''' and size entries under DBFILE. GetBackupDbInfo uses the same names as literals, so both must
    ''' change together.
    ''' </summary>
    Private Structure STC_INFO_APP
        Const AppBackupInfo As String = "BACKUPINFO"
        Const AppDBFile As String = "DBFILE"
    End Structure

    ''' <summary>
    ''' Header keys written by WriteBkDbInfoHeader and read back, as literal strings, by
    ''' GetBackupDbInfo.
    ''' </summary>
    Private Structure STC_INFO_KEYS
        Const KeyDate As String = "DATE"
        Const KeyTime As String = "TIME"
        Const KeyMajor As String = "MAJOR"
        Const KeyMinor As String = "MINOR"
        Const KeyBuild As String = "BUILD"
        Const KeyRevis As String = "REVISION"
    End Structure

    ''' <summary>バックアップのモード</summary>
    Private _IsBackupMode As ENM_BACKUP_MODE

    ''' <summary>バックアップモード　日常/管理</summary>
    Private _IsKanriDB As Boolean

    ''' <summary>共通DBをバックアップするときtrue</summary>
    Private _IsBackupCMN As Boolean

    ''' <summary>給与DBをバックアップするときtrue</summary>
    Private _IsBackupKY As Boolean

    ''' <summary>実行予算DBをバックアップするときtrue</summary>
    Private _IsBackupJK As Boolean

    ''' <summary>決算DBをバックアップするときtrue </summary>
    Private _IsBackupKR As Boolean

    ''' <summary>管理DBをバックアップするときTrue</summary>
    Private _IsBackupKEIRI2 As Boolean

    '<Select Company>
    '会社コード 
    Private _KaishaCd As String
    '会社名　
    Private _KaishaNm As String
    '年度コード　
    Private _NendoCd As String


    ''' <summary>
    ''' Fiscal-year text given to the second constructor; it appears in brackets in the Nencho and
    ''' Kimatsu default file names.
    ''' </summary>
    Private _KeiriNendo As String

#Region "外部用API参照定義"
    ''' <summary>
    ''' The kernel32 ANSI profile functions; the three-argument wrappers below share their names,
    ''' are told apart by argument count and always target TextFilePath.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Reads one key of the text file into a fresh StringBuilder that replaces whatever the caller
    ''' passed, so a reused buffer never keeps an earlier value. It returns True or throws
    ''' DbInfoFileErrorException; a zero character count, as for an empty value, counts as failure.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByRef lpReturnedString As StringBuilder) As Boolean
        Try
            'プロファイルのファイル名
            Dim lpFileName As String = Me.TextFilePath

            '取得データ用の変数の大きさ決定(宣言では大きすぎる設定が可)
            lpReturnedString = New StringBuilder
            Dim lpDefault = "DBERROR"
            '取得処理
            Dim irtn As Integer
            irtn = GetPrivateProfileString(lpAppName, lpKeyName, lpDefault, lpReturnedString, 1024, lpFileName)

            'False値データがなかったら戻り値が０に
            If irtn = 0 Then
                Throw New DbInfoFileErrorException("ファイルエラーが発生しました。")
            End If

            'キー値がなかったら文字列「DBERROR」で戻ってくる

            '取得できた場合はそのままもどる
            Return True
        Catch ex As Exception
            ' Every failure inside the Try, including the exception thrown just above, is rethrown
            ' as a new DbInfoFileErrorException, so callers only ever see that one type.
            Throw New DbInfoFileErrorException("ファイルエラーが発生しました。")
        End Try
    End Function


    ''' <summary>
    ''' Writes one key of the text file; the Win32 call creates the file when it does not yet exist,
    ''' which is how WriteBkDbInfoHeader brings the file into being. It returns True or throws
    ''' DbInfoFileErrorException.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String) As Boolean
        Try
            'プロファイルのファイル名
            Dim lpFileName As String = Me.TextFilePath

            '書込み処理
            Dim irtn As Integer
            irtn = WritePrivateProfileString(lpAppName, lpKeyName, lpString, lpFileName)

            If irtn = 0 Then
                Throw New DbInfoFileErrorException("ファイルエラーが発生しました。")
            End If

            Return True
        Catch ex As Exception
            Throw New DbInfoFileErrorException("ファイルエラーが発生しました。")
        End Try
    End Function
#End Region

    ''' <summary>バックアップテキストファイル</summary>
    Public Property FilePath As String
        Get
            If String.IsNullOrEmpty(_FilePath) Then
                ' Until TextFilePath is assigned through its setter, the device file is built from
                ' the default text file path as the setter builds it.
                _FilePath = IO.Path.Combine(IO.Path.GetDirectoryName(Me.TextFilePath), IO.Path.GetFileNameWithoutExtension(Me.TextFilePath))
            End If
            Return _FilePath
        End Get
        Set(ByVal value As String)
            ' Also set by the TextFilePath setter, which keeps the device path equal to the text
            ' path without its extension.
            _FilePath = value
        End Set
    End Property

    ''' <summary>テキストファイルのフルパス</summary>
    Private Property _TextFilePath As String
        Get
            Return __TextFilePath
        End Get
        Set(ByVal value As String)
            __TextFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Full path of the text file. It is built on first read and then cached, so the timestamp
    ''' taken from DefaultFileName stays fixed for the object's life unless a path is assigned.
    ''' </summary>
    Public Property TextFilePath As String
        Get
            If String.IsNullOrEmpty(_TextFilePath) Then
                ' Folder saved for the current mode by an earlier run, read from m_config.
                Dim savePath As String = GetBackupFilePath()

                If String.IsNullOrEmpty(savePath) Then
                    Try
                        If IO.Directory.Exists(STR_DEFAULT_SAVE_PATH) = False Then
                            IO.Directory.CreateDirectory(STR_DEFAULT_SAVE_PATH)
                        End If
                    Catch ex As UnauthorizedAccessException
                        ' When the default folder cannot be created, only the bare file name is
                        ' kept, which the file APIs resolve against the current directory.
                        _TextFilePath = DefaultFileName
                        Return _TextFilePath
                    End Try
                    _TextFilePath = IO.Path.Combine(STR_DEFAULT_SAVE_PATH, DefaultFileName)
                Else
                    _TextFilePath = System.IO.Path.Combine(savePath, DefaultFileName)
                End If

            End If
            Return _TextFilePath
        End Get
        Set(ByVal value As String)
            ' Example: "D:\Bk\Co.txt" sets FilePath to "D:\Bk\Co"; for a bare name the directory
            ' part is empty and FilePath becomes the name without extension.
            Dim fileName As String = IO.Path.GetFileNameWithoutExtension(value)
            Me.FilePath = System.IO.Path.Combine(IO.Path.GetDirectoryName(value), fileName)
            _TextFilePath = value
        End Set
    End Property

    ''' <summary>バックアップのモード</summary>
    Private Property IsBackupMode As ENM_BACKUP_MODE
        Get
            Return _IsBackupMode
        End Get
        Set(ByVal value As ENM_BACKUP_MODE)
            ' Each mode fixes the database flags and IsKanriDB, which ExecBackUp and ExecRestore
            ' read; callers can still change the flags afterwards through the public properties.
            _IsBackupMode = value
            Select Case value
                Case ENM_BACKUP_MODE.Dayly
                    Me.IsBackupCMN = True
                    Me.IsBackupKY = True
                    Me.IsBackupJK = True
                    Me.IsBackupKR = True
                    Me.IsBackupKEIRI2 = False
                    IsKanriDB = False

                Case ENM_BACKUP_MODE.Kanri
                    Me.IsBackupCMN = False
                    Me.IsBackupKY = False
                    Me.IsBackupJK = False
                    Me.IsBackupKR = False
                    Me.IsBackupKEIRI2 = True
                    IsKanriDB = True

                Case ENM_BACKUP_MODE.Keiri
                    Me.IsBackupCMN = True
                    Me.IsBackupKY = True
                    Me.IsBackupJK = True
                    Me.IsBackupKR = True
                    Me.IsBackupKEIRI2 = False
                    IsKanriDB = False

                ' Kimatsu leaves the Ky flag off; ExecBackUp writes Ky to a separate second file
                ' for this mode regardless of the flag.
                Case ENM_BACKUP_MODE.Kimatsu
                    Me.IsBackupCMN = True
                    Me.IsBackupKY = False
                    Me.IsBackupJK = True
                    Me.IsBackupKR = True
                    Me.IsBackupKEIRI2 = False
                    IsKanriDB = False

                Case ENM_BACKUP_MODE.Kyuyo
                    Me.IsBackupCMN = False
                    Me.IsBackupKY = True
                    Me.IsBackupJK = False
                    Me.IsBackupKR = False
                    Me.IsBackupKEIRI2 = False
                    IsKanriDB = False

                Case ENM_BACKUP_MODE.Nencho
                    Me.IsBackupCMN = True
                    Me.IsBackupKY = True
                    Me.IsBackupJK = False
                    Me.IsBackupKR = False
                    Me.IsBackupKEIRI2 = False
                    IsKanriDB = False

                ' KimatsuKy changes no flag, so they keep their earlier values; on a fresh object
                ' all are False, and ExecBackUp and ExecRestore stop at the no-selection message.
                Case ENM_BACKUP_MODE.KimatsuKy

            End Select

        End Set
    End Property

    ''' <summary>
    ''' Member names are part of stored data: config keys such as "BackupPath_Dayly" are built from
    ''' them, so renaming a member loses its saved folder.
    ''' </summary>
    Public Enum ENM_BACKUP_MODE
        Keiri = 0
        Dayly
        Kyuyo
        Kanri
        Kimatsu
        KimatsuKy
        Nencho
    End Enum

    ''' <summary>
    ''' Member names are used upper-cased for text-file keys such as "CMNDB" and "CMNDBSIZE", and
    ''' as-is in database names such as "Cmn_database_" plus the year code, so renaming one changes
    ''' both the file format and the database addressed.
    ''' </summary>
    Public Enum ENM_DB_KIND
        Cmn = 0
        Ky
        Jk
        Kr
        Keiri2
    End Enum

    ''' <summary>デフォルトのファイル名</summary>
    Public ReadOnly Property DefaultFileName As String
        Get
            Dim rtn As String = String.Empty
            Select Case IsBackupMode
                Case ENM_BACKUP_MODE.Keiri
                    ' With KaishaNm "Co" this gives "Co_退避(" plus a minute-level timestamp and
                    ' ").txt"; a KaishaNm left as Nothing formats as empty.
                    rtn = String.Format("{0}_退避({1:yyyy年M月d日H時m分}){2}", KaishaNm, Now, STR_BACKUP_EXTENTION)
                Case ENM_BACKUP_MODE.Dayly
                    rtn = String.Format("{0}_日次退避({1:yyyy年M月d日H時m分}){2}", KaishaNm, Now, STR_BACKUP_EXTENTION)
                Case ENM_BACKUP_MODE.Kanri
                    rtn = String.Format("{0}_管理DB退避({1:yyyy年M月d日H時m分}){2}", KaishaNm, Now, STR_BACKUP_EXTENTION)
                Case ENM_BACKUP_MODE.Kyuyo
                    rtn = String.Format("{0}_給与退避({1:yyyy年M月d日H時m分}){2}", KaishaNm, Now, STR_BACKUP_EXTENTION)
                Case ENM_BACKUP_MODE.Nencho
                    ' Nencho and Kimatsu names carry KeiriNendo in brackets and only the date, so
                    ' a second run on the same day produces the same name and meets the overwrite
                    ' prompt.
                    rtn = String.Format("{0}_年調更新退避[{1}]({2:yyyy年M月d日}){3}", KaishaNm, KeiriNendo, Now, STR_BACKUP_EXTENTION)
                Case ENM_BACKUP_MODE.Kimatsu
                    rtn = String.Format("{0}_期末更新退避[{1}]({2:yyyy年M月d日}){3}", KaishaNm, KeiriNendo, Now, STR_BACKUP_EXTENTION)
                ' Only KimatsuKy reaches here and gets an empty string, so TextFilePath ends up as
                ' the folder path itself.
                Case Else

            End Select
            Return rtn
        End Get
    End Property

    ''' <summary>管理DBのバックアップかtrueで返す</summary>
    Public Property IsKanriDB As Boolean
        Get
            Return _IsKanriDB
        End Get
        Set(ByVal value As Boolean)
            _IsKanriDB = value
        End Set
    End Property

    ''' <summary>共通DBをバックアップするときtrue</summary>
    Public Property IsBackupCMN As Boolean
        Get
            Return _IsBackupCMN
        End Get
        Set(ByVal value As Boolean)
            _IsBackupCMN = value
        End Set
    End Property

    ''' <summary>給与DBをバックアップするときtrue</summary>
    Public Property IsBackupKY As Boolean
        Get
            Return _IsBackupKY
        End Get
        Set(ByVal value As Boolean)
            _IsBackupKY = value
        End Set
    End Property

    ''' <summary>実行予算DBをバックアップするときtrue</summary>
    Public Property IsBackupJK As Boolean
        Get
            Return _IsBackupJK
        End Get
        Set(ByVal value As Boolean)
            _IsBackupJK = value
        End Set
    End Property

    ''' <summary>決算DBをバックアップするときtrue </summary>
    Public Property IsBackupKR As Boolean
        Get
            Return _IsBackupKR
        End Get
        Set(ByVal value As Boolean)
            _IsBackupKR = value
        End Set
    End Property

    ''' <summary>管理DBをバックアップするときtrue</summary>
    Property IsBackupKEIRI2 As Boolean
        Get
            Return _IsBackupKEIRI2
        End Get
        Set(ByVal value As Boolean)
            _IsBackupKEIRI2 = value
        End Set
    End Property

    ''' <summary>会社コード</summary>
    Private Property KaishaCd() As String
        Get
            Return _KaishaCd
        End Get
        Set(ByVal value As String)
            _KaishaCd = value
        End Set
    End Property

    ''' <summary>会社名</summary>
    Private Property KaishaNm() As String
        Get
            Return _KaishaNm
        End Get
        Set(ByVal value As String)
            _KaishaNm = value
        End Set
    End Property

    ''' <summary>年度コード</summary>
    Private Property NendoCd() As String
        Get
            Return _NendoCd
        End Get
        Set(ByVal value As String)
            _NendoCd = value
        End Set
    End Property

    Public Class ProfileErrorException
        Inherits System.Exception

        Sub New(ByVal ex As String)
        End Sub
    End Class
    Private Property KeiriNendo As String
        Get
            Return _KeiriNendo
        End Get
        Set(value As String)
            _KeiriNendo = value
        End Set
    End Property

#Region "Constractor"

    ''' <summary>
    ''' The mode is applied first so the flags are set, then the company and year code are loaded.
    ''' When no company is selected, a message is shown and KaishaNm stays unset, but the object is
    ''' still created.
    ''' </summary>
    Sub New(ByVal backupMode As ENM_BACKUP_MODE)
        IsKanriDB = False
        Me.IsBackupMode = backupMode
        Me.m_config = New ElrezoConfig("BackupSetting")
        Me.m_conGenka = New COMLIBRARY.OleDbDataConnection(ELREZOConnectionInfo.ConnectionStringGenkaMdb)

        If Me.GetSelectCompany() = False Then
        Else
            GetSlectCompanyName()
        End If

    End Sub
    ''' <summary>
    ''' Same as the first constructor plus KeiriNendo, which only the Nencho and Kimatsu file names
    ''' use; DefaultFileName is read lazily, so KeiriNendo is in place before any name is built.
    ''' </summary>
    Sub New(ByVal backupMode As ENM_BACKUP_MODE, p_KeiriNendo As String)
        IsKanriDB = False
        Me.IsBackupMode = backupMode
        Me.KeiriNendo = p_KeiriNendo
        Me.m_config = New ElrezoConfig("BackupSetting")
        Me.m_conGenka = New COMLIBRARY.OleDbDataConnection(ELREZOConnectionInfo.ConnectionStringGenkaMdb)

        If Me.GetSelectCompany() = False Then
        Else
            GetSlectCompanyName()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Reads the selection table from the Genka database; with several rows, the last row's company
    ''' and year codes win. It returns False, after an information message, when the table is empty.
    ''' </summary>
    Private Function GetSelectCompany() As Boolean
        Dim strSql As String

        strSql = "SELECT * FROM DbSel;"

        Dim dt As DataTable

        dt = Me.m_conGenka.GetDataTable(strSql)

        If dt.Rows.Count = 0 Then
            Dim msg As New StringBuilder
            msg.AppendLine("会社選択ファイルが登録されてません。")
            msg.AppendLine("")
            msg.AppendLine("")
            msg.AppendLine("処理を終了します。")


            DALLAVIK.ElrezoMessage.ShowInfomation(msg.ToString())
            Return False
        Else
            For Each row As DataRow In dt.Rows
                '会社コード for set to property
                Me.KaishaCd = DALLAVIK.ElrezoFunc.CnvCStr(row("会社コード"), "")
                ' NendoCd becomes the suffix of the Cmn, Jk and Kr database names used by Backup
                ' and Restore.
                Me.NendoCd = DALLAVIK.ElrezoFunc.CnvCStr(row("年度コード"), "")
            Next
            Return True
        End If
    End Function

    ''' <summary>会社名を取得してプロパティに設定する</summary>
    Private Function GetSlectCompanyName() As Boolean
        ' Looks up the name for KaishaCd in Dbf010 on the Knr server, with single quotes in the
        ' code doubled; the last matching row wins. Any error, like no match, gives False and
        ' leaves KaishaNm unchanged.
        Try
            Dim sql As String
            sql = String.Format("SELECT * FROM Dbf010 WHERE 会社コード = '{0}'", Replace(KaishaCd, "'", "''"))

            Using con As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKnr)
                Try
                    con.Open()

                    Using dr As Data.SqlClient.SqlDataReader = con.ExecuteReader(sql)
                        If dr.HasRows Then
                            While dr.Read()
                                Me.KaishaNm = ElrezoFunc.CnvCStr(dr("会社名"), "")
                            End While
                            Return True
                        Else
                            Return False
                        End If
                    End Using
                Finally
                    con.Close()
                End Try
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates TextFilePath without opening the file: GetFullPath rejects malformed paths, then
    ''' the extension must be .txt ignoring case and the folder must exist. Each failure shows its
    ''' own message and returns False. Reading TextFilePath here may itself build the default path
    ''' and create the default folder.
    ''' </summary>
    Public Function CheckFilePath() As Boolean
        Try
            '指定されたパスの絶対パスを取得
            System.IO.Path.GetFullPath(TextFilePath)

        Catch ex As ArgumentException
            Call ElrezoMessage.ShowInfomation("ファイルパスに使用できない文字が含まれています。")
            Return False
        Catch ex As Security.SecurityException
            Call ElrezoMessage.ShowInfomation("指定されたパスにアクセスできません。")
            Return False
        Catch ex As NotSupportedException
            Call ElrezoMessage.ShowInfomation("ファイルパスが正しくありません。")
            Return False
        Catch ex As IO.PathTooLongException
            Call ElrezoMessage.ShowInfomation("指定されたファイルパスが長すぎます。")
            Return False
        End Try

        If IO.Path.GetExtension(TextFilePath.ToUpper()).Equals(STR_BACKUP_EXTENTION.ToUpper()) = False Then
            Call ElrezoMessage.ShowInfomation("拡張子が異なります。")
            Return False
        ElseIf IO.Directory.Exists(System.IO.Path.GetDirectoryName(TextFilePath)) = False Then
            Call ElrezoMessage.ShowInfomation("指定された保存先が存在しません。")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads the header and DBFILE entries of an existing text file into m_dbInfo and returns it.
    ''' It returns Nothing after a message when the path is invalid, the file is missing or a key
    ''' cannot be read.
    ''' </summary>
    Public Function GetBackupDbInfo() As clsDbInfo
        Try
            Dim KeyName As String
            Dim Buffer As New StringBuilder

            If Me.CheckFilePath() = False Then
                Return Nothing
            End If

            '指定されたファイルが存在しない
            If System.IO.File.Exists(TextFilePath) = False Then
                Call ElrezoMessage.ShowInfomation("指定されたファイルが存在しません。")
                Return Nothing
            End If

            ' A new object replaces the previous one, so entries from an earlier file never mix
            ' with this one.
            m_dbInfo = New clsDbInfo

            Me.GetPrivateProfileString("BACKUPINFO", "DATE", Buffer)
            m_dbInfo.BkDate = Buffer.ToString
            Me.GetPrivateProfileString("BACKUPINFO", "TIME", Buffer)
            m_dbInfo.BkTime = Buffer.ToString

            Me.GetPrivateProfileString("BACKUPINFO", "MAJOR", Buffer)
            m_dbInfo.BkMajor = Buffer.ToString
            Me.GetPrivateProfileString("BACKUPINFO", "MINOR", Buffer)
            m_dbInfo.BkMinor = Buffer.ToString
            Me.GetPrivateProfileString("BACKUPINFO", "BUILD", Buffer)
            m_dbInfo.BkBuild = Buffer.ToString
            Me.GetPrivateProfileString("BACKUPINFO", "REVISION", Buffer)
            m_dbInfo.BkRevison = Buffer.ToString

            ' Reads the position and size of one database kind. Example: "KRDB=3" and
            ' "KRDBSIZE=5,000KByte" add the entry (Kr, 3, "5,000KByte"); a position of 0, as
            ' WriteBkDbInfoMain writes for a skipped database, leaves the kind out of the list.
            Dim ReadDbFileInfo = Sub(dbKind As ENM_DB_KIND)
                                     Dim bkDbFile As New clsDbFile
                                     bkDbFile.DbKind = dbKind
                                     KeyName = String.Format("{0}DB", System.Enum.GetName(GetType(ENM_DB_KIND), dbKind).ToUpper())
                                     Me.GetPrivateProfileString("DBFILE", KeyName, Buffer)
                                     bkDbFile.KeyFileNo = DALLAVIK.ElrezoFunc.CnvCInt(Buffer.ToString(), 0)

                                     KeyName = String.Format("{0}DBSIZE", System.Enum.GetName(GetType(ENM_DB_KIND), dbKind).ToUpper())
                                     Me.GetPrivateProfileString("DBFILE", KeyName, Buffer)
                                     bkDbFile.DbSize = Buffer.ToString()
                                     If bkDbFile.KeyFileNo <> 0 Then
                                         m_dbInfo.BkDbfile.Add(bkDbFile)
                                     End If
                                 End Sub

            ' Which keys are read follows IsKanriDB, so the object must be in the same mode family
            ' as the backup that wrote the file.
            If IsKanriDB Then
                ReadDbFileInfo.Invoke(ENM_DB_KIND.Keiri2)
            Else
                ReadDbFileInfo.Invoke(ENM_DB_KIND.Cmn)
                ReadDbFileInfo.Invoke(ENM_DB_KIND.Ky)
                ReadDbFileInfo.Invoke(ENM_DB_KIND.Jk)
                ReadDbFileInfo.Invoke(ENM_DB_KIND.Kr)
            End If

            Return m_dbInfo

        Catch ex As DbInfoFileErrorException
            Call ElrezoMessage.ShowErrorMessage(ex, "")
            Return Nothing
        End Try
    End Function

#Region "データのコピー"
    ''' <summary>
    ''' In-memory form of the text file's header and its per-database entries.
    ''' </summary>
    Public Class clsDbInfo
        Public Property BkDate As String
        Public Property BkTime As String
        Public Property BkMajor As String
        Public Property BkMinor As String
        Public Property BkBuild As String
        Public Property BkRevison As String

        Private _BkDbfile As List(Of clsDbFile)
        ''' <summary>
        ''' Created on first read, so callers can Add to it without a null check.
        ''' </summary>
        Public Property BkDbfile() As List(Of clsDbFile)
            Get
                If _BkDbfile Is Nothing Then
                    _BkDbfile = New List(Of clsDbFile)
                End If
                Return _BkDbfile
            End Get
            Set(value As List(Of clsDbFile))
                _BkDbfile = value
            End Set
        End Property

        Public ReadOnly Property BkDateTime As String
            Get
                Return String.Format("{0} {1}", BkDate, BkTime)
            End Get
        End Property

        ''' <summary>
        ''' Example: header values 01, 02, 003 and 000045, as WriteBkDbInfoHeader writes them, give
        ''' "01.02.003.000045".
        ''' </summary>
        Public ReadOnly Property BkVersion As String
            Get
                Return String.Format("{0}.{1}.{2}.{3}", BkMajor, BkMinor, BkBuild, BkRevison)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One DBFILE entry: KeyFileNo is the backup set's position in the device file, and DbSize is
    ''' the text written by WriteBkDbInfoMain.
    ''' </summary>
    Public Class clsDbFile
        Public Property DbKind As ENM_DB_KIND
        Public Property KeyFileNo As Integer
        Public Property DbSize As String
    End Class
#End Region


    ''' <summary>データベースのバックアップを実行します。</summary>
    Public Function ExecBackUp() As Boolean

        Dim rtn As Boolean


        ' Flags are read as they stand now, so values changed through the public properties after
        ' construction count too.
        Dim IsBackupAny As Boolean = Me.IsBackupCMN OrElse Me.IsBackupKY _
                OrElse Me.IsBackupJK OrElse Me.IsBackupJK OrElse Me.IsBackupKR _
                OrElse Me.IsBackupKEIRI2
        If IsBackupAny = False Then
            'バックアップ対象なし
            Call ElrezoMessage.ShowInfomation("処理対象のデータベースが選択されていません。")
            Return False
        End If

        If Me.CheckFilePath() = False Then
            Return False
        End If

        '場所とファイル名を確定する
        '指定されたファイルは存在する
        If System.IO.File.Exists(TextFilePath) Then
            ' On overwrite, both the text file and the device file are deleted. The device file
            ' has to go because BACKUP appends new sets to an existing file, which would shift the
            ' recorded positions.
            If ElrezoMessage.IsShowMessageYesNo("既存のファイルが存在します。上書きしますか？", False) = False Then
                Return False
            Else
                Try
                    System.IO.File.Delete(Me.TextFilePath)
                    System.IO.File.Delete(Me.FilePath)
                Catch ex As UnauthorizedAccessException
                    Call ElrezoMessage.ShowInfomation("指定されたファイルへのアクセスが拒否されました。")
                    Return False
                Catch ex As Exception
                    Call ElrezoMessage.ShowErrorMessage(ex, "")
                    Return False
                End Try
            End If
        Else
            If DALLAVIK.ElrezoMessage.IsShowMessageYesNo("データの退避を行います。よろしいですか？", False) = False Then
                Return False
            End If
        End If

        If Me.IsKanriDB Then
            m_connection = New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKnr)
        Else
            m_connection = New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringMst)
        End If

        ' Kimatsu makes two file pairs. The first holds Cmn, Jk and Kr as sets 1, 2 and 3, with Ky
        ' recorded as 0; the second, named after the first with 給与 appended, holds only Ky as set
        ' 1.
        If Me.IsBackupMode = ENM_BACKUP_MODE.Kimatsu Then
            ' The header write creates the text file; DropDevice then clears any leftover device
            ' of the same name, since AddDevice cannot register a name that already exists.
            rtn = Me.WriteBkDbInfoHeader()
            '既存のデバイスがあれば削除
            rtn = rtn AndAlso Me.DropDevice()

            rtn = rtn AndAlso Me.AddDevice()

            m_fileNo = 0
            '共通Backup
            rtn = rtn AndAlso Me.Backup(ENM_DB_KIND.Cmn)
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Cmn, True)
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Ky, False)

            'Then 処理年度の実行Backup
            rtn = rtn AndAlso Me.Backup(ENM_DB_KIND.Jk)
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Jk, True)

            'Then 処理年度の決算Backup
            rtn = rtn AndAlso Me.Backup(ENM_DB_KIND.Kr)
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Kr, True)

            ' Unregisters the device once all sets are written; the device file itself stays on
            ' disk as the backup.
            rtn = rtn AndAlso Me.DropDevice()

            ' On any failure, both files of this pass are deleted so no half-written pair remains.
            If Not rtn Then
                'バックアップファイル削除
                System.IO.File.Delete(Me.TextFilePath)
                System.IO.File.Delete(Me.FilePath)
            End If

            ' The folder is saved even when the pass failed.
            SetBackupFilePath()
            ' Example: "D:\Bk\Co_期末更新退避[N](d).txt" becomes "D:\Bk\Co_期末更新退避[N](d)給与.txt"; going
            ' through the setter also moves FilePath to the matching device name.
            Me.TextFilePath = System.IO.Path.Combine(IO.Path.GetDirectoryName(TextFilePath), String.Format("{0}給与{1}", System.IO.Path.GetFileNameWithoutExtension(TextFilePath), STR_BACKUP_EXTENTION))
            ' A second pair left by an earlier run of the same day is removed, as the first one is
            ' on overwrite, so that BACKUP does not append to it.
            System.IO.File.Delete(Me.TextFilePath)
            System.IO.File.Delete(Me.FilePath)
            ' The second pass runs only when the first succeeded, so the value returned for
            ' Kimatsu reflects both passes.
            rtn = rtn AndAlso Me.WriteBkDbInfoHeader()
            '既存のデバイスがあれば削除
            rtn = rtn AndAlso Me.DropDevice()

            rtn = rtn AndAlso Me.AddDevice()

            ' Counting restarts, so the Ky set in the second file is recorded as position 1.
            m_fileNo = 0

            '共通Backup
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Cmn, False)
            rtn = rtn AndAlso Me.Backup(ENM_DB_KIND.Ky)
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Ky, True)

            'Then 処理年度の実行Backup
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Jk, False)

            'Then 処理年度の決算Backup
            rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Kr, False)

            rtn = rtn AndAlso Me.DropDevice()

            If Not rtn Then
                'バックアップファイル削除
                System.IO.File.Delete(Me.TextFilePath)
                System.IO.File.Delete(Me.FilePath)
            End If

            SetBackupFilePath()
        Else
            rtn = Me.WriteBkDbInfoHeader()
            '既存のデバイスがあれば削除
            rtn = rtn AndAlso Me.DropDevice()

            rtn = rtn AndAlso Me.AddDevice()

            ' Set positions restart at 1 for the new device file.
            m_fileNo = 0

            Select Case IsBackupMode
                ' Kinds are processed in the fixed order Cmn, Ky, Jk, Kr. A kind that is off still
                ' gets a DBFILE entry of 0, and the counter moves only for kinds actually backed
                ' up. Example: Cmn off and the others on gives CMNDB=0, KYDB=1, JKDB=2, KRDB=3.
                Case ENM_BACKUP_MODE.Keiri, ENM_BACKUP_MODE.Dayly, ENM_BACKUP_MODE.Kyuyo, ENM_BACKUP_MODE.Nencho
                    '共通Backup
                    If rtn AndAlso IsBackupCMN Then rtn = Backup(ENM_DB_KIND.Cmn)
                    rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Cmn, IsBackupCMN)

                    'Then 処理年度の実行Backup
                    If rtn AndAlso IsBackupKY Then rtn = Backup(ENM_DB_KIND.Ky)
                    rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Ky, IsBackupKY)

                    'Then 処理年度の決算Backup
                    If rtn AndAlso IsBackupJK Then rtn = Backup(ENM_DB_KIND.Jk)
                    rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Jk, IsBackupJK)

                    'Then 処理年度の決算Backup
                    If rtn AndAlso IsBackupKR Then rtn = Backup(ENM_DB_KIND.Kr)
                    rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Kr, IsBackupKR)
                ' Kanri writes a single Keiri2 set, on the Knr connection chosen above.
                Case ENM_BACKUP_MODE.Kanri
                    If rtn AndAlso Me.IsBackupKEIRI2 Then rtn = Me.Backup(ENM_DB_KIND.Keiri2)
                    rtn = rtn AndAlso Me.WriteBkDbInfoMain(ENM_DB_KIND.Keiri2, Me.IsBackupKEIRI2)
            End Select

            rtn = rtn AndAlso Me.DropDevice()

            If Not rtn Then
                'バックアップファイル削除
                System.IO.File.Delete(Me.TextFilePath)
                System.IO.File.Delete(Me.FilePath)
            End If

            SetBackupFilePath()
        End If

        '正常終了
        Select Case IsBackupMode
            ' Only these modes confirm success to the user; in other modes the caller acts on the
            ' returned rtn.
            Case ENM_BACKUP_MODE.Keiri, ENM_BACKUP_MODE.Dayly, ENM_BACKUP_MODE.Kyuyo
                If rtn Then DALLAVIK.ElrezoMessage.ShowInfomation("バックアップファイルを作成しました。")
            Case Else

        End Select
        Return rtn

    End Function

    ''' <summary>データベースの復元を実行します。</summary>
    Public Function ExecRestore() As Boolean

        Dim rtn As Boolean

        Dim IsBackupAny As Boolean = Me.IsBackupCMN OrElse Me.IsBackupKY _
                OrElse Me.IsBackupJK OrElse Me.IsBackupJK OrElse Me.IsBackupKR _
                OrElse Me.IsBackupKEIRI2

        If IsBackupAny = False Then
            'バックアップ対象なし
            Call ElrezoMessage.ShowInfomation("処理対象のデータベースが選択されていません。")
            Return False
        End If


        If Me.CheckFilePath() = False Then
            Return False
        End If


        '場所とファイル名を確定する
        '指定されたファイルが存在しない
        If System.IO.File.Exists(TextFilePath) = False Then
            Call ElrezoMessage.ShowInfomation("指定されたファイルが存在しません。")
            Return False
        End If

        '書き込みを行う
        If DALLAVIK.ElrezoMessage.IsShowMessageYesNo("データの復元を行います。よろしいですか？", False) = False Then
            Return False
        End If


        If Me.IsKanriDB Then
            m_connection = New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKnr)
        Else
            m_connection = New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringMst)
        End If

        '既存のデバイスがあれば削除
        rtn = IsBackupAny AndAlso Me.DropDevice()

        ' The device is registered again at FilePath, after any leftover is dropped, so RESTORE
        ' can read the sets held in the existing device file.
        rtn = rtn AndAlso Me.AddDevice()

        m_fileNo = 0

        Select Case IsBackupMode
            ' Kinds are restored in the order they were backed up, each from the position found in
            ' m_dbInfo, so GetBackupDbInfo must have read this file beforehand. The first failure
            ' stops the rest.
            Case ENM_BACKUP_MODE.Keiri, ENM_BACKUP_MODE.Dayly, ENM_BACKUP_MODE.Kyuyo
                '共通restore
                If rtn AndAlso Me.IsBackupCMN Then rtn = Me.Restore(ENM_DB_KIND.Cmn)

                'Then 処理年度の実行Backup
                If rtn AndAlso Me.IsBackupKY Then rtn = Me.Restore(ENM_DB_KIND.Ky)

                'Then 処理年度の決算Backup
                If rtn AndAlso Me.IsBackupJK Then rtn = Me.Restore(ENM_DB_KIND.Jk)

                'Then 処理年度の決算Backup
                If rtn AndAlso Me.IsBackupKR Then rtn = Me.Restore(ENM_DB_KIND.Kr)

            ' Kanri restores only Keiri2; modes not listed restore nothing.
            Case ENM_BACKUP_MODE.Kanri
                If rtn AndAlso Me.IsBackupKEIRI2 Then rtn = Me.Restore(ENM_DB_KIND.Keiri2)

        End Select


        '正常終了
        If rtn Then Call ElrezoMessage.ShowInfomation("処理が完了しました。")

        Return rtn

    End Function

    ''' <summary>データベースのバックアップを実行します。</summary>
    Private Function Backup(ByVal database As ENM_DB_KIND) As Boolean
        ' Appends one full backup of the database to the device registered by AddDevice. Example:
        ' Kr with NendoCd "12" runs "BACKUP DATABASE Kr_database_12 TO SKR_BK_DEV"; Ky and Keiri2
        ' have no year suffix.
        Try

            Dim sql As String = String.Empty
            Dim dbNm As String = System.Enum.GetName(GetType(ENM_DB_KIND), database)

            Select Case database
                Case ENM_DB_KIND.Cmn, ENM_DB_KIND.Jk, ENM_DB_KIND.Kr
                    sql = String.Format("BACKUP DATABASE {0}_database_{1} TO SKR_BK_DEV", dbNm, NendoCd)
                Case ENM_DB_KIND.Ky
                    sql = String.Format("BACKUP DATABASE {0}_database TO SKR_BK_DEV", dbNm)
                Case ENM_DB_KIND.Keiri2
                    sql = String.Format("BACKUP DATABASE {0}_database TO SKR_BK_DEV", dbNm)
            End Select


            Me.m_connection.ExecuteNonQuery(sql)

        Catch ex As Exception
            Call DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

        Return True

    End Function


    ''' <summary>データベースの復元を実行します。</summary>
    Private Function Restore(ByVal database As ENM_DB_KIND) As Boolean

        ' Puts the database in single-user mode, restores it from the device set recorded for its
        ' kind, then returns it to multi-user mode. Any error is shown and gives False.
        Try
            '復元コマンドを一時的にストアします。
            Dim backCommand As New StringBuilder

            'データベースファイル番号を返すラムダ
            Dim getDbFileNo = Function(dbKind As ENM_DB_KIND) As Integer
                                  ' Returns the first entry's position for the kind, or 0 when
                                  ' m_dbInfo has no entry for it. Example: entries (Cmn,1) and
                                  ' (Jk,2) give 2 for Jk.
                                  For Each obj As clsDbFile In m_dbInfo.BkDbfile
                                      If obj.DbKind = dbKind Then
                                          Return obj.KeyFileNo
                                      End If
                                  Next

                              End Function

            Dim dbNm As String = String.Empty

            ' Names must match those Backup used for the same kind, including the NendoCd suffix
            ' for Cmn, Jk and Kr, or the wrong database would be addressed.
            Select Case database
                Case ENM_DB_KIND.Cmn, ENM_DB_KIND.Jk, ENM_DB_KIND.Kr
                    dbNm = String.Format("{0}_database_{1}", System.Enum.GetName(GetType(ENM_DB_KIND), database), NendoCd)

                Case ENM_DB_KIND.Ky
                    dbNm = String.Format("{0}_database", System.Enum.GetName(GetType(ENM_DB_KIND), database))
                Case ENM_DB_KIND.Keiri2
                    dbNm = String.Format("{0}_database", System.Enum.GetName(GetType(ENM_DB_KIND), database))
            End Select

            With backCommand
                .AppendLine(String.Format("ALTER DATABASE {0}", dbNm))
                ' ROLLBACK IMMEDIATE rolls back and disconnects other sessions so that RESTORE can
                ' get exclusive access. The three statements run in order; once the database is in
                ' single-user mode, MULTI_USER is set again even when RESTORE fails.
                .AppendLine("SET SINGLE_USER")
                .AppendLine("WITH ROLLBACK IMMEDIATE")
            End With

            Me.m_connection.ExecuteNonQuery(backCommand.ToString())

            With backCommand
                .Clear()
                .AppendLine(String.Format("RESTORE DATABASE {0}", dbNm))
                .AppendLine("FROM SKR_BK_DEV")
                ' Example: for Jk recorded at position 2 this line reads "WITH FILE = 2".
                .AppendLine(String.Format("WITH FILE = {0}", getDbFileNo(database)))
            End With

            Try
                Me.m_connection.ExecuteNonQuery(backCommand.ToString())
            Finally
                With backCommand 'ALTER DATABASE {0}MST SET MULTI_USER
                    .Clear()
                    .AppendLine(String.Format("ALTER DATABASE {0}", dbNm))
                    .AppendLine("SET MULTI_USER")
                End With

                Me.m_connection.ExecuteNonQuery(backCommand.ToString())
            End Try

        Catch ex As Exception
            Call DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

        Return True

    End Function

    ''' <summary>バックアップ デバイスの追加</summary>
    Private Function AddDevice() As Boolean
        ' Registers SKR_BK_DEV as a disk device whose physical file is FilePath, with single
        ' quotes in the path doubled; Backup and Restore refer only to this logical name.
        Try
            Dim sql As String
            sql = String.Format("EXEC SP_ADDUMPDEVICE 'DISK','SKR_BK_DEV','{0}'", Replace(Me.FilePath, "'", "''"))

            Me.m_connection.ExecuteNonQuery(sql)
        Catch ex As Exception
            Call DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>バックアップ デバイスの削除</summary>
    Private Function DropDevice() As Boolean
        ' Removes the SKR_BK_DEV registration; it is called before AddDevice to clear a leftover
        ' and after backing up to release the name.
        Try
            Dim sql As String
            sql = "EXEC SP_DROPDEVICE 'SKR_BK_DEV'"
            Me.m_connection.ExecuteNonQuery(sql)
        Catch ex As SqlClient.SqlException
            ' A SqlException with this HResult is ignored and the method still returns True; any
            ' other error is shown and gives False.
            If ex.HResult = INT_SQL_DROPERROR Then

            Else
                Call DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
                Return False

            End If
        Catch ex As Exception
            Call DALLAVIK.ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>バックアップファイルにバックアップしたSQLServerのバージョン情報を書き込む</summary>
    Private Function WriteBkDbInfoHeader() As Boolean
        ' Reads the highest version row from VERINFO on a separate Com connection, then writes the
        ' date, time and zero-padded version numbers to BACKUPINFO. If the table is empty, a
        ' message is shown and nothing is written, so the text file is not created.
        Dim cnt As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
        Dim sql As String
        ' Sorting on all four columns in descending order makes the first row the highest version.
        sql = "SELECT TOP 1 * FROM VERINFO ORDER BY メジャー DESC, マイナー DESC, ビルド DESC, リビジョン DESC "


        Dim major As Integer
        Dim minor As Integer
        Dim build As Integer
        Dim revison As Integer

        Try
            cnt.Open()
            Using dr As SqlClient.SqlDataReader = cnt.ExecuteReader(sql)
                If dr.HasRows Then
                    While dr.Read()
                        major = DALLAVIK.ElrezoFunc.CnvCInt(dr("メジャー"), 0)
                        minor = DALLAVIK.ElrezoFunc.CnvCInt(dr("マイナー"), 0)
                        build = DALLAVIK.ElrezoFunc.CnvCInt(dr("ビルド"), 0)
                        revison = DALLAVIK.ElrezoFunc.CnvCInt(dr("リビジョン"), 0)

                    End While
                Else
                    DALLAVIK.ElrezoMessage.ShowInfomation("バージョン情報ファイルが正しく登録されていません。")
                    Return False
                End If
            End Using
        Finally
            cnt.Close()
        End Try

        Dim tmp As String
        ' Date and time come from the local clock when the header is written, not from the server.
        tmp = String.Format("{0:yyyy/MM/dd}", Now)
        If Me.WritePrivateProfileString(STC_INFO_APP.AppBackupInfo, STC_INFO_KEYS.KeyDate, tmp) = False Then
            Return False
        End If
        tmp = String.Format("{0:HH:mm}", Now)
        If Me.WritePrivateProfileString(STC_INFO_APP.AppBackupInfo, STC_INFO_KEYS.KeyTime, tmp) = False Then
            Return False
        End If

        tmp = String.Format("{0:D2}", major)
        If Me.WritePrivateProfileString(STC_INFO_APP.AppBackupInfo, STC_INFO_KEYS.KeyMajor, tmp) = False Then
            Return False
        End If
        tmp = String.Format("{0:D2}", minor)
        If Me.WritePrivateProfileString(STC_INFO_APP.AppBackupInfo, STC_INFO_KEYS.KeyMinor, tmp) = False Then
            Return False
        End If
        tmp = String.Format("{0:D3}", build)
        If Me.WritePrivateProfileString(STC_INFO_APP.AppBackupInfo, STC_INFO_KEYS.KeyBuild, tmp) = False Then
            Return False
        End If
        tmp = String.Format("{0:D6}", revison)
        If Me.WritePrivateProfileString(STC_INFO_APP.AppBackupInfo, STC_INFO_KEYS.KeyRevis, tmp) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>バックアップファイルにバックアップしたSQLServerのバージョン情報を書き込む</summary>
    Private Function WriteBkDbInfoMain(ByVal databaes As ENM_DB_KIND, ByVal RunBackup As Boolean) As Boolean

        ' The counter moves only for databases actually backed up, which keeps it equal to the set
        ' position in the device file.
        If RunBackup Then m_fileNo += 1

        Dim key As String
        key = String.Format("{0}DB", System.Enum.GetName(GetType(ENM_DB_KIND), databaes).ToUpper())

        Dim tmp As String

        If RunBackup Then
            tmp = m_fileNo.ToString()
        Else
            tmp = "0"
        End If
        ' A skipped database is still recorded, with position 0 and size 0KByte.
        If Me.WritePrivateProfileString(STC_INFO_APP.AppDBFile, key, tmp) = False Then
            Throw New DbInfoFileErrorException("ファイルエラーが発生しました。")
        End If

        key = String.Format("{0}DBSIZE", System.Enum.GetName(GetType(ENM_DB_KIND), databaes).ToUpper())

        If RunBackup Then
            ' Size is the growth of the device file since the previously recorded set; the first
            ' set takes the whole length. Example: 10,240,000 bytes after set 1 and 15,360,000
            ' after set 2 give 10,000KByte and 5,000KByte.
            Dim fileInfo As New System.IO.FileInfo(Me.FilePath)
            Dim FileLngth As Long
            If m_fileNo = 1 Then
                FileLngth = fileInfo.Length
            Else
                FileLngth = fileInfo.Length - m_prevFileLngth
            End If
            m_prevFileLngth = fileInfo.Length

            ' Rounded up to whole kilobytes, so 1,500 bytes gives 2KByte.
            Dim dblMb As Double = System.Math.Ceiling(FileLngth / 1024.0)

            tmp = String.Format("{0:#,##0}KByte", dblMb)
        Else
            tmp = "0KByte"
        End If
        If Me.WritePrivateProfileString(STC_INFO_APP.AppDBFile, key, tmp) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Saves the folder of FilePath under "BackupPath_" plus the mode name, for example
    ''' "BackupPath_Kimatsu", which the TextFilePath getter offers next time for the same mode.
    ''' </summary>
    Private Sub SetBackupFilePath()
        Dim KeyNm As String = String.Format("BackupPath_{0}", System.Enum.GetName(GetType(ENM_BACKUP_MODE), IsBackupMode))


        m_config.SetValue(KeyNm, IO.Path.GetDirectoryName(FilePath))
    End Sub

    ''' <summary>
    ''' Returns the folder saved for the current mode; the TextFilePath getter treats a null or
    ''' empty result as none saved and falls back to the default folder.
    ''' </summary>
    Private Function GetBackupFilePath() As String
        Dim KeyNm As String = String.Format("BackupPath_{0}", System.Enum.GetName(GetType(ENM_BACKUP_MODE), IsBackupMode))


        Return m_config.GetValue(KeyNm)
    End Function

    ''' <summary>
    ''' Same lookup as above, but for the given mode instead of the current one.
    ''' </summary>
    Private Function GetBackupFilePath(ByVal mode As ENM_BACKUP_MODE) As String
        Dim KeyNm As String = String.Format("BackupPath_{0}", System.Enum.GetName(GetType(ENM_BACKUP_MODE), mode))


        Return m_config.GetValue(KeyNm)
    End Function

End Class
