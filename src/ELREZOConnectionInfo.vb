' Reads and writes UDL files in the Udls folder under ElrezoEmsInfo.DataPath, and keeps SQL Server
' connection details in shared properties, one set per known UDL name. GetConnectionString loads a
' UDL through OleDbConnection and rebuilds a SqlClient connection string with the shared UserID
' and Password. It also records the database, host and instance found for that UDL.
' SetConnectionString works the other way: it picks a database name, writes a fresh UDL file, then
' calls GetConnectionString to read it back and cache the result. GetOleDbConnectionString builds
' a separate Jet OLE DB string from GenkaDataSource.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' Every member is Shared, so the class holds one process-wide set of connection details, and each
''' caller sees the values last read or written.
''' </summary>
Public Class ELREZOConnectionInfo
    Public Shared Property DataSource() As String
    Public Shared Property Instance() As String
    ''' <summary>
    ''' UserID and Password are not read from any UDL. GetConnectionString puts them into every
    ''' connection string it builds, so they must be set before it is called.
    ''' </summary>
    Public Shared Property UserID() As String
    Public Shared Property Password() As String
    Public Shared Property CompanyCD() As String
    Public Shared Property NendoCD() As String
    ''' <summary>
    ''' GenkaDataSource is the database file path used by GetOleDbConnectionString. When it is
    ''' empty, that method returns an empty string.
    ''' </summary>
    Public Shared Property GenkaDataSource() As String
    Public Shared Property ConnectionStringGenkaMdb() As String
    Public Shared Property ConnectionStringMst() As String
    ''' <summary>
    ''' Each ConnectionString property here is filled by SetConnectionString from the matching UDL,
    ''' after that file has been rewritten.
    ''' </summary>
    Public Shared Property ConnectionStringKnM() As String
    Public Shared Property ConnectionStringKnr() As String
    Public Shared Property ConnectionStringCom() As String
    Public Shared Property ConnectionStringKyu() As String
    Public Shared Property ConnectionStringKei() As String
    Public Shared Property ConnectionStringJuk() As String
    ''' <summary>
    ''' The InitialDatabase, HostName and InstanceName properties are set both when
    ''' GetConnectionString reads a known UDL and when SetConnectionString writes one.
    ''' SetConnectionString falls back to HostName and InstanceName when its own host or instance
    ''' argument is empty.
    ''' </summary>
    Public Shared Property InitialDatabaseKnr() As String
    Public Shared Property InitialDatabaseCom() As String
    Public Shared Property InitialDatabaseKei() As String
    Public Shared Property InitialDatabaseJuk() As String
    Public Shared Property InitialDatabaseKyu() As String
    Public Shared Property InitialDatabaseMst() As String
    Public Shared Property InitialDatabaseKnM() As String
    Public Shared Property HostNameKnr() As String
    Public Shared Property HostNameCom() As String
    Public Shared Property HostNameKei() As String
    Public Shared Property HostNameJuk() As String
    Public Shared Property HostNameKyu() As String
    Public Shared Property HostNameMst() As String
    Public Shared Property HostNameKnM() As String
    Public Shared Property InstanceNameKnr() As String
    Public Shared Property InstanceNameCom() As String
    Public Shared Property InstanceNameKei() As String
    Public Shared Property InstanceNameJuk() As String
    Public Shared Property InstanceNameKyu() As String
    Public Shared Property InstanceNameMst() As String
    Public Shared Property InstanceNameKnM() As String

    'UDL ファイル内の接続文字を取得する
    Public Shared Function GetConnectionString(ByVal p_strUdl As String) As String

        '//********************************************************************
        '// 機能：UDL ファイル内の接続文字を取得する
        '//
        '// 戻値：String
        '//		 文字：接続文字
        '//		 空文字：失敗
        '// 引数：p_strUdl - 入力 - String - UDLファイル
        '//
        '// 備考：無し
        '//********************************************************************"

        '///////////////////////////////////////////////////////////////////////
        ' SqlConnectionStringBuilder クラスのインスタンスを生成します
        '///////////////////////////////////////////////////////////////////////
        Dim sqlCsb As New SqlConnectionStringBuilder

        '///////////////////////////////////////////////////////////////////////
        ' OLE DB プロバイダにより、UDL ファイルを読み込む
        '///////////////////////////////////////////////////////////////////////
        Dim objCon As New OleDbConnection
        ' The File Name keyword makes OleDbConnection load its settings from the UDL file, so
        ' DataSource and Database below come from that file.
        objCon.ConnectionString = String.Format("File Name={0}", Path.Combine(ElrezoEmsInfo.DataPath, "Udls", p_strUdl))

        '///////////////////////////////////////////////////////////////////////
        ' UDL ファイル内の接続文字を取得する
        '///////////////////////////////////////////////////////////////////////

        If Not String.IsNullOrEmpty(objCon.ConnectionString) Then

            '///////////////////////////////////////////////////////////////////
            ' 各接続文字より、DataSource 値を SqlConnectionStringBuilder クラスへ設定
            '///////////////////////////////////////////////////////////////////
            sqlCsb.DataSource = objCon.DataSource

            '///////////////////////////////////////////////////////////////////
            ' 各接続文字より、InitialCatalog 値を SqlConnectionStringBuilder クラスへ設定
            '///////////////////////////////////////////////////////////////////
            sqlCsb.InitialCatalog = objCon.Database

            '///////////////////////////////////////////////////////////////////
            ' ユーザーＩＤは固定
            ' パスワードは固定
            '///////////////////////////////////////////////////////////////////
            sqlCsb.UserID = ELREZOConnectionInfo.UserID
            ' Any user or password stored in the UDL is dropped. Only Data Source and Initial
            ' Catalog come from the file.
            sqlCsb.Password = ELREZOConnectionInfo.Password

            ' With the pool size in the returned string, connections opened with it share one pool
            ' of at most 100.
            sqlCsb.MaxPoolSize = 100

            ' Only the seven names below update the shared database, host and instance. Any other
            ' name still gets a connection string back but changes no stored state.
            Select Case p_strUdl
                Case "共通.udl"
                    InitialDatabaseCom = objCon.Database
                    ' An empty data source leaves the host and instance from an earlier read or
                    ' write in place, while the database name is still overwritten.
                    If Not String.IsNullOrEmpty(objCon.DataSource) Then
                        ' The data source is in "host\instance" form. A host alone (the default
                        ' instance) gives an empty instance name.
                        HostNameCom = objCon.DataSource.Split("\")(0)
                        InstanceNameCom = (objCon.DataSource & "\").Split("\")(1)
                    End If
                ' Same split as above. For example "srv\inst" gives host "srv" and instance
                ' "inst", and "srv" alone gives host "srv" and an empty instance.
                Case "経理.udl"
                    InitialDatabaseKei = objCon.Database
                    If Not String.IsNullOrEmpty(objCon.DataSource) Then
                        HostNameKei = objCon.DataSource.Split("\")(0)
                        InstanceNameKei = (objCon.DataSource & "\").Split("\")(1)
                    End If
                Case "重機.udl"
                    InitialDatabaseJuk = objCon.Database
                    If Not String.IsNullOrEmpty(objCon.DataSource) Then
                        HostNameJuk = objCon.DataSource.Split("\")(0)
                        InstanceNameJuk = (objCon.DataSource & "\").Split("\")(1)
                    End If
                Case "給与.udl"
                    InitialDatabaseKyu = objCon.Database
                    If Not String.IsNullOrEmpty(objCon.DataSource) Then
                        HostNameKyu = objCon.DataSource.Split("\")(0)
                        InstanceNameKyu = (objCon.DataSource & "\").Split("\")(1)
                    End If
                Case "管理.udl"
                    InitialDatabaseKnr = objCon.Database
                    If Not String.IsNullOrEmpty(objCon.DataSource) Then
                        HostNameKnr = objCon.DataSource.Split("\")(0)
                        InstanceNameKnr = (objCon.DataSource & "\").Split("\")(1)
                    End If
                Case "Master.udl"
                    InitialDatabaseMst = objCon.Database
                    If Not String.IsNullOrEmpty(objCon.DataSource) Then
                        HostNameMst = objCon.DataSource.Split("\")(0)
                        InstanceNameMst = (objCon.DataSource & "\").Split("\")(1)
                    End If
                Case "管理Master.udl"
                    InitialDatabaseKnM = objCon.Database
                    If Not String.IsNullOrEmpty(objCon.DataSource) Then
                        HostNameKnM = objCon.DataSource.Split("\")(0)
                        InstanceNameKnM = (objCon.DataSource & "\").Split("\")(1)
                    End If
            End Select

        End If

        '///////////////////////////////////////////////////////////////////////
        ' 接続文字列を返す
        '///////////////////////////////////////////////////////////////////////
        Return sqlCsb.ConnectionString

    End Function

    ''' <summary>
    ''' Loads the UDL the same way as GetConnectionString but returns only its data source text, and
    ''' changes no shared property.
    ''' </summary>
    Public Shared Function GetDatasourceName(ByVal p_strUdl As String) As String
        Dim objCon As New OleDbConnection
        objCon.ConnectionString = String.Format("File Name={0}", Path.Combine(ElrezoEmsInfo.DataPath, "Udls", p_strUdl))
        Return objCon.DataSource
    End Function

    ''' <summary>
    ''' With no year code, the three year-based UDLs are skipped by the four-argument overload, and
    ''' the others are rewritten using the stored host and instance.
    ''' </summary>
    Public Shared Sub SetConnectionString(ByVal p_strUdl As String)
        Call SetConnectionString(p_strUdl, "")
    End Sub
    Public Shared Sub SetConnectionString(ByVal p_strUdl As String, ByVal p_nendoCd As String)

        ' Empty host and instance arguments make the four-argument overload use the values stored
        ' for that UDL.
        Call SetConnectionString(p_strUdl, p_nendoCd, "", "")

    End Sub

    Public Shared Sub SetConnectionString(ByVal p_strUdl As String, ByVal p_nendoCd As String, ByVal hostName As String, ByVal instanceName As String)

        '---管理Masterでは年度CDを渡さない
        If (p_strUdl = "共通.udl" OrElse p_strUdl = "経理.udl" OrElse p_strUdl = "重機.udl") AndAlso String.IsNullOrEmpty(p_nendoCd) Then
            ' Returning here leaves the file and every stored value for these three UDLs unchanged
            ' when no year code is given.
            Return
        End If

        Dim strFileName As String
        Dim strDataSource As String
        Dim strDbName As String

        ' Example: SetConnectionString("経理.udl", "05") with stored host "srv" and instance "inst"
        ' writes Initial Catalog "Kr_database_05" and Data Source "srv\inst".
        Select Case p_strUdl
            Case "共通.udl"
                ' The database name is written as Initial Catalog, e.g. a year code of "05" gives
                ' "Cmn_database_05".
                strDbName = String.Format("Cmn_database_{0}", p_nendoCd)
                If String.IsNullOrEmpty(hostName) Then
                    hostName = HostNameCom
                End If
                If String.IsNullOrEmpty(instanceName) Then
                    instanceName = InstanceNameCom
                End If
            Case "経理.udl"
                strDbName = String.Format("Kr_database_{0}", p_nendoCd)
                If String.IsNullOrEmpty(hostName) Then
                    hostName = HostNameKei
                End If
                If String.IsNullOrEmpty(instanceName) Then
                    instanceName = InstanceNameKei
                End If
            Case "重機.udl"
                strDbName = String.Format("Jk_database_{0}", p_nendoCd)
                If String.IsNullOrEmpty(hostName) Then
                    hostName = HostNameJuk
                End If
                If String.IsNullOrEmpty(instanceName) Then
                    instanceName = InstanceNameJuk
                End If
            Case "給与.udl"
                strDbName = "Ky_database"
                If String.IsNullOrEmpty(hostName) Then
                    hostName = HostNameKyu
                End If
                If String.IsNullOrEmpty(instanceName) Then
                    instanceName = InstanceNameKyu
                End If
            Case "管理.udl"
                strDbName = "Keiri2_database"
                If String.IsNullOrEmpty(hostName) Then
                    hostName = HostNameKnr
                End If
                If String.IsNullOrEmpty(instanceName) Then
                    instanceName = InstanceNameKnr
                End If
            Case "Master.udl"
                strDbName = "Master"
                If String.IsNullOrEmpty(hostName) Then
                    hostName = HostNameMst
                End If
                If String.IsNullOrEmpty(instanceName) Then
                    instanceName = InstanceNameMst
                End If
            Case "管理Master.udl"
                ' Both Master UDLs use the database name "Master". They differ only in which
                ' HostName and InstanceName pair supplies the defaults.
                strDbName = "Master"
                If String.IsNullOrEmpty(hostName) Then
                    hostName = HostNameKnM
                End If
                If String.IsNullOrEmpty(instanceName) Then
                    instanceName = InstanceNameKnM
                End If
            Case Else
                ' An unknown UDL name returns before any file is written.
                Return
        End Select

        ' Path.Combine joins with a backslash, so "srv" and "inst" give "srv\inst". An empty
        ' instance gives just "srv", which names the default instance.
        strDataSource = Path.Combine(hostName, instanceName)

        strFileName = Path.Combine(ElrezoEmsInfo.DataPath, "Udls", p_strUdl)
        ' False truncates any existing file. Encoding.Unicode writes UTF-16 with a byte-order
        ' mark, which the OLE DB File Name keyword reads back in GetConnectionString.
        Using objSw As New StreamWriter(strFileName, False, Encoding.Unicode)
            objSw.Write("[oledb]")
            objSw.Write(Environment.NewLine)
            objSw.Write("; Everything after this line is an OLE DB initstring")
            objSw.Write(Environment.NewLine)
            ' The user and password written here never reach the cached string, because
            ' GetConnectionString replaces them with the shared UserID and Password. Only Initial
            ' Catalog and Data Source from this line matter to callers.
            objSw.Write(String.Format("Provider=SQLOLEDB.1;Password={0};Persist Security Info=True;User ID=keiri;Initial Catalog={1};Data Source={2}", "YOUR_DB_PASSWORD", strDbName, strDataSource))
            objSw.Close()

        End Using

        ' The stored values are set first. GetConnectionString then re-reads the file just
        ' written, sets database, host and instance again from it, and returns the string cached
        ' here.
        Select Case p_strUdl
            Case "共通.udl"
                InitialDatabaseCom = strDbName
                InstanceNameCom = instanceName
                HostNameCom = hostName

                ConnectionStringCom = GetConnectionString("共通.udl")
            Case "経理.udl"
                InitialDatabaseKei = strDbName
                InstanceNameKei = instanceName
                HostNameKei = hostName

                ConnectionStringKei = GetConnectionString("経理.udl")
            Case "重機.udl"
                InitialDatabaseJuk = strDbName
                InstanceNameJuk = instanceName
                HostNameJuk = hostName

                ConnectionStringJuk = GetConnectionString("重機.udl")
            Case "給与.udl"
                InitialDatabaseKyu = strDbName
                InstanceNameKyu = instanceName
                HostNameKyu = hostName

                ConnectionStringKyu = GetConnectionString("給与.udl")
            Case "管理.udl"
                InitialDatabaseKnr = strDbName
                InstanceNameKnr = instanceName
                HostNameKnr = hostName

                ConnectionStringKnr = GetConnectionString("管理.udl")
            Case "Master.udl"
                InitialDatabaseMst = strDbName
                InstanceNameMst = instanceName
                HostNameMst = hostName

                ConnectionStringMst = GetConnectionString("Master.udl")
            Case "管理Master.udl"
                InitialDatabaseKnM = strDbName
                InstanceNameKnM = instanceName
                HostNameKnM = hostName

                ConnectionStringKnM = GetConnectionString("管理Master.udl")
        End Select

    End Sub

    '///////////////////////////////////////////////////////////////////////
    ' OLE DB 接続文字列取得
    '///////////////////////////////////////////////////////////////////////
    Public Shared Function GetOleDbConnectionString() As String
        ' In VB a Nothing string compares equal to "", so an unset path also returns an empty
        ' string.
        If GenkaDataSource = "" Then Return ""

        Dim oleCsb As New OleDbConnectionStringBuilder

        oleCsb.DataSource = GenkaDataSource
        oleCsb.Provider = "Microsoft.Jet.Oledb.4.0"

        ' The database password keyword is added as raw text after the builder's output rather
        ' than through the builder.
        Return oleCsb.ConnectionString & ";Jet OLEDB:Database Password=YOUR_MDB_PASSWORD"
    End Function

End Class
