' Sets up process-wide environment and database settings once, in a shared constructor that runs
' before any shared member of CkrInit is used. It fills ElrezoEmsInfo with paths, the system
' category read from the registry and whether Excel is registered. It gives the common library and
' ELREZOConnectionInfo the same login, then builds one connection string per .udl file. Last, it
' reads CF000 over the common connection to choose the year display mode. Any failure during setup
' is shown as an error message instead of escaping the constructor.
Imports DALLAVIK.ElrezoDefinition
Imports DALLAVIK.ElrezoFunc


Public Class CkrInit

#Region "汎用的な変数 ver10"
#Region "サーバー関連"

    '開発版、LAN版の判別に仮に設定-------------
    Private Shared m_strServerName As String
    Private Shared m_strDBName As String

    'DB以外に利用するテーブルパス
    Private Shared strUserZoom As String
#End Region

    ''' <summary>
    ''' Because the exception is caught here, a failure leaves every setting after the failing step
    ''' unassigned rather than making the type unusable.
    ''' </summary>
    Shared Sub New()
        Try

            ElrezoEmsInfo.SystemPath = COMLIBRARY.ComFunc.MdlComValue.GetSystemPath()
            ElrezoEmsInfo.DataPath = COMLIBRARY.ComFunc.MdlComValue.GetDataPath()
            ElrezoEmsInfo.SystemKbn = GetSystemKbn()
            ElrezoEmsInfo.ExcelPath = COMLIBRARY.ComFunc.MdlComValue.GetExcelPath()
            ElrezoEmsInfo.SystemName = "CISA経理R"
            ' GetTypeFromProgID returns Nothing when the Excel ProgID is not registered, so this
            ' flag is False on machines without Excel instead of throwing.
            ElrezoEmsInfo.blnEXCEL_INSTALLED = Not IsNothing(System.Type.GetTypeFromProgID("Excel.Application"))

            COMLIBRARY.ComVal.ConfigFilePath = COMLIBRARY.ComFunc.MdlComValue.GetConfigFilePath

            COMLIBRARY.SqlServerDBConnect.UserID = "keiri"
            COMLIBRARY.SqlServerDBConnect.Password = "<DB_PASSWORD>"
            ' The connection info copies the credentials just assigned to the common library, so
            ' both layers log in the same way.
            ELREZOConnectionInfo.UserID = COMLIBRARY.SqlServerDBConnect.UserID
            ELREZOConnectionInfo.Password = COMLIBRARY.SqlServerDBConnect.Password

            '機能別UDL設定
            ELREZOConnectionInfo.ConnectionStringCom = ELREZOConnectionInfo.GetConnectionString("共通.udl")
            ELREZOConnectionInfo.ConnectionStringKei = ELREZOConnectionInfo.GetConnectionString("経理.udl")
            ELREZOConnectionInfo.ConnectionStringJuk = ELREZOConnectionInfo.GetConnectionString("重機.udl")
            ELREZOConnectionInfo.ConnectionStringKyu = ELREZOConnectionInfo.GetConnectionString("給与.udl")
            ELREZOConnectionInfo.ConnectionStringKnr = ELREZOConnectionInfo.GetConnectionString("管理.udl")

            ELREZOConnectionInfo.ConnectionStringMst = ELREZOConnectionInfo.GetConnectionString("Master.udl")
            ELREZOConnectionInfo.ConnectionStringKnM = ELREZOConnectionInfo.GetConnectionString("管理Master.udl")
            ' The data source name comes from the same .udl file as ConnectionStringKnr.
            ELREZOConnectionInfo.DataSource = ELREZOConnectionInfo.GetDatasourceName("管理.udl")


            '原価見積集計プログラムへの連携に利用するDBファイルに対するパスとOleDB接続文字列の設定
            ELREZOConnectionInfo.GenkaDataSource = COMLIBRARY.ComFunc.MdlComValue.GetDataPath() & "\Db\Genka.mdb"
            ' GenkaDataSource is assigned on the previous line, before this parameterless call
            ' builds the OleDb string.
            ELREZOConnectionInfo.ConnectionStringGenkaMdb = ELREZOConnectionInfo.GetOleDbConnectionString()

            ' Must stay after ConnectionStringCom is set, since GetCf000 opens its connection with
            ' it.
            GetCf000()

        Catch ex As Exception
            '2004/11/04 共通関数でエラーの分岐をチェック
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets NengoKbn to Gengou, then overrides it from CF000 if a valid value is stored. A
    ''' SqlException, such as one for a missing table, is swallowed so the default stays. Any other
    ''' exception propagates to the shared constructor's handler.
    ''' </summary>
    Private Shared Sub GetCf000()
        Dim objDataCon As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
        Dim strSQL As String

        ElrezoEmsInfo.NengoKbn = ENM_YEAR_DSP.Gengou

        Try
            strSQL = String.Format("SELECT * FROM CF000 WHERE ID={0}", CInt(ENM_KRS_OTHER.NengoID))
            ElrezoEmsInfo.CF000 = objDataCon.GetDataTable(strSQL)

            If Not ElrezoEmsInfo.CF000 Is Nothing Then
                ' Each row overwrites NengoKbn, so with several rows the last one holding a
                ' defined value wins.
                For Each datRow As DataRow In ElrezoEmsInfo.CF000.Rows

                    '年号区分を設定   ※ 存在しない場合は初期値としている年号区分を利用する。
                    If [Enum].IsDefined(GetType(ENM_YEAR_DSP), CnvCInt(datRow("年表示"), 0)) Then
                        ElrezoEmsInfo.NengoKbn = CType(CnvCInt(datRow("年表示"), 0), ENM_YEAR_DSP)
                    End If

                Next

            End If
        Catch ex As System.Data.SqlClient.SqlException

            '2005/12/06 テーブルが無い場合の処理を変更
            ex = Nothing

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' システム区分の取得
    ''' </summary>
    ''' <returns>システム区分</returns>
    ''' <remarks></remarks>
    Private Shared Function GetSystemKbn() As String

        Return COMLIBRARY.ComFunc.MdlComValue.GetRegistryInfo("SystemKbn")
    End Function

#End Region

End Class
