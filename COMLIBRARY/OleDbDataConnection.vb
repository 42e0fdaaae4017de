Imports System.Data.OleDb

''' <summary>
''' OLE DB接続（Accessのmdbファイルなど）。接続は呼び出しごとに開いて閉じる。OLE DB works on Windows
''' only.
''' </summary>
Public Class OleDbDataConnection

    Private m_strConnectionString As String

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_strConnectionString">OLE DB接続文字列</param>
    Public Sub New(ByVal p_strConnectionString As String)
        m_strConnectionString = p_strConnectionString
    End Sub

    ''' <summary>
    ''' 検索結果を取得する
    ''' </summary>
    Public Function GetDataTable(ByVal p_strSql As String) As DataTable
        Dim dt As New DataTable

        Using objConnection As New OleDbConnection(m_strConnectionString)
            Using objAdapter As New OleDbDataAdapter(p_strSql, objConnection)
                objAdapter.Fill(dt)
            End Using
        End Using

        Return dt
    End Function

End Class
