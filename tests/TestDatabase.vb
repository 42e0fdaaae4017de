Imports System.Configuration
Imports System.Data.Common
Imports System.IO
Imports DALLAVIK
Imports Xunit

' The library keeps its settings in Shared members, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh SQLite database, built from stubs/sqlserver/schema.sql in a data folder of its own, with
''' the library pointed at it as CkrInit would do it (CkrInit itself cannot run here): every
''' connection string, DataPath, the config folder, the era table CF000 and NengoKbn.
''' </summary>
Friend NotInheritable Class TestDatabase
    Implements IDisposable

    ''' <summary>era name, conversion value, first day, last day: slots 1 to 5 of CF000</summary>
    Private Shared ReadOnly Eras As Object()() = {
        New Object() {"明治", 1867, 18680125, 19120729},
        New Object() {"大正", 1911, 19120730, 19261224},
        New Object() {"昭和", 1925, 19261225, 19890107},
        New Object() {"平成", 1988, 19890108, 20190430},
        New Object() {"令和", 2018, 20190501, 20991231}}

    Public ReadOnly Folder As String
    Public ReadOnly ConnectionString As String
    Private ReadOnly m_objFactory As DbProviderFactory = DbProviderFactories.GetFactory(ConfigurationManager.AppSettings("DbProvider"))

    Public Sub New(Optional ByVal nengoKbn As ElrezoDefinition.ENM_YEAR_DSP = ElrezoDefinition.ENM_YEAR_DSP.Gengou)
        Folder = Path.Combine(Path.GetTempPath(), "dallavik-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        ConnectionString = "Data Source=" & Path.Combine(Folder, "suite.db")
        Execute(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")))

        Dim cf000 As New Dictionary(Of String, Object) From {{"ID", 1}, {"年表示", nengoKbn}}
        For i As Integer = 1 To 5
            cf000.Add($"年号{i}年号名称", Eras(i - 1)(0))
            cf000.Add($"年号{i}西暦変換数値", Eras(i - 1)(1))
            cf000.Add($"年号{i}西暦日付範囲開始年月日", Eras(i - 1)(2))
            cf000.Add($"年号{i}西暦日付範囲終了年月日", Eras(i - 1)(3))
        Next
        Insert("CF000", cf000)

        ELREZOConnectionInfo.ConnectionStringCom = ConnectionString
        ELREZOConnectionInfo.ConnectionStringKei = ConnectionString
        ELREZOConnectionInfo.ConnectionStringJuk = ConnectionString
        ELREZOConnectionInfo.ConnectionStringKyu = ConnectionString
        ElrezoEmsInfo.DataPath = Folder & Path.DirectorySeparatorChar
        COMLIBRARY.ComVal.ConfigFilePath = Path.Combine(Folder, "Config")
        ElrezoEmsInfo.CF000 = New COMLIBRARY.DataConnection(ConnectionString).GetDataTable("SELECT * FROM CF000 WHERE ID=1")
        ElrezoEmsInfo.NengoKbn = nengoKbn
    End Sub

    ''' <summary>
    ''' Inserts one row whose columns are the properties of an anonymous object.
    ''' </summary>
    Public Sub Insert(ByVal table As String, ByVal row As Object)
        Insert(table, row.GetType().GetProperties().ToDictionary(Function(p) p.Name, Function(p) p.GetValue(row)))
    End Sub

    Public Sub Insert(ByVal table As String, ByVal row As Dictionary(Of String, Object))
        Dim names As List(Of String) = row.Keys.ToList()
        Execute($"INSERT INTO {table} ({String.Join(", ", names)}) VALUES ({String.Join(", ", names.Select(Function(n, i) "@p" & i))})", row.Values.ToArray())
    End Sub

    ''' <summary>
    ''' The rows a query returns, read through the library's own connection.
    ''' </summary>
    Public Function Rows(ByVal sql As String) As DataRowCollection
        Return New COMLIBRARY.DataConnection(ConnectionString).GetDataTable(sql).Rows
    End Function

    Private Sub Execute(ByVal sql As String, ParamArray values As Object())
        Using con As DbConnection = m_objFactory.CreateConnection()
            con.ConnectionString = ConnectionString
            con.Open()
            Using cmd As DbCommand = con.CreateCommand()
                cmd.CommandText = sql
                For i As Integer = 0 To values.Length - 1
                    Dim prm As DbParameter = cmd.CreateParameter()
                    prm.ParameterName = "@p" & i
                    prm.Value = values(i)
                    cmd.Parameters.Add(prm)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

End Class
