' Connects to a Windows network share through the WNet functions in mpr.dll. ConnectShare uses the
' current user's credentials and shows a bare message box on failure. ConnectShareWithCredentials
' passes an explicit user and password, reports failures with the system text from
' GetErrormessage, and cancels the connection by remote name in its Finally block. Both leave the
' local name empty, so no drive letter is mapped, and both return False when WNetAddConnection2
' returns a nonzero error code.
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices

Namespace NetConnect
Module NetAddConnect

    Public Declare Unicode Function WNetAddConnection2 Lib "mpr.dll" Alias "WNetAddConnection2W" (ByRef lpNetResource As NETRESOURCE, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpPassword As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpUserName As String, ByVal dwFlags As Integer) As Integer
    Declare Function WNetCancelConnection2 Lib "mpr.dll" Alias "WNetCancelConnection2W" (
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpName As String,
                 ByVal dwFlags As Integer,
                 ByVal fForce As Integer) As Integer

    ''' <summary>
    ''' The sequential Unicode layout matches the native wide-character NETRESOURCE that the W
    ''' aliases expect, so the field order must not change.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure NETRESOURCE
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public lpLocalName As String
        Public lpRemoteName As String
        Public lpComment As String
        Public lpProvider As String
    End Structure

    Private Const RESOURCETYPE_ANY As Integer = &H0
    Private Const CONNECT_INTERACTIVE As Integer = &H8
    Public Const RESOURCE_CONNECTED As Integer = 1
    Public Const RESOURCEDISPLAYTYPE_SHARE As Integer = 3
    Public Const CONNECT_UPDATE_PROFILE As Integer = &H1


    Public Function ConnectShare(ByVal RemoteName As String) As Boolean
        Dim NetRes As New NETRESOURCE
        Dim Result As Boolean
        Result = True
        With NetRes
            .dwType = RESOURCETYPE_ANY
            .lpLocalName = Nothing                  ' ドライブ文字は
            .lpRemoteName = RemoteName              ' 共有名
            .lpProvider = Nothing
        End With
        Dim Pass As String = Nothing                ' パスワードはnull指定
        Dim User As String = Nothing                ' ユーザー名もnull指定
        ' A null password and user name make the API use the caller's default credentials, and
        ' CONNECT_INTERACTIVE lets the system prompt if those are refused; zero means success.
        Dim Value As Integer = WNetAddConnection2(NetRes, Pass, User, CONNECT_INTERACTIVE)
        If Value <> 0 Then
            MsgBox("error")
            Result = False
        End If
        Return Result
    End Function

    Public Function ConnectShareWithCredentials(ByVal RemoteName As String, ByVal userId As String, ByVal password As String) As Boolean
        Dim NetRes As New NETRESOURCE

        With NetRes

            ' The 1 is RESOURCETYPE_DISK.
            .dwScope = 2
            .dwType = 1
            .dwDisplayType = RESOURCEDISPLAYTYPE_SHARE
            .dwUsage = 0

            ' ドライブ文字は
            .lpComment = Nothing
            .lpLocalName = Nothing

            .lpProvider = Nothing

            .lpRemoteName = RemoteName              ' 共有名
        End With

        Dim ret As Integer
        Try

            ' A nonzero result is a Win32 error code, which is shown as No.code:text with the
            ' system's message for that code.
            ret = WNetAddConnection2(NetRes, password, userId, CONNECT_INTERACTIVE)


            If ret <> 0 Then
                ElrezoMessage.ShowInfomation(
                         "サーバーの電子ファイル保存フォルダに接続できませんでした " & Environment.NewLine _
                         & Environment.NewLine _
                         & String.Format("No.{0}:{1}", ret.ToString(), GetErrormessage(ret))
                         )

                Return False
            End If

        Catch ex As Exception

        Finally
            ' This runs on every path, including success, and cancels the connection to the remote
            ' name; the nonzero fForce value makes the cancel proceed even when files are open.
            WNetCancelConnection2(NetRes.lpRemoteName, 0, -1)
        End Try


        Return True

    End Function

End Module
End Namespace
