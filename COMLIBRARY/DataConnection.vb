Imports System.Configuration
Imports System.Data.Common

''' <summary>
''' One database connection of the suite. The provider is the invariant name in the appSettings key
''' DbProvider of the running program, System.Data.SqlClient when the key is absent. A call that
''' finds the connection closed opens it and closes it again afterwards, so Open is needed only to
''' keep one connection across several calls. Exceptions of the provider pass through unwrapped.
''' </summary>
Public Class DataConnection
    Implements IDisposable

#Region "定数定義"
    Private Const STR_PROVIDER_KEY As String = "DbProvider"
    Private Const STR_DEFAULT_PROVIDER As String = "System.Data.SqlClient"
#End Region

#Region "コモンメンバ宣言"
    Private m_objFactory As DbProviderFactory
    Private m_objConnection As DbConnection
    Private m_objTransaction As DbTransaction
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_strConnectionString">接続文字列</param>
    Public Sub New(ByVal p_strConnectionString As String)
        Dim strProvider As String = ConfigurationManager.AppSettings(STR_PROVIDER_KEY)
        If String.IsNullOrEmpty(strProvider) Then
            strProvider = STR_DEFAULT_PROVIDER
        End If

        m_objFactory = DbProviderFactories.GetFactory(strProvider)
        m_objConnection = m_objFactory.CreateConnection()
        m_objConnection.ConnectionString = p_strConnectionString
    End Sub
#End Region

#Region "接続・トランザクション"
    ''' <summary>
    ''' 接続を開く（開いている場合は何もしない）
    ''' </summary>
    Public Sub Open()
        If m_objConnection.State <> ConnectionState.Open Then
            m_objConnection.Open()
        End If
    End Sub

    ''' <summary>
    ''' 接続を閉じる。開いていない場合も呼び出せる。
    ''' </summary>
    Public Sub Close()
        m_objConnection.Close()
    End Sub

    ''' <summary>
    ''' トランザクションを開始する。以降の呼び出しはすべてこのトランザクションで実行される。
    ''' </summary>
    Public Sub BeginTransaction()
        Open()
        m_objTransaction = m_objConnection.BeginTransaction()
    End Sub

    ''' <summary>
    ''' トランザクションをコミットする
    ''' </summary>
    Public Sub CommitTransaction()
        m_objTransaction.Commit()
        m_objTransaction = Nothing
    End Sub

    ''' <summary>
    ''' トランザクションをロールバックする。開始されていない場合は何もしない。
    ''' </summary>
    Public Sub RollbackTransaction()
        If m_objTransaction IsNot Nothing Then
            m_objTransaction.Rollback()
            m_objTransaction = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objConnection.Dispose()
    End Sub
#End Region

#Region "SQL実行"
    ''' <summary>
    ''' 先頭行先頭列の値を取得する（行がない場合はNothing）
    ''' </summary>
    Public Function ExecuteScaler(ByVal p_strSql As String) As Object
        Return InOpenConnection(Function() CreateCommand(p_strSql).ExecuteScalar())
    End Function

    ''' <summary>
    ''' 更新系SQLを実行し、影響を受けた行数を返す。BACKUP・RESTOREはタイムアウトなしで実行する。
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal p_strSql As String) As Integer
        Dim objCommand As DbCommand = CreateCommand(p_strSql)
        Dim strHead As String = p_strSql.TrimStart().ToUpperInvariant()

        If strHead.StartsWith("BACKUP") OrElse strHead.StartsWith("RESTORE") Then
            objCommand.CommandTimeout = 0
        End If

        Return InOpenConnection(Function() objCommand.ExecuteNonQuery())
    End Function

    ''' <summary>
    ''' プロバイダのデータリーダーを返す。接続が閉じていた場合、リーダーを閉じると接続も閉じる。
    ''' </summary>
    Public Function ExecuteReader(ByVal p_strSql As String) As DbDataReader
        If m_objConnection.State = ConnectionState.Open Then
            Return CreateCommand(p_strSql).ExecuteReader()
        End If

        m_objConnection.Open()
        Return CreateCommand(p_strSql).ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' 検索結果を取得する（該当なしの場合は行のないテーブル）
    ''' </summary>
    Public Function GetDataTable(ByVal p_strSql As String) As DataTable
        Dim dt As New DataTable
        CreateAdapter(p_strSql).Fill(dt)
        Return dt
    End Function

    ''' <summary>
    ''' テーブルの列定義（主キーを含む）を取得する。p_blnWithDataがTrueの場合は行も取得する。
    ''' </summary>
    Public Function GetTableSchema(ByVal p_strSql As String, ByVal p_blnWithData As Boolean) As DataTable
        Return GetTableSchema(p_strSql, String.Empty, p_blnWithData)
    End Function

    Public Function GetTableSchema(ByVal p_strSql As String, ByVal p_strTableName As String, ByVal p_blnWithData As Boolean) As DataTable
        Dim dt As New DataTable(p_strTableName)
        Dim objAdapter As DbDataAdapter = CreateAdapter(p_strSql)

        objAdapter.FillSchema(dt, SchemaType.Source)
        If p_blnWithData Then
            objAdapter.Fill(dt)
        End If

        Return dt
    End Function

    ''' <summary>
    ''' DataTableの追加・変更・削除行を、p_strSqlのテーブルへ書き戻す（開始済みのトランザクション内）
    ''' </summary>
    Public Function UpdateDataTable(ByVal p_strSql As String, ByVal p_dt As DataTable) As Integer
        Dim objAdapter As DbDataAdapter = CreateAdapter(p_strSql)
        Dim objBuilder As DbCommandBuilder = m_objFactory.CreateCommandBuilder()

        ' The builder generates the INSERT, UPDATE and DELETE commands from the select command,
        ' whose transaction they take over.
        objBuilder.DataAdapter = objAdapter
        Return objAdapter.Update(p_dt)
    End Function
#End Region

#Region "内部処理"
    Private Function CreateCommand(ByVal p_strSql As String) As DbCommand
        Dim objCommand As DbCommand = m_objConnection.CreateCommand()
        objCommand.CommandText = p_strSql
        objCommand.Transaction = m_objTransaction
        Return objCommand
    End Function

    Private Function CreateAdapter(ByVal p_strSql As String) As DbDataAdapter
        Dim objAdapter As DbDataAdapter = m_objFactory.CreateDataAdapter()
        objAdapter.SelectCommand = CreateCommand(p_strSql)
        Return objAdapter
    End Function

    ''' <summary>
    ''' 接続が閉じていれば開いて処理を実行し、終了後に閉じる
    ''' </summary>
    Private Function InOpenConnection(Of T)(ByVal p_funcWork As Func(Of T)) As T
        Dim blnOpened As Boolean = (m_objConnection.State <> ConnectionState.Open)

        If blnOpened Then
            m_objConnection.Open()
        End If
        Try
            Return p_funcWork()
        Finally
            If blnOpened Then
                m_objConnection.Close()
            End If
        End Try
    End Function
#End Region

End Class
