' Attaches one electronic file, or a numbered set of them, to each ledger row and keeps the
' on-disk store in step with edits made in a grid. The constructor fixes the data kind and
' resolves the stored folder: the local data path when the configured host is this machine,
' otherwise a UNC share on that host. ShowEFilePasswordDialog then sets the signed-on ID and user
' level and prepares the folders. SetInitialEfileInfo loads each row's state, ShowEFileSaveDialog
' and SetDeleteMode stage changes in a per-kind temp folder and in row cells, and UpdateEFile
' applies them to the store on commit. Log lines are buffered by MakeLog until WriteLogfile
' appends them to disk.
Imports System.IO
Imports System.Text
Imports CKRVBRCONTROL
Imports COMLIBRARY
Imports DALLAVIK.CkrCmn.KrsEnm
Imports Infragistics.Windows.DataPresenter

''' <summary>
'''  ファイル名フォーマット
'''-----------------------------------------------------------------------------------------------------------------------------------------
'''　ヘッダー部：[登録ID]-[月数]-[伝票日付]-[データ区分]-[伝票No]
'''-----------------------------------------------------------------------------------------------------------------------------------------
'''  ファイル参照画面での検索文字列
'''-----------------------------------------------------------------------------------------------------------------------------------------
'''　共通部分：[月数]-[伝票日付]-[データ区分]-[伝票No]
'''-----------------------------------------------------------------------------------------------------------------------------------------
'''　ファイル名をそのまま使うと、DBとファイルが1対1にならずシステムの信頼性が損なわれてしまう
''' </summary>
Public Class ElrezoElectricFile

    ''' <summary>
    ''' Operation labels passed to MakeLog, which writes them into the log's 操作 column.
    ''' </summary>
    Private Structure STC_LOG_OPE
        Public Const Add As String = "追加"
        Public Const Delete As String = "削除"
        Public Const Modify As String = "変更"
    End Structure

    Private Enum ENM_LOG_STATE As Integer
        Add = 0
        Delete
    End Enum

    ''' <summary>
    ''' Per-row file state, stored as an integer in the 電子ファイルSTATE column (or its numbered
    ''' variant). Initial means a stored file was found at load and None means no file. Add, Modify,
    ''' ModifyAndDelete and Delete are pending edits that UpdateEFile turns into copies and
    ''' deletions.
    ''' </summary>
    Public Enum ENM_EFILE_STATE As Integer
        None = 0
        Initial
        Add
        Modify
        ModifyAndDelete
        Delete
    End Enum

    ''' <summary>
    ''' Admin skips every ID-versus-owner check; User is refused open, edit or delete when its ID is
    ''' greater than the row's owner ID.
    ''' </summary>
    Private Enum ENM_USER_LEVEL As Integer
        Admin = 0
        User
    End Enum

    ''' <summary>
    ''' Folder names. The stored folder sits under either the local data path or the share; the temp
    ''' folder is always under the local data path.
    ''' </summary>
    Private Const STR_FOLDER_EFILE As String = "EFile"
    Private Const STR_FOLDER_EFILE_TEMP As String = "EFile Temp"
    ''' <summary>
    ''' Texts shown in the row's 電子ファイルINFO cell for a stored file, a staged pick and a pending
    ''' delete.
    ''' </summary>
    Private Const STR_EFILEDSP_EFILEEXISTS As String = "電子ファイル有"
    Private Const STR_EFILEDSP_UPDATEREADY As String = "ファイル選択中…"
    Private Const STR_EFILEDSP_DELETEREADY As String = "削除待機中…"
    ''' <summary>
    ''' Open-dialog filter, so only these extensions can be picked; the picked extension is kept on
    ''' the staged and stored copies.
    ''' </summary>
    Private Const STR_FILE_FILTER As String = "電子ファイル|*.doc;*.docx;*.xls;*.xlsx;*.txt;*.pdf;*.csv;*.bmp;*.jpeg;*.jpg;*.tif"
    ''' <summary>
    ''' Format used for every 電子ファイルDATE value, whether from a staged copy or a stored file.
    ''' </summary>
    Private Const STR_CREATIONTIME_FORMAT As String = "yyyyMMdd"

    ''' <summary>
    ''' True when the configured host is this machine; it selects a local or UNC stored path and is
    ''' logged as server or client.
    ''' </summary>
    Private Property IsServer As Boolean
    ''' <summary>
    ''' Signed-on ID, set by ShowEFilePasswordDialog; 1 is the admin. Every stored file name built
    ''' for writing starts with this value, so whoever commits a change becomes the owner in the new
    ''' name.
    ''' </summary>
    Public Property ID As Integer
    Private Property IsUserLevel As ENM_USER_LEVEL
    ''' <summary>
    ''' Set only on a client, where ShowEFilePasswordDialog connects to it before any file access.
    ''' </summary>
    Private Property IsShareFolder As String
    ''' <summary>
    ''' Folder holding committed files; m_files lists it and every stored name is combined with it.
    ''' </summary>
    Private Property IsEFilePath As String
    ''' <summary>
    ''' Local staging folder for picks that are not yet committed; its last part is the data kind as
    ''' two digits.
    ''' </summary>
    Private Property IsEFileTempPath As String
    Private Property IsDatakbn As KRS_DATKBN
    Private Property IsPGID As String
    ''' <summary>
    ''' Log lines waiting for WriteLogfile, which writes and then clears them.
    ''' </summary>
    Private Property IsEFileLog As List(Of String)

    ''' <summary>
    ''' Each read of this property increments the counter, so reading it twice gives two different
    ''' numbers; read it once per temp name.
    ''' </summary>
    Private ReadOnly Property IsTempEFileSq As Integer
        Get
            _IsTempEFileSq += 1
            Return _IsTempEFileSq
        End Get
    End Property

    ''' <summary>
    ''' Backing counter, starting at 0 for each instance, so the first temp name uses 1.
    ''' </summary>
    Private _IsTempEFileSq As Integer
    ''' <summary>
    ''' Full paths in the stored folder, taken by RefreshEFileList. It stays Nothing while the
    ''' folder is missing and is not refreshed after a commit unless RefreshEFileList is called
    ''' again.
    ''' </summary>
    Private m_files() As String

    '~~~~~~~~~~~~~~~~~
    '%%%  public  %%%
    '~~~~~~~~~~~~~~~~~
    ''' <summary>
    ''' electric file class constructor
    ''' </summary>
    ''' <param name="datakbn">データ区分（KRS_DATKBN（列挙））</param>
    ''' <remarks></remarks>
    Public Sub New(datakbn As KRS_DATKBN)
        ' The data kind must be set before GetDensiFilepath, because the temp path ends with it;
        ' RefreshEFileList then needs the stored path that was just resolved.
        IsDatakbn = datakbn
        GetDensiFilepath()
        RefreshEFileList()
        IsEFileLog = New List(Of String)
    End Sub

    ''' <summary>
    ''' Constructor for programs identified by a PGID. The kind is always EFILE, so only the idx
    ''' overloads build names, and IsPGID becomes part of every name.
    ''' </summary>
    Public Sub New(p_PGID As String)
        IsPGID = p_PGID
        IsDatakbn = KRS_DATKBN.EFILE
        GetDensiFilepath()
        RefreshEFileList()
        IsEFileLog = New List(Of String)
    End Sub

    ''' <summary>
    ''' 電子ファイル接続先の判定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDensiFilepath()
        ' Chooses local or share storage by checking whether the configured host names this
        ' machine.
        IsServer = False
        Dim ipad As System.Net.IPAddress = Nothing
        ' An IP address is compared with this machine's first address as text; a name is compared
        ' with Environment.MachineName ignoring case.
        If System.Net.IPAddress.TryParse(ELREZOConnectionInfo.HostNameKei, ipad) Then
            'IP アドレス
            '自ローカルホスト情報を取得
            Dim hostAddress() = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())
            Dim selfIpAddress As String = String.Empty

            ' Only the first address returned is kept, so a machine with several addresses counts
            ' as the server only when the configured IP comes first.
            For Each hostAd In hostAddress
                selfIpAddress = hostAd.ToString
                Exit For
            Next

            ' An exact text compare, so the configured value must be written the same way the
            ' address prints.
            IsServer = (ELREZOConnectionInfo.HostNameKei = selfIpAddress)
        Else
            'Computer name/FQDN
            IsServer = (ELREZOConnectionInfo.HostNameKei.ToUpper = Environment.MachineName.ToUpper)
        End If

        ' On the server the files live under the local data path; there is no share to connect, so
        ' IsShareFolder stays unset.
        If IsServer Then
            IsEFilePath = Path.Combine(ElrezoEmsInfo.DataPath, STR_FOLDER_EFILE, ELREZOConnectionInfo.InstanceNameKei)
        Else
            'ネットワーク上にある異機種のパスの格納
            IsShareFolder = Path.Combine("\\", ELREZOConnectionInfo.HostNameKei, "CISA経理R")
            ' Path.Combine with a leading "\\" gives a UNC path: host "SRV" and instance "A" give
            ' \\SRV\<share folder>\EFile\A.
            IsEFilePath = Path.Combine("\\", ELREZOConnectionInfo.HostNameKei, "CISA経理R", STR_FOLDER_EFILE, ELREZOConnectionInfo.InstanceNameKei)
        End If

        ' Each data kind has its own temp folder, e.g. kind value 3 gives "EFile Temp\03", so
        ' programs of different kinds do not clear each other's staged files.
        IsEFileTempPath = Path.Combine(ElrezoEmsInfo.DataPath, STR_FOLDER_EFILE_TEMP, CInt(IsDatakbn).ToString("00"))
    End Sub

    ''' <summary>
    ''' 電子ファイルのディレクトリ作成
    ''' </summary>
    ''' <returns> 成否 </returns>
    ''' <remarks></remarks>
    Public Function CreateDensiFileDirectory() As Boolean
        ' The temp folder is deleted permanently, with no recycle bin, before it is recreated, so
        ' any staged pick left from an earlier session is lost.
        Try
            '一時フォルダは、毎回削除して作り直す。
            If Directory.Exists(IsEFileTempPath) Then
                My.Computer.FileSystem.DeleteDirectory(IsEFileTempPath,
                                                    FileIO.UIOption.OnlyErrorDialogs,
                                                    FileIO.RecycleOption.DeletePermanently,
                                                    FileIO.UICancelOption.DoNothing)
            End If
            ' A failure here, on the local temp folder, returns False and stops
            ' ShowEFilePasswordDialog from reporting success.
            Directory.CreateDirectory(IsEFileTempPath)
        Catch ex As Exception
            ElrezoMessage.ShowInfomation("何らかの理由で電子ファイルファイルの接続先が認識できませんでした。")
            Return False
        End Try

        ' The stored folder is created only when missing. On a share this is where a credential
        ' problem first shows.
        Try
            If Not Directory.Exists(IsEFilePath) Then
                Directory.CreateDirectory(IsEFilePath)
            End If
        Catch ioex As IOException
            ' An IOException shows this guidance and then falls through, so the method still
            ' returns True; any other exception returns False.
            Dim Msg As New StringBuilder
            Msg.AppendLine(ioex.Message)
            Msg.AppendLine("")
            Msg.AppendLine("ネットワーク上のサーバー機に電子ファイルを保存するためには、")
            Msg.AppendLine("サーバー機の「ユーザー」「パスワード」が必要です。")
            Msg.AppendLine("")
            Msg.AppendLine("「OK」ボタンを押して「ユーザー」「パスワード」を入力するか、")
            Msg.AppendLine("サーバー機のパスワード保護共有を「パスワードの保護共有を無効にする」に設定してください。")
            ElrezoMessage.ShowInfomation(Msg.ToString)
        Catch ex As Exception
            ' Unexpected errors on the stored folder end the sign-in with False.
            ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 電子ファイルリストの更新
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshEFileList()
        '電子ファイルリストの生成
        If Directory.Exists(IsEFilePath) Then
            ' When the folder is missing, m_files keeps its earlier value, which is Nothing on a
            ' new instance, and EFileExists then finds nothing.
            m_files = Directory.GetFiles(IsEFilePath)
        End If
    End Sub

    ''' <summary>
    ''' パスワードダイアログ生成
    ''' </summary>
    ''' <returns> 成否 </returns>
    ''' <remarks></remarks>
    Public Function ShowEFilePasswordDialog() As Boolean
        ' On a client the share is connected first with no user or password passed; failing that,
        ' the method returns False before any database access.
        If Not IsServer Then
            If Not NetConnect.NetAddConnect.ConnectShareWithCredentials(IsShareFolder, Nothing, Nothing) Then Return False
        End If
        ' Every row of the KF08 table is read only to see whether any password is set.
        Dim dtKF08 As DataTable = New DataConnection(ELREZOConnectionInfo.ConnectionStringKei).GetDataTable("SELECT * FROM KF08")
        ' This starts True and is ANDed per row, so an empty table also counts as "no passwords"
        ' and signs in as admin.
        Dim IsAllPassZero As Boolean = True

        For Each dr As DataRow In dtKF08.Rows
            IsAllPassZero = IsAllPassZero AndAlso String.IsNullOrEmpty(ElrezoFunc.CnvCStr(dr("権限パスワード"), ""))
        Next

        ' With no passwords at all, no dialog is shown and the session runs as ID 1, the admin.
        If IsAllPassZero Then
            Dim IsDirectoryReady = CreateDensiFileDirectory()
            ID = 1
            IsUserLevel = ENM_USER_LEVEL.Admin
            Return IsDirectoryReady
        End If

        '電子ファイルパスワードダイアログボックスを生成・表示
        Dim dlg As New ElrezoDialogEFilePasswordBox

        ' The folders are prepared before ID is taken from the dialog; the return value reflects
        ' only whether the folders are ready.
        If dlg.ShowDialog Then
            Dim IsDirectoryReady = CreateDensiFileDirectory()
            ID = dlg.ID

            ' Only ID 1 is admin; every other ID from the dialog is checked against owner IDs
            ' later.
            If ID = 1 Then
                IsUserLevel = ENM_USER_LEVEL.Admin
            Else
                IsUserLevel = ENM_USER_LEVEL.User
            End If

            Return IsDirectoryReady
        End If

        Return False
    End Function

    ''' <summary>
    ''' 電子ファイルを選択する
    ''' </summary>
    ''' <param name="dtr"> データレコード </param>
    ''' <returns> 成否 </returns>
    ''' <remarks></remarks>
    Public Function ShowEFileSaveDialog(ByRef dtr As DataRecord) As Boolean
        'オープンファイルダイアログオブジェクトを作成する
        Dim ofd As New Microsoft.Win32.OpenFileDialog()
        Dim TempFileName As String
        ' The state is read before any change, since the permission check depends on it.
        Dim fsm As Integer = ElrezoFunc.CnvCInt(dtr.Cells("電子ファイルSTATE").Value, ENM_EFILE_STATE.None)

        ' For a User, only rows still Initial are checked. A row already holding a pending pick,
        ' or with no file, can be re-picked by any ID.
        If IsUserLevel = ENM_USER_LEVEL.User Then
            Dim daid As Integer = ElrezoFunc.CnvCInt(dtr.Cells("電子ファイルID").Value, 0)
            ' A larger ID is refused: ID 3 on a file owned by 2 is refused, while ID 2 on a file
            ' owned by 3 is allowed.
            If ID > daid AndAlso fsm = ENM_EFILE_STATE.Initial Then
                'ID制限がある場合。
                Dim Msg As New StringBuilder
                Msg.AppendLine(String.Format("ID = [{0}]", ID))
                Msg.AppendLine("")
                Msg.AppendLine("現在のIDでは、この電子ファイルを編集する権限がありません。")
                ElrezoMessage.ShowInfomation(Msg.ToString)
                Return False
            End If
        End If

        'ダイアログボックスのフィルタを設定する
        ofd.Filter = STR_FILE_FILTER

        'フォルダを指定する
        'デフォルトである~\My Picturesは開く
        ofd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

        'ダイアログを表示する
        If ofd.ShowDialog() Then
            'OKボタンがクリックされたとき
            Try
                '--- temp file path 取得
                TempFileName = String.Format("{0:00000000}{1}", IsTempEFileSq, Path.GetExtension(ofd.FileName))
                ' The temp name is an eight-digit counter plus the picked extension; the second
                ' pick of "a.pdf" becomes "00000002.pdf". The counter is used up even if the size
                ' check then refuses the file.
                Dim FileOuterPathTemp As String = Path.Combine(IsEFileTempPath, TempFileName)

                '--- ファイルサイズチェック
                'ファイルサイズが500Mバイト以上だったらエラー
                Dim fs As New FileInfo(ofd.FileName)
                ' The size in MB is rounded to a whole number before the compare, so about 500.4
                ' MB passes and about 500.6 MB is refused.
                Dim filesize As Long = CLng(fs.Length / 1024 / 1024)
                If filesize > 500 Then
                    Dim msgFileOver As New StringBuilder
                    msgFileOver.AppendLine("ファイルサイズが「500MB」を超えるファイルは指定できません。")
                    msgFileOver.AppendLine("")
                    msgFileOver.AppendLine("他のファイルを指定するか、ファイルサイズを調整して再度指定してください。")
                    ElrezoMessage.ShowInfomation(msgFileOver.ToString)
                    Return False
                End If

                '--- 一時フォルダにEFileを登録
                File.Copy(ofd.FileName, FileOuterPathTemp)

                '--- datarecordの更新
                dtr.Cells("電子ファイルINFO").Value = STR_EFILEDSP_UPDATEREADY
                ' Both flags are set True and ID records the picker, so the signed-on ID becomes
                ' the row's owner until commit. The copy above does not overwrite; an existing
                ' temp name throws and falls to the catch.
                dtr.Cells("電子ファイルフラグ").Value = True
                dtr.Cells("電子ファイル削除フラグ").Value = True
                dtr.Cells("電子ファイルID").Value = ID
                dtr.Cells("電子ファイルTEMP").Value = TempFileName
                ' The date is the staged copy's creation time, so it is the time of picking and
                ' not of the original file.
                dtr.Cells("電子ファイルDATE").Value = File.GetCreationTime(FileOuterPathTemp).ToString(STR_CREATIONTIME_FORMAT)

                ' None becomes Add and Delete becomes ModifyAndDelete; Initial, Add, Modify and
                ' ModifyAndDelete all become Modify. A second pick on a row with a pending add is
                ' therefore committed through ModifyEFile.
                Select Case ElrezoFunc.CnvCInt(dtr.Cells("電子ファイルSTATE").Value, 0)
                    Case ENM_EFILE_STATE.None
                        dtr.Cells("電子ファイルSTATE").Value = ElrezoFunc.CnvCInt(ENM_EFILE_STATE.Add, 0)
                    Case ENM_EFILE_STATE.Delete
                        dtr.Cells("電子ファイルSTATE").Value = ElrezoFunc.CnvCInt(ENM_EFILE_STATE.ModifyAndDelete, 0)
                    Case Else
                        dtr.Cells("電子ファイルSTATE").Value = ElrezoFunc.CnvCInt(ENM_EFILE_STATE.Modify, 0)
                End Select

                ' True means a file is staged; a cancelled dialog, a refused size or a copy error
                ' returns False and leaves the row unchanged.
                Return True

            Catch ex As Exception
                ElrezoMessage.ShowErrorMessage(ex, "")
                ElrezoMessage.ShowInfomation("一時フォルダへの保存に失敗しました。")
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' 電子ファイルを選択する
    ''' </summary>
    ''' <param name="dtr"> データレコード </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <returns> 成否 </returns>
    ''' <remarks></remarks>
    Public Function ShowEFileSaveDialog(ByRef dtr As DataRecord, idx As Integer) As Boolean
        'オープンファイルダイアログオブジェクトを作成する
        Dim ofd As New Microsoft.Win32.OpenFileDialog()
        Dim TempFileName As String
        ' Same flow as the single-file overload, but each cell name has idx appended: idx 2 reads
        ' "電子ファイルSTATE2".
        Dim fsm As Integer = ElrezoFunc.CnvCInt(dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value, ENM_EFILE_STATE.None)

        If IsUserLevel = ENM_USER_LEVEL.User Then
            Dim daid As Integer = ElrezoFunc.CnvCInt(dtr.Cells(String.Format("電子ファイルID{0}", idx)).Value, 0)
            ' As in the single-file overload, only a User on an Initial slot with a larger ID is
            ' refused.
            If ID > daid AndAlso fsm = ENM_EFILE_STATE.Initial Then
                'ID制限がある場合。
                Dim Msg As New StringBuilder
                Msg.AppendLine(String.Format("ID = [{0}]", ID))
                Msg.AppendLine("")
                Msg.AppendLine("現在のIDでは、この電子ファイルを編集する権限がありません。")
                ElrezoMessage.ShowInfomation(Msg.ToString)
                Return False
            End If
        End If

        'ダイアログボックスのフィルタを設定する
        ofd.Filter = STR_FILE_FILTER

        'フォルダを指定する
        'デフォルトである~\My Picturesは開く
        ofd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

        'ダイアログを表示する
        If ofd.ShowDialog() Then
            'OKボタンがクリックされたとき
            Try
                '--- temp file path 取得
                TempFileName = String.Format("{0:00000000}{1}", IsTempEFileSq, Path.GetExtension(ofd.FileName))
                ' The counter is shared by all slots and rows of this instance, so temp names stay
                ' unique across idx values.
                Dim FileOuterPathTemp As String = Path.Combine(IsEFileTempPath, TempFileName)

                '--- ファイルサイズチェック
                'ファイルサイズが500Mバイト以上だったらエラー
                Dim fs As New FileInfo(ofd.FileName)
                ' The same whole-MB rounding and 500 MB limit apply per slot.
                Dim filesize As Long = CLng(fs.Length / 1024 / 1024)
                If filesize > 500 Then
                    Dim msgFileOver As New StringBuilder
                    msgFileOver.AppendLine("ファイルサイズが「500MB」を超えるファイルは指定できません。")
                    msgFileOver.AppendLine("")
                    msgFileOver.AppendLine("他のファイルを指定するか、ファイルサイズを調整して再度指定してください。")
                    ElrezoMessage.ShowInfomation(msgFileOver.ToString)
                    Return False
                End If

                '--- 一時フォルダにEFileを登録
                File.Copy(ofd.FileName, FileOuterPathTemp)

                '--- datarecordの更新
                dtr.Cells(String.Format("電子ファイルINFO{0}", idx)).Value = STR_EFILEDSP_UPDATEREADY
                ' Only the idx slot's cells change; other slots in the same record keep their
                ' state.
                dtr.Cells(String.Format("電子ファイルフラグ{0}", idx)).Value = True
                dtr.Cells(String.Format("電子ファイル削除フラグ{0}", idx)).Value = True
                dtr.Cells(String.Format("電子ファイルID{0}", idx)).Value = ID
                dtr.Cells(String.Format("電子ファイルTEMP{0}", idx)).Value = TempFileName
                dtr.Cells(String.Format("電子ファイルDATE{0}", idx)).Value = File.GetCreationTime(FileOuterPathTemp).ToString(STR_CREATIONTIME_FORMAT)

                ' The same transitions as the single-file overload, applied to the idx slot's
                ' state.
                Select Case ElrezoFunc.CnvCInt(dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value, 0)
                    Case ENM_EFILE_STATE.None
                        dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value = ElrezoFunc.CnvCInt(ENM_EFILE_STATE.Add, 0)
                    Case ENM_EFILE_STATE.Delete
                        dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value = ElrezoFunc.CnvCInt(ENM_EFILE_STATE.ModifyAndDelete, 0)
                    Case Else
                        dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value = ElrezoFunc.CnvCInt(ENM_EFILE_STATE.Modify, 0)
                End Select

                Return True

            Catch ex As Exception
                ElrezoMessage.ShowErrorMessage(ex, "")
                ElrezoMessage.ShowInfomation("一時フォルダへの保存に失敗しました。")
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' datarowにファイル情報を設定
    ''' </summary>
    ''' <param name="dr"> データ行 </param>
    ''' <remarks></remarks>
    Public Sub SetInitialEfileInfo(ByRef dr As DataRow)
        ' Loads a row from the current m_files snapshot, so RefreshEFileList must have run after
        ' any commit for the result to be current.
        Dim fn As String = String.Empty
        Dim dt As String = String.Empty

        ' The owner ID read from the found file name goes to the row's 電子ファイルID; the signed-on
        ' ID stays as it is.
        Dim ownerId As Integer
        ' A match marks the row Initial with the stored name and date; no match resets every file
        ' column and sets None, so a reload discards any pending edits.
        If Me.EFileExists(dr, ownerId, fn, dt) Then
            dr("電子ファイルINFO") = STR_EFILEDSP_EFILEEXISTS
            dr("電子ファイルDATE") = dt
            dr("電子ファイルフラグ") = True
            dr("電子ファイル削除フラグ") = True
            dr("電子ファイルID") = ownerId
            dr("電子ファイル名") = fn
            dr("電子ファイルSTATE") = ENM_EFILE_STATE.Initial
        Else
            ' String.Empty and 0 are written, not DBNull, so later CnvCStr and CnvCInt reads see
            ' empty text and owner 0.
            dr("電子ファイルINFO") = String.Empty
            dr("電子ファイルDATE") = String.Empty
            dr("電子ファイルフラグ") = False
            dr("電子ファイル削除フラグ") = False
            dr("電子ファイルID") = 0
            dr("電子ファイル名") = String.Empty
            dr("電子ファイルSTATE") = ENM_EFILE_STATE.None
        End If
    End Sub

    ''' <summary>
    ''' datarowにファイル情報を設定
    ''' </summary>
    ''' <param name="dr"> データ行 </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <remarks></remarks>
    Public Sub SetInitialEfileInfo(ByRef dr As DataRow, idx As Integer)
        ' The search pattern includes idx, so each slot finds its own file.
        Dim fn As String = String.Empty
        Dim dt As String = String.Empty

        Dim ownerId As Integer
        ' The same Initial or None outcome as the single-file overload, written to the idx slot's
        ' columns.
        If Me.EFileExists(dr, idx, ownerId, fn, dt) Then
            dr(String.Format("電子ファイルINFO{0}", idx)) = STR_EFILEDSP_EFILEEXISTS
            dr(String.Format("電子ファイルDATE{0}", idx)) = dt
            dr(String.Format("電子ファイルフラグ{0}", idx)) = True
            dr(String.Format("電子ファイル削除フラグ{0}", idx)) = True
            dr(String.Format("電子ファイルID{0}", idx)) = ownerId
            dr(String.Format("電子ファイル名{0}", idx)) = fn
            dr(String.Format("電子ファイルSTATE{0}", idx)) = ENM_EFILE_STATE.Initial
        Else
            dr(String.Format("電子ファイルINFO{0}", idx)) = String.Empty
            dr(String.Format("電子ファイルDATE{0}", idx)) = String.Empty
            dr(String.Format("電子ファイルフラグ{0}", idx)) = False
            dr(String.Format("電子ファイル削除フラグ{0}", idx)) = False
            dr(String.Format("電子ファイルID{0}", idx)) = 0
            dr(String.Format("電子ファイル名{0}", idx)) = String.Empty
            dr(String.Format("電子ファイルSTATE{0}", idx)) = ENM_EFILE_STATE.None
        End If
    End Sub


    ''' <summary>
    ''' Fills only presence and date columns, for list screens that show whether a file exists
    ''' without editing it.
    ''' </summary>
    Public Sub SetInitialEfileExists(ByRef dr As DataRow)
        Dim fn As String = String.Empty
        Dim dt As String = String.Empty
        Dim ownerId As Integer

        ' FURIKAE also resets every edit column to None; SHIHARAI and SHIIRE touch only presence
        ' and date; any other kind leaves the row unchanged.
        Select Case IsDatakbn
            Case KRS_DATKBN.FURIKAE
                If Me.EFileExists(dr, ownerId, fn, dt) Then
                    dr("電子ファイル有無") = "有"
                    dr("電子ファイルDATE") = dt
                Else
                    dr("電子ファイル有無") = String.Empty
                    dr("電子ファイルDATE") = String.Empty
                End If
                dr("電子ファイルINFO") = String.Empty
                dr("電子ファイルフラグ") = False
                dr("電子ファイル削除フラグ") = False
                dr("電子ファイルID") = 0
                dr("電子ファイル名") = String.Empty
                dr("電子ファイルSTATE") = ENM_EFILE_STATE.None
            ' These kinds write the same presence and date but leave the edit columns as they
            ' were.
            Case KRS_DATKBN.SHIHARAI, KRS_DATKBN.SHIIRE
                If Me.EFileExists(dr, ownerId, fn, dt) Then
                    dr("電子ファイル有無") = "有"
                    dr("電子ファイルDATE") = dt
                Else
                    dr("電子ファイル有無") = String.Empty
                    dr("電子ファイルDATE") = String.Empty
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes presence into the idx-suffixed columns, with the same per-kind split as the
    ''' single-file overload.
    ''' </summary>
    Public Sub SetInitialEfileExists(ByRef dr As DataRow, idx As Integer)
        Dim fn As String = String.Empty
        Dim dt As String = String.Empty
        Dim ownerId As Integer

        Select Case IsDatakbn
            Case KRS_DATKBN.FURIKAE
                If Me.EFileExists(dr, ownerId, fn, dt) Then
                    dr(String.Format("電子ファイル有無{0}", idx)) = "有"
                    dr(String.Format("電子ファイルDATE{0}", idx)) = dt
                Else
                    dr(String.Format("電子ファイル有無{0}", idx)) = String.Empty
                    dr(String.Format("電子ファイルDATE{0}", idx)) = String.Empty
                End If
                dr(String.Format("電子ファイルINFO{0}", idx)) = String.Empty
                dr(String.Format("電子ファイルフラグ{0}", idx)) = False
                dr(String.Format("電子ファイル削除フラグ{0}", idx)) = False
                dr(String.Format("電子ファイルID{0}", idx)) = 0
                dr(String.Format("電子ファイル名{0}", idx)) = String.Empty
                dr(String.Format("電子ファイルSTATE{0}", idx)) = ENM_EFILE_STATE.None
            Case KRS_DATKBN.SHIHARAI, KRS_DATKBN.SHIIRE
                If Me.EFileExists(dr, ownerId, fn, dt) Then
                    dr(String.Format("電子ファイル有無{0}", idx)) = "有"
                    dr(String.Format("電子ファイルDATE{0}", idx)) = dt
                Else
                    dr(String.Format("電子ファイル有無{0}", idx)) = String.Empty
                    dr(String.Format("電子ファイルDATE{0}", idx)) = String.Empty
                End If
        End Select
    End Sub


    ''' <summary>
    ''' "ファイル削除"モードに設定
    ''' </summary>
    ''' <param name="dtr"> データレコード </param>
    ''' <returns> 成否 </returns>
    ''' <remarks></remarks>
    Public Function SetDeleteMode(dtr As DataRecord) As Boolean
        ' Only marks the row; the stored file is removed later by UpdateEFile on commit.
        Try
            Dim Msg As New StringBuilder

            ' Unlike the save dialog, this check runs whatever the state is. A row with no file
            ' has owner 0, so any positive User ID is refused there.
            If IsUserLevel = ENM_USER_LEVEL.User Then
                Dim daid As Integer = ElrezoFunc.CnvCInt(dtr.Cells("電子ファイルID").Value, 0)
                If ID > daid Then
                    Msg.AppendLine(String.Format("ID = [{0}]", ID))
                    Msg.AppendLine("")
                    Msg.AppendLine("現在のIDでは、この電子ファイルを削除する権限がありません。")
                    ElrezoMessage.ShowInfomation(Msg.ToString)
                    Return False
                End If
            End If

            ' Only Initial, Modify, ModifyAndDelete and Add prompt; None and Delete fall through
            ' and return True with no change.
            Select Case ElrezoFunc.CnvCInt(dtr.Cells("電子ファイルSTATE").Value, 0)
                Case ENM_EFILE_STATE.Initial, ENM_EFILE_STATE.Modify, ENM_EFILE_STATE.ModifyAndDelete
                    Msg.AppendLine("登録済みのファイルを削除します。")
                    Msg.AppendLine("")
                    Msg.AppendLine("よろしいですか？")
                    Msg.AppendLine("")
                    Msg.AppendLine("※確定ボタンが押されるまで、ファイルの削除は実行されません。")
                    ' Declining the prompt also returns True, so True means only that no exception
                    ' was thrown, not that a delete was marked.
                    If ElrezoMessage.IsShowMessageYesNo(Msg.ToString, False) Then
                        dtr.Cells("電子ファイルINFO").Value = STR_EFILEDSP_DELETEREADY
                        ' 電子ファイル名 is kept as well, and DeleteEFile reads that column on commit.
                        ' The staged pick is not deleted; it stays until the temp folder is
                        ' recreated.
                        dtr.Cells("削除用電子ファイル名").Value = dtr.Cells("電子ファイル名").Value
                        dtr.Cells("電子ファイルTEMP").Value = String.Empty
                        dtr.Cells("電子ファイル削除フラグ").Value = False
                        dtr.Cells("電子ファイルフラグ").Value = False
                        dtr.Cells("電子ファイルSTATE").Value = ENM_EFILE_STATE.Delete
                    End If
                ' A pending add has nothing stored, so the row is cleared and set to Delete; on
                ' commit DeleteEFile finds an empty name and removes nothing.
                Case ENM_EFILE_STATE.Add
                    Msg.AppendLine("選択したファイルを削除します。")
                    Msg.AppendLine("")
                    Msg.AppendLine("よろしいですか？")
                    If ElrezoMessage.IsShowMessageYesNo(Msg.ToString, False) Then
                        dtr.Cells("電子ファイルINFO").Value = String.Empty
                        dtr.Cells("電子ファイルDATE").Value = String.Empty
                        dtr.Cells("電子ファイルTEMP").Value = String.Empty
                        dtr.Cells("電子ファイル削除フラグ").Value = False
                        dtr.Cells("電子ファイルフラグ").Value = False
                        dtr.Cells("電子ファイルSTATE").Value = ENM_EFILE_STATE.Delete
                    End If
            End Select

            ' Reached after any state, including a declined prompt.
            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' "ファイル削除"モードに設定
    ''' </summary>
    ''' <param name="dtr"> データレコード </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <returns> 成否 </returns>
    ''' <remarks></remarks>
    Public Function SetDeleteMode(dtr As DataRecord, idx As Integer) As Boolean
        ' The same permission check, states and prompts as the single-file overload, applied to
        ' the idx slot's cells.
        Try
            Dim Msg As New StringBuilder

            If IsUserLevel = ENM_USER_LEVEL.User Then
                Dim daid As Integer = ElrezoFunc.CnvCInt(dtr.Cells(String.Format("電子ファイルID{0}", idx)).Value, 0)
                If ID > daid Then
                    Msg.AppendLine(String.Format("ID = [{0}]", ID))
                    Msg.AppendLine("")
                    Msg.AppendLine("現在のIDでは、この電子ファイルを削除する権限がありません。")
                    ElrezoMessage.ShowInfomation(Msg.ToString)
                    Return False
                End If
            End If

            ' Dispatches on the idx slot's state; other slots are not touched.
            Select Case ElrezoFunc.CnvCInt(dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value, 0)
                Case ENM_EFILE_STATE.Initial, ENM_EFILE_STATE.Modify, ENM_EFILE_STATE.ModifyAndDelete
                    Msg.AppendLine("登録済みのファイルを削除します。")
                    Msg.AppendLine("")
                    Msg.AppendLine("よろしいですか？")
                    Msg.AppendLine("")
                    Msg.AppendLine("※確定ボタンが押されるまで、ファイルの削除は実行されません。")
                    If ElrezoMessage.IsShowMessageYesNo(Msg.ToString, False) Then
                        dtr.Cells(String.Format("電子ファイルINFO{0}", idx)).Value = STR_EFILEDSP_DELETEREADY
                        dtr.Cells(String.Format("削除用電子ファイル名{0}", idx)).Value = dtr.Cells(String.Format("電子ファイル名{0}", idx)).Value
                        dtr.Cells(String.Format("電子ファイルTEMP{0}", idx)).Value = String.Empty
                        dtr.Cells(String.Format("電子ファイル削除フラグ{0}", idx)).Value = False
                        dtr.Cells(String.Format("電子ファイルフラグ{0}", idx)).Value = False
                        dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value = ENM_EFILE_STATE.Delete
                    End If
                Case ENM_EFILE_STATE.Add
                    Msg.AppendLine("選択したファイルを削除します。")
                    Msg.AppendLine("")
                    Msg.AppendLine("よろしいですか？")
                    If ElrezoMessage.IsShowMessageYesNo(Msg.ToString, False) Then
                        dtr.Cells(String.Format("電子ファイルINFO{0}", idx)).Value = String.Empty
                        dtr.Cells(String.Format("電子ファイルDATE{0}", idx)).Value = String.Empty
                        dtr.Cells(String.Format("電子ファイルTEMP{0}", idx)).Value = String.Empty
                        dtr.Cells(String.Format("電子ファイル削除フラグ{0}", idx)).Value = False
                        dtr.Cells(String.Format("電子ファイルフラグ{0}", idx)).Value = False
                        dtr.Cells(String.Format("電子ファイルSTATE{0}", idx)).Value = ENM_EFILE_STATE.Delete
                    End If
            End Select

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function


    ''' <summary>
    ''' 電子ファイルを起動する
    ''' </summary>
    ''' <param name="dtr"> データレコード </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowEFile(dtr As DataRecord) As Boolean
        ' A User with a larger ID than the owner may not open the file; the check uses the row's
        ' current 電子ファイルID, which a pick sets to the picker.
        If IsUserLevel = ENM_USER_LEVEL.User Then
            Dim daid As Integer = ElrezoFunc.CnvCInt(dtr.Cells("電子ファイルID").Value, 0)
            If ID > daid Then
                Dim Msg As New StringBuilder
                Msg.AppendLine(String.Format("ID = [{0}]", ID))
                Msg.AppendLine("")
                Msg.AppendLine("現在のIDでは、この電子ファイルを開く権限がありません。")
                ElrezoMessage.ShowInfomation(Msg.ToString)
                Return False
            End If
        End If

        Try
            Dim fileName As String

            ' A staged pick is shown first, so the user sees the file that will be committed
            ' rather than the stored one.
            If String.IsNullOrEmpty(ElrezoFunc.CnvCStr(dtr.Cells("電子ファイルTEMP").Value, "")) Then
                fileName = Path.Combine(Me.IsEFilePath, ElrezoFunc.CnvCStr(dtr.Cells("電子ファイル名").Value, ""))
            Else
                fileName = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dtr.Cells("電子ファイルTEMP").Value, ""))
            End If

            ' With an empty name the path is the folder itself, which File.Exists reports as
            ' missing, so the message is shown.
            If File.Exists(fileName) Then
                ' Opens the file with the program associated with its extension.
                Diagnostics.Process.Start(fileName)
            Else
                ElrezoMessage.ShowInfomation("何らかの理由で電子ファイルが参照できませんでした。")
                Return False
            End If

            ' True only after the open call returned without throwing.
            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' 電子ファイルを起動する
    ''' </summary>
    ''' <param name="dtr"> データレコード </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowEFile(dtr As DataRecord, idx As Integer) As Boolean
        ' The same owner check as the single-file overload, on the idx slot's ID.
        If IsUserLevel = ENM_USER_LEVEL.User Then
            Dim daid As Integer = ElrezoFunc.CnvCInt(dtr.Cells(String.Format("電子ファイルID{0}", idx)).Value, 0)
            If ID > daid Then
                Dim Msg As New StringBuilder
                Msg.AppendLine(String.Format("ID = [{0}]", ID))
                Msg.AppendLine("")
                Msg.AppendLine("現在のIDでは、この電子ファイルを開く権限がありません。")
                ElrezoMessage.ShowInfomation(Msg.ToString)
                Return False
            End If
        End If

        Try
            Dim fileName As String

            ' The same staged-first choice of path as the single-file overload, using the idx
            ' slot's cells.
            If String.IsNullOrEmpty(ElrezoFunc.CnvCStr(dtr.Cells(String.Format("電子ファイルTEMP{0}", idx)).Value, "")) Then
                fileName = Path.Combine(Me.IsEFilePath, ElrezoFunc.CnvCStr(dtr.Cells(String.Format("電子ファイル名{0}", idx)).Value, ""))
            Else
                fileName = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dtr.Cells(String.Format("電子ファイルTEMP{0}", idx)).Value, ""))
            End If

            If File.Exists(fileName) Then
                Diagnostics.Process.Start(fileName)
            Else
                ElrezoMessage.ShowInfomation("何らかの理由で電子ファイルが参照できませんでした。")
                Return False
            End If

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Writes the enum as an integer, the form that the CnvCInt reads elsewhere in this class
    ''' compare against.
    ''' </summary>
    Public Sub SetDataRowEFileState(ByRef dr As DataRow, state As ENM_EFILE_STATE)
        dr("電子ファイルSTATE") = ElrezoFunc.CnvCInt(state, 0)
    End Sub

    ''' <summary>
    ''' The same as the single-file overload, for the idx-suffixed state column.
    ''' </summary>
    Public Sub SetDataRowEFileState(ByRef dr As DataRow, state As ENM_EFILE_STATE, idx As Integer)
        dr(String.Format("電子ファイルSTATE{0}", idx)) = ElrezoFunc.CnvCInt(state, 0)
    End Sub

    ''' <summary>
    ''' 電子ファイル削除メッセージの表示
    ''' </summary>
    ''' <param name="IsEFileUpd">行選択による電子ファイルメニューからの起動かどうか</param>
    ''' <param name="dr">データ行</param>
    ''' <returns>成否(bool)</returns>
    ''' <remarks></remarks>
    Public Function ShowMeisaiDeleteEfileMessage(IsEFileUpd As Boolean, dr As DataRow) As Boolean
        ' Decides whether a detail row may be deleted, given the file attached to it.
        Dim Msg As New StringBuilder

        ' From the row-level menu, any Initial row is blocked whatever the ID, and the user must
        ' remove the file first. Pending states are allowed.
        If IsEFileUpd Then
            If ElrezoFunc.CnvCInt(dr("電子ファイルSTATE"), 0) = ENM_EFILE_STATE.Initial Then
                Msg.AppendLine("この明細には電子ファイルが登録されています。")
                Msg.AppendLine("")
                Msg.AppendLine("明細に登録された電子ファイルを削除して、行削除をやり直してください。")
                ElrezoMessage.ShowInfomation(Msg.ToString)
                Return False
            End If
        Else
            ' Otherwise Initial, Modify and ModifyAndDelete are blocked only for a User whose ID
            ' is greater than the owner's; Add, None and Delete always pass.
            Select Case ElrezoFunc.CnvCInt(dr("電子ファイルSTATE"), 0)
                Case ENM_EFILE_STATE.Initial, ENM_EFILE_STATE.Modify, ENM_EFILE_STATE.ModifyAndDelete
                    If IsUserLevel = ENM_USER_LEVEL.User Then
                        Dim daid As Integer = ElrezoFunc.CnvCInt(dr("電子ファイルID"), 0)
                        ' ID 4 with owner 2 is blocked; ID 2 with owner 4 passes.
                        If ID > daid Then
                            Msg.AppendLine(String.Format("ID = [{0}]", ID))
                            Msg.AppendLine("")
                            Msg.AppendLine("現在のIDでは、この電子ファイルを削除する権限がないため明細を削除することができません。")
                            Msg.AppendLine("")
                            Msg.AppendLine("電子ファイルの作成者に依頼して、明細に登録された電子ファイルを削除した後に、行削除をやり直してください。")
                            ElrezoMessage.ShowInfomation(Msg.ToString)
                            Return False
                        End If
                    End If
            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' 電子ファイルの更新
    ''' </summary>
    ''' <param name="dr"> 更新先行 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateEFile(dr As DataRow) As Boolean
        ' Call once per row at commit, then RefreshEFileList so later searches see the changed
        ' folder.
        Dim result As Boolean
        Try
            Select Case ElrezoFunc.CnvCInt(dr("電子ファイルSTATE"), 0)
                ' Initial and None leave result at its default False, so False also comes back
                ' when there was nothing to do.
                Case ENM_EFILE_STATE.Initial, ENM_EFILE_STATE.None
                    'none
                Case ENM_EFILE_STATE.Add
                    'add
                    result = AddEFile(dr)
                Case ENM_EFILE_STATE.Modify
                    'modify
                    result = ModifyEFile(dr)
                Case ENM_EFILE_STATE.ModifyAndDelete
                    result = ModifyAndDeleteEfile(dr)
                Case ENM_EFILE_STATE.Delete
                    'delete
                    result = DeleteEFile(dr)
            End Select
            ' Each handler catches its own errors and returns False, so this catch only sees
            ' errors from reading the state.
            Return result
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' 電子ファイルの更新
    ''' </summary>
    ''' <param name="dr"> 更新先行 </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateEFile(dr As DataRow, idx As Integer) As Boolean
        ' The same dispatch as the single-file overload, on the idx slot's state, calling the idx
        ' handlers.
        Dim result As Boolean
        Try
            Select Case ElrezoFunc.CnvCInt(dr(String.Format("電子ファイルSTATE{0}", idx)), 0)
                Case ENM_EFILE_STATE.Initial, ENM_EFILE_STATE.None
                    'none
                Case ENM_EFILE_STATE.Add
                    'add
                    result = AddEFile(dr, idx)
                Case ENM_EFILE_STATE.Modify
                    'modify
                    result = ModifyEFile(dr, idx)
                Case ENM_EFILE_STATE.ModifyAndDelete
                    result = ModifyAndDeleteEfile(dr, idx)
                Case ENM_EFILE_STATE.Delete
                    'delete
                    result = DeleteEFile(dr, idx)
            End Select
            Return result
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' ファイルの追加
    ''' </summary>
    ''' <param name="dr"> 追加の親行 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddEFile(dr As DataRow) As Boolean
        ' Commits a pending add by copying the staged file into the stored folder.
        Try
            ' An empty TEMP gives the temp folder itself, which File.Exists reports as missing, so
            ' nothing is copied.
            Dim fromFilePath As String = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dr("電子ファイルTEMP"), ""))

            If File.Exists(fromFilePath) Then
                ' The stored name comes from the row's current keys with the signed-on ID first:
                ' ID 2, month code 0, 伝票日付 D, kind 3, 伝票No 15 and ".pdf" give
                ' "2-0-DDDDDDDD-03-00000015.pdf".
                Dim toFilePath As String = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(fromFilePath)))
                ' Overwrite is True, so an existing stored file of that exact name, same ID and
                ' keys, is replaced.
                File.Copy(fromFilePath, toFilePath, True)
                MakeLog(toFilePath, STC_LOG_OPE.Add, "ユーザー操作による新規追加", fromFilePath)
            End If
            ' A missing staged file still returns True, with no copy and no log line.
            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function


    ''' <summary>
    ''' ファイルの追加
    ''' </summary>
    ''' <param name="dr"> 追加の親行 </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddEFile(dr As DataRow, idx As Integer) As Boolean
        ' The same as the single-file overload, with the name built from the PGID keys and idx.
        Try
            Dim fromFilePath As String = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dr(String.Format("電子ファイルTEMP{0}", idx)), ""))

            If File.Exists(fromFilePath) Then
                Dim toFilePath As String = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(fromFilePath), idx))
                File.Copy(fromFilePath, toFilePath, True)
                MakeLog(toFilePath, STC_LOG_OPE.Add, "ユーザー操作による新規追加", fromFilePath)
            End If
            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' 変更ファイルの追加・ファイル名変更ファイルの削除
    ''' </summary>
    ''' <param name="dr"> 追加の親行 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ModifyEFile(dr As DataRow) As Boolean
        ' Handles two cases, told apart by whether a file is staged: a key change on a stored
        ' file, or a new pick replacing it.
        Try
            Dim fromFilePath As String
            Dim toFilePath As String

            ' No staged file means the row's keys changed after registration; the stored file is
            ' moved to the name the new keys produce.
            If String.IsNullOrEmpty(ElrezoFunc.CnvCStr(dr("電子ファイルTEMP"), "")) Then
                '登録後の明細日付変更による場合
                fromFilePath = Path.Combine(Me.IsEFilePath, ElrezoFunc.CnvCStr(dr("電子ファイル名"), ""))
                ' The extension is taken from the stored name and ID is the signed-on one, so a
                ' different signer alone also gives a new name.
                toFilePath = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(ElrezoFunc.CnvCStr(dr("電子ファイル名"), "")), False))

                ' Equal paths mean nothing changed, so no copy and no log.
                If fromFilePath <> toFilePath Then
                    If File.Exists(fromFilePath) Then
                        ' Copying before deleting means a failed copy throws before the old file
                        ' is removed, and the old file stays.
                        File.Copy(fromFilePath, toFilePath, True)
                        MakeLog(toFilePath, STC_LOG_OPE.Add, "明細日付変更によるファイル追加")
                        ' Deleted permanently, not sent to the recycle bin.
                        My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                        MakeLog(fromFilePath, STC_LOG_OPE.Delete, "明細日付変更によるファイル削除")
                    End If
                End If
            Else
                '--- 登録確定済みの情報をファイルの一時格納場所における変更で更新される場合
                fromFilePath = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dr("電子ファイルTEMP"), ""))
                ' The staged file overwrites any stored file of the new name. The extension comes
                ' from the temp name, which is the picked file's. A stored file under another name
                ' (extension, owner ID or keys) is then deleted, as in ModifyAndDeleteEfile.
                toFilePath = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(ElrezoFunc.CnvCStr(dr("電子ファイルTEMP"), "")), False))

                If File.Exists(fromFilePath) Then
                    File.Copy(fromFilePath, toFilePath, True)
                    MakeLog(toFilePath, STC_LOG_OPE.Add, "登録済みファイル変更によるファイル追加")
                    ' The old stored name is rebuilt so it can be removed after the new copy
                    ' succeeds.
                    fromFilePath = Path.Combine(Me.IsEFilePath, ElrezoFunc.CnvCStr(dr("電子ファイル名"), ""))
                    ' An empty old name gives the folder path, which File.Exists reports as
                    ' missing, so a pick on a row that only had a pending add deletes nothing.
                    If File.Exists(fromFilePath) AndAlso fromFilePath <> toFilePath Then
                        My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                        MakeLog(fromFilePath, STC_LOG_OPE.Delete, "登録済みファイル変更による削除")
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' 変更ファイルの追加・ファイル名変更ファイルの削除
    ''' </summary>
    ''' <param name="dr"> 追加の親行 </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ModifyEFile(dr As DataRow, idx As Integer) As Boolean
        ' The same two cases as the single-file overload, with names built from the PGID keys and
        ' idx.
        Try
            Dim fromFilePath As String
            Dim toFilePath As String

            ' No staged file in the slot means a key change on its stored file; otherwise the
            ' staged pick replaces the stored file.
            If String.IsNullOrEmpty(ElrezoFunc.CnvCStr(dr(String.Format("電子ファイルTEMP{0}", idx)), "")) Then
                '登録後の明細日付変更による場合
                fromFilePath = Path.Combine(Me.IsEFilePath, ElrezoFunc.CnvCStr(dr(String.Format("電子ファイル名{0}", idx)), ""))
                toFilePath = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(ElrezoFunc.CnvCStr(dr(String.Format("電子ファイル名{0}", idx)), "")), idx, False))

                If fromFilePath <> toFilePath Then
                    If File.Exists(fromFilePath) Then
                        File.Copy(fromFilePath, toFilePath, True)
                        MakeLog(toFilePath, STC_LOG_OPE.Add, "明細日付変更によるファイル追加")
                        My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                        MakeLog(fromFilePath, STC_LOG_OPE.Delete, "明細日付変更によるファイル削除")
                    End If
                End If
            Else
                '--- 登録確定済みの情報をファイルの一時格納場所における変更で更新される場合
                fromFilePath = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dr(String.Format("電子ファイルTEMP{0}", idx)), ""))
                toFilePath = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(ElrezoFunc.CnvCStr(dr(String.Format("電子ファイルTEMP{0}", idx)), "")), idx, False))

                If File.Exists(fromFilePath) Then
                    File.Copy(fromFilePath, toFilePath, True)
                    MakeLog(toFilePath, STC_LOG_OPE.Add, "登録済みファイル変更によるファイル追加")
                    fromFilePath = Path.Combine(Me.IsEFilePath, ElrezoFunc.CnvCStr(dr(String.Format("電子ファイル名{0}", idx)), ""))
                    If File.Exists(fromFilePath) AndAlso fromFilePath <> toFilePath Then
                        My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                        MakeLog(fromFilePath, STC_LOG_OPE.Delete, "登録済みファイル変更による削除")
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Commits a pick made after a delete was requested: the staged file is stored under the new
    ''' name, then the file marked for deletion is removed.
    ''' </summary>
    Private Function ModifyAndDeleteEfile(dr As DataRow) As Boolean
        Try
            Dim fromFilePath As String
            Dim toFilePath As String

            '一時ファイルパスの設定
            fromFilePath = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dr("電子ファイルTEMP"), ""))
            ' The extension comes from the staged name, so a different type, e.g. a pdf replacing
            ' an xlsx, gives a different name and the old file is deleted below.
            toFilePath = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(ElrezoFunc.CnvCStr(dr("電子ファイルTEMP"), "")), False))

            ' A missing staged file skips the copy and logging, but the old stored file is still
            ' deleted below.
            If File.Exists(fromFilePath) Then
                File.Copy(fromFilePath, toFilePath, True)
                MakeLog(toFilePath, STC_LOG_OPE.Add, "登録済みファイル変更によるファイル追加")
            End If

            'ファイルが設定されていれば、削除処理
            fromFilePath = ElrezoFunc.CnvCStr(dr("電子ファイル名"), "")
            ' The old stored name is deleted only after the new file is copied, and not when the
            ' new file took its name.
            If Not String.IsNullOrEmpty(fromFilePath) Then
                ' The name in 電子ファイル名 is the file loaded at sign-in, which SetDeleteMode leaves in
                ' place.
                fromFilePath = Path.Combine(Me.IsEFilePath, fromFilePath)

                If File.Exists(fromFilePath) AndAlso fromFilePath <> toFilePath Then
                    My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    MakeLog(fromFilePath, STC_LOG_OPE.Delete, "登録済みファイル変更による削除")
                End If
            End If

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' The same copy-then-delete order as the single-file overload, using the idx slot's columns.
    ''' </summary>
    Private Function ModifyAndDeleteEfile(dr As DataRow, idx As Integer) As Boolean
        Try
            Dim fromFilePath As String
            Dim toFilePath As String

            '一時ファイルパスの設定
            fromFilePath = Path.Combine(Me.IsEFileTempPath, ElrezoFunc.CnvCStr(dr(String.Format("電子ファイルTEMP{0}", idx)), ""))
            toFilePath = Path.Combine(Me.IsEFilePath, Me.MakeEFileName(dr, Path.GetExtension(ElrezoFunc.CnvCStr(dr(String.Format("電子ファイルTEMP{0}", idx)), "")), idx, False))

            If File.Exists(fromFilePath) Then
                File.Copy(fromFilePath, toFilePath, True)
                MakeLog(toFilePath, STC_LOG_OPE.Add, "登録済みファイル変更によるファイル追加")
            End If

            'ファイルが設定されていれば、削除処理
            fromFilePath = ElrezoFunc.CnvCStr(dr(String.Format("電子ファイル名{0}", idx)), "")
            If Not String.IsNullOrEmpty(fromFilePath) Then
                fromFilePath = Path.Combine(Me.IsEFilePath, fromFilePath)

                If File.Exists(fromFilePath) AndAlso fromFilePath <> toFilePath Then
                    My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    MakeLog(fromFilePath, STC_LOG_OPE.Delete, "登録済みファイル変更による削除")
                End If
            End If

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' ファイルの削除
    ''' </summary>
    ''' <param name="dr"> 追加の親行 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeleteEFile(dr As DataRow) As Boolean
        ' Removes the file named at load; SetDeleteMode keeps 電子ファイル名, so the name is still there
        ' on commit.
        Try
            ' A row whose pending add was cancelled has an empty name and returns True without
            ' touching the disk.
            Dim fromFilePath As String = ElrezoFunc.CnvCStr(dr("電子ファイル名"), "")

            If Not String.IsNullOrEmpty(fromFilePath) Then
                fromFilePath = Path.Combine(Me.IsEFilePath, fromFilePath)

                ' A file already gone is skipped with no log line, and True is still returned.
                If File.Exists(fromFilePath) Then
                    My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    MakeLog(fromFilePath, STC_LOG_OPE.Delete, "ユーザー操作による削除")
                End If
            End If

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' ファイルの削除
    ''' </summary>
    ''' <param name="dr"> 追加の親行 </param>
    ''' <param name="idx"> ファイル配置順 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeleteEFile(dr As DataRow, idx As Integer) As Boolean
        ' The same as the single-file overload, reading the idx slot's name.
        Try
            Dim fromFilePath As String = ElrezoFunc.CnvCStr(dr(String.Format("電子ファイル名{0}", idx)), "")

            If Not String.IsNullOrEmpty(fromFilePath) Then
                fromFilePath = Path.Combine(Me.IsEFilePath, fromFilePath)

                If File.Exists(fromFilePath) Then
                    My.Computer.FileSystem.DeleteFile(fromFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    MakeLog(fromFilePath, STC_LOG_OPE.Delete, "ユーザー操作による削除")
                End If
            End If

            Return True
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Builds either a search pattern, with keys only, or a full stored name, with the signed-on ID
    ''' first and the extension last.
    ''' </summary>
    Private Function MakeEFileName(
        dr As DataRow,
        extenshon As String,
        Optional SearchOrCreateFileNameMode As Boolean = False) _
        As String

        ' Two variables differing only in case: the first holds the raw 月数 value, the second the
        ' single digit written into the name.
        Dim Tsukisuu As Integer
        Dim tukisuu As Integer

        Dim OutputFileName As String = String.Empty

        ' 月数 is read only for these three kinds; for any other kind it stays 0.
        Select Case IsDatakbn
            Case KRS_DATKBN.SHIHARAI, KRS_DATKBN.SHIIRE, KRS_DATKBN.FURIKAE
                Tsukisuu = ElrezoFunc.CnvCInt(dr("月数"), 0)
        End Select
        ' Only the three ENM_KESSAN_MONTH values map to 1, 2 and 3; every other 月数 value becomes 0
        ' in the name.
        Select Case Tsukisuu
            Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan1
                tukisuu = 1
            Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan2
                tukisuu = 2
            Case ElrezoDefinition.ENM_KESSAN_MONTH.Kessan3
                tukisuu = 3
            Case Else
                tukisuu = 0
        End Select

        ' Search mode omits the ID and the extension, so EFileExists can match a file stored under
        ' any owner ID.
        If SearchOrCreateFileNameMode Then
            Select Case IsDatakbn
                Case KRS_DATKBN.SHIHARAI, KRS_DATKBN.SHIIRE
                    ' Each key is zero-padded: month code 1, 伝票No 15 and kind value 2 give
                    ' "1-<8-digit date>-02-00000015".
                    OutputFileName = String.Format("{0}-{1:00000000}-{2:00}-{3:00000000}",
                        tukisuu,
                        ElrezoFunc.CnvCInt(dr("伝票日付"), 0),
                        CInt(Me.IsDatakbn),
                        ElrezoFunc.CnvCInt(dr("伝票No"), 0))
                Case KRS_DATKBN.FURIKAE
                    OutputFileName = String.Format("{0}-{1:00000000}-{2:00}-{3:00000000}",
                        tukisuu,
                        ElrezoFunc.CnvCInt(dr("伝票日付"), 0),
                        CInt(Me.IsDatakbn),
                        ElrezoFunc.CnvCInt(dr("伝票No"), 0))
            End Select
        Else
            ' For any kind outside these three, the name is empty; EFileExists then returns False.
            Select Case IsDatakbn
                Case KRS_DATKBN.SHIHARAI, KRS_DATKBN.SHIIRE, KRS_DATKBN.FURIKAE
                    ' The same keys as the search pattern, with the signed-on ID in front and the
                    ' extension at the end, so the pattern is a substring of the name.
                    OutputFileName = String.Format("{0}-{1}-{2:00000000}-{3:00}-{4:00000000}{5}",
                        Me.ID,
                        tukisuu,
                        ElrezoFunc.CnvCInt(dr("伝票日付"), 0),
                        CInt(Me.IsDatakbn),
                        ElrezoFunc.CnvCInt(dr("伝票No"), 0),
                        extenshon)
            End Select
        End If

        ' An empty string means the data kind has no naming rule here.
        Return OutputFileName
    End Function

    ''' <summary>
    ''' Naming for EFILE kind only: the PGID, construction code, two-digit contract number, contract
    ''' date and slot index.
    ''' </summary>
    Private Function MakeEFileName(
        dr As DataRow,
        extenshon As String,
        idx As Integer,
        Optional SearchOrCreateFileNameMode As Boolean = False) _
        As String

        Dim OutputFileName As String = String.Empty

        ' Any other kind gives an empty result, so for EFILE instances only these idx overloads
        ' produce names.
        If SearchOrCreateFileNameMode Then
            Select Case IsDatakbn
                Case KRS_DATKBN.EFILE
                    ' Search pattern without owner ID or extension: PGID "P", code 12, contract 3,
                    ' date D, idx 1 give "P-00000012-03-DDDDDDDD-1".
                    OutputFileName = String.Format("{0}-{1:00000000}-{2:00}-{3:00000000}-{4}",
                        IsPGID,
                        ElrezoFunc.CnvCInt(dr("工事コード"), 0),
                        ElrezoFunc.CnvCInt(dr("契約No"), 0),
                        ElrezoFunc.CnvCInt(dr("契約日"), 0),
                        idx)
            End Select
        Else
            Select Case IsDatakbn
                Case KRS_DATKBN.EFILE
                    ' The stored name adds the signed-on ID in front and the extension at the end,
                    ' e.g. "2-P-00000012-03-DDDDDDDD-1.pdf".
                    OutputFileName = String.Format("{0}-{1}-{2:00000000}-{3:00}-{4:00000000}-{5}{6}",
                        Me.ID,
                        IsPGID,
                        ElrezoFunc.CnvCInt(dr("工事コード"), 0),
                        ElrezoFunc.CnvCInt(dr("契約No"), 0),
                        ElrezoFunc.CnvCInt(dr("契約日"), 0),
                        idx,
                        extenshon)
            End Select
        End If

        Return OutputFileName
    End Function
    ''' <summary>
    ''' 電子ファイルの確認
    ''' </summary>
    ''' <param name="dr"> 電子ファイル名を作成するDataRow </param>
    ''' <param name="ownerId"> 参照：オーナー権限を持つID </param>
    ''' <param name="FullfileName"> 参照：見つけた電子ファイル名 </param>
    ''' <param name="CreationTime"> 参照：電子ファイル登録日付 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EFileExists(dr As DataRow, ByRef ownerId As Integer, ByRef FullfileName As String, ByRef CreationTime As String) As Boolean
        ' Builds the key-only pattern, then searches m_files for a name containing it.
        Dim pattern As String = String.Empty
        pattern = MakeEFileName(dr, "", True)

        Return EFileExists(pattern, ownerId, FullfileName, CreationTime)
    End Function

    ''' <summary>
    ''' 電子ファイルの確認
    ''' </summary>
    ''' <param name="dr"> 電子ファイル名を作成するDataRow </param>
    ''' <param name="idx"> ファイル配置位置順 </param>
    ''' <param name="ownerId"> 参照：オーナー権限を持つID </param>
    ''' <param name="FullfileName"> 参照：見つけた電子ファイル名 </param>
    ''' <param name="CreationTime"> 参照：電子ファイル登録日付 </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EFileExists(dr As DataRow, idx As Integer, ByRef ownerId As Integer, ByRef FullfileName As String, ByRef CreationTime As String) As Boolean
        ' Uses the idx pattern, so each slot matches only names carrying its own index.
        Dim pattern As String = String.Empty
        pattern = Me.MakeEFileName(dr, "", idx, True)

        Return EFileExists(pattern, ownerId, FullfileName, CreationTime)
    End Function

    ''' <summary>
    ''' ファイルの存在ファイルの検索
    ''' </summary>
    ''' <param name="fileName">ファイル名に置き換えたDataRowキーの組み合わせ</param>
    ''' <param name="ownerId">参照：オーナー権限を持つID</param>
    ''' <param name="FullfileName">参照：見つけた電子ファイル名</param>
    ''' <param name="CreationTime">参照：電子ファイル登録日付</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EFileExists(fileName As String, ByRef ownerId As Integer, ByRef FullfileName As String, ByRef CreationTime As String) As Boolean
        ' The outputs are cleared first, so a miss never leaves values from an earlier call.
        FullfileName = String.Empty
        CreationTime = String.Empty

        ' No listing or an empty pattern, e.g. a kind with no naming rule, returns False without
        ' searching.
        If m_files IsNot Nothing AndAlso Not String.IsNullOrEmpty(fileName) Then
            Dim matchedFiles = From f As String In m_files
                               Where f Like String.Format("*{0}*", fileName)

            ' Every match overwrites the previous one, so with several matches the last in m_files
            ' order is used.
            For Each f As String In matchedFiles
                FullfileName = IO.Path.GetFileName(f)
            Next
        End If

        ' A miss leaves ownerId as the caller passed it.
        If String.IsNullOrEmpty(FullfileName) Then
            Return False
        Else
            ' The owner ID is parsed from the first character of the name alone: "3-0-..." gives
            ' 3.
            ownerId = ElrezoFunc.CnvCInt(FullfileName.Substring(0, 1), 0)
            ' The date is the stored file's creation time, formatted as in every 電子ファイルDATE cell.
            CreationTime = IO.File.GetCreationTime(IO.Path.Combine(Me.IsEFilePath, FullfileName)).ToString(STR_CREATIONTIME_FORMAT)
        End If

        Return True
    End Function

    ''' <summary>
    ''' ログファイルへの書き込み
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub WriteLogfile()
        '処理種別 サーバー機かクライアント機か
        '現在プログラム（プログラムID KPK1000より）
        '現在PCユーザー
        '現在時刻
        Dim enc As Encoding = Encoding.GetEncoding("Shift-JIS") 'ログファイルの書き込みエンコーディングはShift JISをセット

        ' The log sits in a Log folder inside the stored folder, so on a client it is written on
        ' the share.
        Dim LogPath As String = Path.Combine(Me.IsEFilePath, "Log")
        Dim LogFilePath As String = IO.Path.Combine(LogPath, "EFilelog.log")
        ' Checked before the writer is opened, because opening creates the file and the header
        ' must go only into a new file.
        Dim IsExists = File.Exists(LogFilePath)

        ' The folder must exist before the StreamWriter can create the file.
        If Not System.IO.Directory.Exists(LogPath) Then
            System.IO.Directory.CreateDirectory(LogPath)
        End If

        ' Opened in append mode, so earlier log lines are kept.
        Dim sw As IO.StreamWriter = New IO.StreamWriter(LogFilePath, True, enc)

        'ログファイルの項目を出力する
        If Not IsExists Then
            ' The header column order matches the fields MakeLog writes.
            sw.WriteLine("年月日,時刻,ID,S/C,PC名,プログラム,操作,詳細,ファイル名,元ファイル名")
        End If

        ' Writes every buffered line in the order the operations ran.
        For Each ls As String In IsEFileLog
            sw.WriteLine(ls)
        Next
        sw.Close()
        ' The buffer is cleared only after a successful write, so calling this twice writes each
        ' line once.
        IsEFileLog.Clear()
    End Sub

    '~~~~~~~~~~~~~~~~~~~~
    '%%%   private  %%%%%
    '~~~~~~~~~~~~~~~~~~~~
    ''' <summary>
    ''' ログ作成
    ''' </summary>
    ''' <param name="destEfileName">登録した電子ファイル名</param>
    ''' <param name="operation">行った処理の内容</param>
    ''' <param name="summary">行った処理の詳細</param>
    ''' <param name="sourceEFileName">処理を行った際の元になった電子ファイル名</param>
    ''' <remarks></remarks>
    Private Sub MakeLog(destEfileName As String, operation As String, summary As String, Optional sourceEFileName As String = "")
        '年月日 時分秒  日付と時刻
        Dim LogLine As String = String.Empty
        '       | ID | PC名| プログラムID | 処理制御 | 操作 | 詳細 | 対象ファイル | 一時使用情報 | 
        Dim ServerOrClient As String = If(IsServer, "server", "client")
        ' The program column depends on the data kind; the EFILE kind, and any other not listed,
        ' logs an empty program.
        Dim ProgramId As String
        Select Case IsDatakbn
            Case KRS_DATKBN.SHIIRE
                ProgramId = "KPK1000"
            Case KRS_DATKBN.SHIHARAI
                ProgramId = "KPK1200"
            Case KRS_DATKBN.FURIKAE
                ProgramId = "KPF1000"
            Case Else
                ProgramId = String.Empty
        End Select

        ' Date and time come from the same Now value, so both columns describe one instant. The
        ' fields are joined with commas and not quoted.
        LogLine = String.Format("{0:yyyy-MM-dd},{0:HH:mm:ss},{1},{2},{3},{4},{5},{6},{7},{8}",
                                Now,
                                Me.ID,
                                ServerOrClient,
                                Environment.MachineName,
                                ProgramId,
                                operation,
                                summary,
                                destEfileName,
                                sourceEFileName)

        ' Nothing is written to disk until WriteLogfile; lines made by a commit stay in memory
        ' until then.
        Me.IsEFileLog.Add(LogLine)
    End Sub

End Class
