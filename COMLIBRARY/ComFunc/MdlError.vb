Imports System.Windows

Namespace ComFunc

    ''' <summary>
    ''' エラー表示
    ''' </summary>
    Public Module MdlError

        ''' <summary>
        ''' エラーメッセージを表示する
        ''' </summary>
        ''' <param name="p_expErr">例外（Nothingの場合は詳細のみ表示）</param>
        ''' <param name="p_strSystemName">タイトルに表示するシステム名</param>
        ''' <param name="p_strDetailMsg">詳細メッセージ</param>
        Public Sub ShowErrorMessage(ByVal p_expErr As Exception, ByVal p_strSystemName As String, ByVal p_strDetailMsg As String)
            Dim strMsg As String = p_strDetailMsg

            If p_expErr IsNot Nothing Then
                ' The blank line goes in only when there is detail text, so a message with no
                ' detail begins directly with the exception text.
                If Not String.IsNullOrEmpty(strMsg) Then
                    strMsg &= Environment.NewLine & Environment.NewLine
                End If
                ' Only Message is shown; inner exceptions and the stack trace are not.
                strMsg &= p_expErr.Message
            End If

            ' The call blocks until the user presses OK.
            MessageBox.Show(strMsg, p_strSystemName, MessageBoxButton.OK, MessageBoxImage.Error)
        End Sub

    End Module

End Namespace
