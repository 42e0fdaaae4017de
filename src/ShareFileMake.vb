' Creates and removes Windows network shares by calling NetShareAdd and NetShareDel from
' netapi32.dll through P/Invoke. SharedFolder fills a level-2 SHARE_INFO_2 record and passes it to
' NetShareAdd. The NetShareDel wrapper forwards to the native call. Both hand the returned status
' code to ResultShread, which turns each nonzero code into an exception with a Japanese message. A
' missing share name (2310) is the only code that can pass silently, depending on the isNew flag.
Imports System.Runtime.InteropServices

''' <summary>
''' フォルダを共有するクラス
''' </summary>
Public Class ShareFileMake
    ''' <summary>
    ''' The level argument must match the structure passed by reference; only level 2 with
    ''' SHARE_INFO_2 is used here.
    ''' </summary>
    Public Declare Function NetShareAdd Lib "netapi32.dll" Alias "NetShareAdd" (<MarshalAs(UnmanagedType.LPWStr)> ByVal servername As String, ByVal level As UInteger, ByRef buf As SHARE_INFO_2, ByRef parm_err As UInteger) As Integer
    Public Declare Function NetShareDel Lib "netapi32.dll" Alias "NetShareDel" (<MarshalAs(UnmanagedType.LPWStr)> ByVal servername As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal netname As String, ByVal reserved As UInteger) As Integer

    Public Enum NET_API_STATUS
        SUCCESS = 0
        ERROR_ACCESS_DENIED = 5
        ERROR_NOT_ENOUGH_MEMORY = 8
        ERROR_INVALID_PARAMETER = 87
        ERROR_INVALID_NAME = 123
        ERROR_INVALID_LEVEL = 124
        ERROR_UNKNOWNDEVDIR = 2116
        ERROR_REDIRECTE_DPATH = 2117
        ERROR_DUPLICATESHARE = 2118
        ERROR_NET_NAME_NOT_FOUND = 2310
    End Enum

    ''' <summary>
    ''' Field order and types mirror the native SHARE_INFO_2 layout, with strings marshaled as
    ''' wide-character pointers, so the fields must not be reordered or retyped.
    ''' </summary>
    Public Structure SHARE_INFO_2
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_netname As String
        Public shi2_type As UInteger
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_remark As String
        Public shi2_permissions As UInteger
        Public shi2_max_uses As Integer
        Public shi2_current_uses As UInteger
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_path As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_passwd As String
    End Structure

    ''' <summary>
    ''' フォルダを共有する
    ''' </summary>
    ''' <param name="ComputerName"></param>
    ''' <param name="localPath"></param>
    ''' <param name="shareName"></param>
    ''' <param name="shareDescription"></param>
    Public Shared Sub SharedFolder(ByVal ComputerName As String, ByVal localPath As String, ByVal shareName As String, Optional ByVal shareDescription As String = "")

        Dim si As New SHARE_INFO_2()
        Dim parm_err As UInteger = 0

        si.shi2_netname = shareName
        ' Type 0 is a disk share (STYPE_DISKTREE).
        si.shi2_type = 0
        si.shi2_remark = shareDescription
        si.shi2_permissions = 0
        ' -1 means no limit on concurrent connections.
        si.shi2_max_uses = -1
        si.shi2_current_uses = 0
        si.shi2_path = localPath
        si.shi2_passwd = Nothing

        ' isNew is True here, so a 2310 result from the add is ignored instead of raised. parm_err
        ' is filled by the API with the index of an invalid parameter but is not inspected.
        ResultShread(NetShareAdd(ComputerName, 2, si, parm_err), True)

    End Sub

    ''' <summary>
    ''' 共有を削除する
    ''' </summary>
    ''' <param name="ComputerName"></param>
    ''' <param name="shareName"></param>
    Public Shared Sub NetShareDel(ByVal ComputerName As String, ByVal shareName As String, Optional ByVal isNew As Boolean = True)
        ' Passing 0UI as the third argument selects the netapi32 Declare rather than this wrapper
        ' of the same name. With the default isNew of True, deleting a share that does not exist
        ' is silent; pass False to get an exception.
        ResultShread(NetShareDel(ComputerName, shareName, 0UI), isNew)
    End Sub

    ''' <summary>
    ''' 戻り値をチェック
    ''' </summary>
    ''' <param name="result">共有作成の結果</param>
    ''' <param name="isNew">新規作成判断</param>
    Public Shared Sub ResultShread(ByVal result As Integer, ByVal isNew As Boolean)

        ' Every nonzero status throws except 2310 when isNew is True. For example, an unlisted
        ' code such as 53 falls through to the last branch and produces a message ending with
        ' [53].
        If result <> NET_API_STATUS.SUCCESS Then
            If result = NET_API_STATUS.ERROR_ACCESS_DENIED Then

                Throw New Exception("ユーザには要求した情報へのアクセス権がありません")

            ElseIf result = NET_API_STATUS.ERROR_INVALID_LEVEL Then

                Throw New Exception("指定されたパラメータの値が無効です。")

            ElseIf result = NET_API_STATUS.ERROR_INVALID_NAME Then

                Throw New Exception("指定された文字またはファイルシステム名が無効です。")

            ElseIf result = NET_API_STATUS.ERROR_INVALID_PARAMETER Then

                Throw New Exception("指定されたパラメータは無効です。")

            ElseIf result = NET_API_STATUS.ERROR_DUPLICATESHARE Then

                Throw New Exception("指定された共有名はすでにサーバで使われています。")

            ElseIf result = NET_API_STATUS.ERROR_REDIRECTE_DPATH Then

                Throw New Exception("リダイレクトされたリソースに対して、この操作は無効です。指定されたデバイス名は共有リソースに割り当てられています。")

            ElseIf result = NET_API_STATUS.ERROR_UNKNOWNDEVDIR Then

                Throw New Exception("デバイスまたはディレクトリが存在しません")

            ElseIf result = NET_API_STATUS.ERROR_NOT_ENOUGH_MEMORY Then

                Throw New Exception("利用可能なメモリが不足しています。")

            ElseIf result = NET_API_STATUS.ERROR_NET_NAME_NOT_FOUND Then
                ' For a deletion with isNew False the missing share is an error; otherwise
                ' execution falls out of the method with no exception.
                If isNew = False Then
                    Throw New Exception("指定された共有名が存在しません。")
                End If
            Else
                Throw New Exception(String.Format("原因不明なエラー　戻り値：[{0}]", result.ToString))
            End If
        End If

    End Sub

End Class
