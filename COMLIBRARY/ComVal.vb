''' <summary>
''' 共通値
''' </summary>
Public Class ComVal

    ''' <summary>
    ''' 構成ファイルのフォルダ。設定されるとComFunc.MdlComValue.GetConfigFilePathはこの値を返す。
    ''' </summary>
    Public Shared Property ConfigFilePath As String = String.Empty

End Class
