''' <summary>
''' SQL Serverのログイン情報
''' </summary>
Public Class SqlServerDBConnect

    ''' <summary>ユーザーID</summary>
    Public Shared Property UserID As String = String.Empty

    ''' <summary>パスワード</summary>
    Public Shared Property Password As String = String.Empty

End Class
