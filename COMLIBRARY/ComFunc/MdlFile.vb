Imports System.IO

Namespace ComFunc

    ''' <summary>
    ''' ファイル・フォルダ操作
    ''' </summary>
    Public Module MdlFile

        ''' <summary>
        ''' 構成ファイルとして開ける空のファイル
        ''' </summary>
        Private Const STR_EMPTY_CONFIG As String = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<configuration>" & vbCrLf & "</configuration>"

        ''' <summary>
        ''' フォルダの存在確認
        ''' </summary>
        ''' <param name="p_strPath">フォルダまたはファイルのパス</param>
        ''' <param name="p_blnCreate">存在しない場合に作成するか</param>
        ''' <param name="p_blnFileCheck">Trueの場合、拡張子のあるパスはファイルとみなしてそのフォルダを確認する</param>
        ''' <returns>True:存在する（作成した）</returns>
        Public Function IsDirExistsCreate(ByVal p_strPath As String, ByVal p_blnCreate As Boolean, ByVal p_blnFileCheck As Boolean) As Boolean
            Dim strDir As String = p_strPath
            ' With p_blnFileCheck True, C:\Out\report.xlsx checks C:\Out. A folder whose name
            ' contains a dot, such as C:\v1.2, is also taken as a file, so its parent is checked.
            If p_blnFileCheck AndAlso Path.HasExtension(p_strPath) Then
                strDir = Path.GetDirectoryName(p_strPath)
            End If

            If Directory.Exists(strDir) Then
                Return True
            End If
            If p_blnCreate Then
                ' CreateDirectory also creates every missing parent folder; a failure such as
                ' denied access propagates to the caller.
                Directory.CreateDirectory(strDir)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' ファイルの存在確認。作成する場合は、構成ファイルとして開ける空のファイルを作る。
        ''' </summary>
        ''' <param name="p_strPath">ファイルパス</param>
        ''' <param name="p_blnCreate">存在しない場合に作成するか</param>
        ''' <returns>True:存在する（作成した）</returns>
        Public Function IsFileExistsCreate(ByVal p_strPath As String, ByVal p_blnCreate As Boolean) As Boolean
            If File.Exists(p_strPath) Then
                Return True
            End If
            If p_blnCreate Then
                ' WriteAllText writes UTF-8 without a byte order mark, which agrees with the XML
                ' declaration. The containing folder must already exist, or the exception
                ' propagates.
                File.WriteAllText(p_strPath, STR_EMPTY_CONFIG)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' ファイルが他のプログラムにロックされていないか（存在しないファイルはTrue）
        ''' </summary>
        Public Function IsFileUnLocked(ByVal p_strPath As String) As Boolean
            ' A file that does not exist counts as unlocked, so a caller about to create it goes
            ' ahead.
            If Not File.Exists(p_strPath) Then
                Return True
            End If
            Try
                ' Read-write access with FileShare.None succeeds only when no other handle is
                ' open, and the stream is closed at once.
                Using objStream As New FileStream(p_strPath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
            Catch ex As IOException
                ' Only IOException, which includes a sharing violation, means locked;
                ' UnauthorizedAccessException, for example on a read-only file, is not caught
                ' here.
                Return False
            End Try
            Return True
        End Function

    End Module

End Namespace
