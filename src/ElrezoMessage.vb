' Builds the application's dialog texts and shows them with the WPF MessageBox, returning the
' user's choice as a Boolean or a MessageBoxResult. The basic dialogs (ShowInfomation and the
' three IsShowMessage YesNo, OkCancel and YesNoCancel methods) set the title from
' ElrezoEmsInfo.SystemName. The other helpers only put together fixed text and pass it to those
' basic dialogs. GetMessage instead chooses its text by number and reads its title from the config
' file. Error dialogs are passed on to ComFunc.MdlError.ShowErrorMessage. No state is kept between
' calls.
Imports System.Windows
Imports COMLIBRARY
Imports DALLAVIK.ElrezoEmsInfo
Imports DALLAVIK.ElrezoDefinition
Imports DALLAVIK.ElrezoConfig

Public Class ElrezoMessage

    ''' <summary>
    ''' Only p_intKbn 0 has a text; any other number shows a dialog with an empty message. The raw
    ''' MessageBoxResult is returned, so the caller interprets the button.
    ''' </summary>
    Public Shared Function GetMessage(p_intKbn As Integer, Optional p_intIcon As MessageBoxImage = MessageBoxImage.None, Optional p_intButton As MessageBoxButton = MessageBoxButton.OK) As MessageBoxResult

        Dim strMsg = String.Empty
        ' The title comes from the SystemName key of the config file through ElrezoConfigValue.
        ' The other dialogs here use ElrezoEmsInfo.SystemName, so the two titles can differ.
        Dim strTitle = ElrezoConfigValue("SystemName")

        Select Case p_intKbn

            '入力系
            '印刷
            Case 0
                strMsg = "印刷範囲が正しくありません。" & vbNewLine _
                       & "印刷範囲を正しく入力してください。"

        End Select

        Return MessageBox.Show(strMsg, strTitle, p_intButton, p_intIcon)

    End Function

#Region "Basic"
    ''' <summary>
    ''' インフォメーションメッセージを表示します。
    ''' </summary>
    ''' <param name="p_strsMsg">表示するメッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub ShowInfomation(p_strsMsg As String)

        ' SystemName here is ElrezoEmsInfo.SystemName, so the title stays blank until it is set.
        MessageBox.Show(p_strsMsg, SystemName, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK)

    End Sub

    ''' <summary>
    ''' YesNoメッセージを表示します。
    ''' </summary>
    ''' <param name="p_strsMsg">表示するメッセージ</param>
    ''' <param name="p_blnDefault">デフォルト選択</param>
    ''' <returns>
    ''' True:Yes
    ''' False:No
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function IsShowMessageYesNo(p_strsMsg As String,
                                          Optional p_blnDefault As Boolean = False) As Boolean

        Dim intDefault As MessageBoxResult

        ' The default button follows p_blnDefault. Leaving it False preselects No, so pressing
        ' Enter does not confirm by accident.
        If p_blnDefault Then
            intDefault = MessageBoxResult.Yes
        Else
            intDefault = MessageBoxResult.No
        End If

        Dim msgMessage = MessageBox.Show(p_strsMsg, SystemName, MessageBoxButton.YesNo, MessageBoxImage.Question, intDefault)

        ' Only Yes gives True.
        Return msgMessage = MessageBoxResult.Yes

    End Function

    ''' <summary>
    ''' OKメッセージを表示します。
    ''' </summary>
    ''' <param name="p_strsMsg">表示するメッセージ</param>
    ''' <param name="p_blnDefault">デフォルト選択</param>
    ''' <returns>
    ''' True:OK
    ''' False:Cancel
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function IsShowMessageOkCancel(p_strsMsg As String,
                                                 Optional p_blnDefault As Boolean = False) As Boolean

        Dim intDefault As MessageBoxResult

        ' Closing the dialog counts as Cancel, so it returns False, the same as pressing Cancel.
        If p_blnDefault Then
            intDefault = MessageBoxResult.OK
        Else
            intDefault = MessageBoxResult.Cancel
        End If

        Dim msgMessage = MessageBox.Show(p_strsMsg, SystemName, MessageBoxButton.OKCancel, MessageBoxImage.Question, intDefault)

        Return msgMessage = MessageBoxResult.OK

    End Function

    ''' <summary>
    ''' Yes-No-Cancelメッセージを表示します。
    ''' </summary>
    ''' <param name="p_strsMsg">表示するメッセージ</param>
    ''' <param name="p_blnDefault">デフォルト選択</param>
    ''' <returns>
    ''' MessageBoxResult列挙定数
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function IsShowMessageYesNoCancel(p_strsMsg As String,
                                                    Optional p_blnDefault As MessageBoxResult = MessageBoxResult.No) As MessageBoxResult

        Dim intDefault As MessageBoxResult

        ' Despite the name, p_blnDefault is a MessageBoxResult and is used directly as the default
        ' button. The caller receives Yes, No or Cancel unchanged and must handle all three.
        intDefault = p_blnDefault

        Dim msgMessage = MessageBox.Show(p_strsMsg, SystemName, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, intDefault)

        Return msgMessage

    End Function

#End Region

#Region "Level 1"

    ''' <summary>
    ''' キャンセルメッセージを表示します。
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function IsShowMessageAndCancel() As Boolean

        ' Uses the No default, so pressing Enter keeps the edits.
        Return IsShowMessageYesNo("編集中の内容があります。" & Environment.NewLine & Environment.NewLine & "キャンセルしますがよろしいですか？")

    End Function

    ''' <summary>
    ''' ページを閉じるメッセージを表示します。
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function IsShowMessageUnload() As Boolean

        Return IsShowMessageYesNo("編集済のデータが存在します。" & Environment.NewLine & Environment.NewLine & "終了してもよろしいですか？" & Environment.NewLine & Environment.NewLine & "（確定していないデータは破棄されます）")

    End Function

    ''' <summary>
    ''' 削除処理の確認メッセージを表示します。
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function IsShowMessageDelete(Optional p_strMsgPrevious As String = "",
                                               Optional p_strMsgAfter As String = "") As Boolean

        Dim strMsg As String = String.Empty

        ' Each optional text gets its own line. Example: "A" and "B" give "A", a newline, the
        ' fixed sentence, a newline, then "B".
        If Not String.IsNullOrEmpty(p_strMsgPrevious) Then

            strMsg = p_strMsgPrevious
            strMsg &= Environment.NewLine

        End If

        strMsg &= "編集中の内容を削除します。よろしいですか？"

        If Not String.IsNullOrEmpty(p_strMsgAfter) Then
            strMsg &= Environment.NewLine
            strMsg &= p_strMsgAfter
        End If

        Return IsShowMessageYesNo(strMsg)

    End Function

    ''' <summary>
    ''' キーチェックエラーメッセージを表示します。
    ''' </summary>
    Public Shared Sub IsShowMessageKeyCheckedError(Optional p_strMsgPrevious As String = "",
                                                   Optional p_strMsgAfter As String = "")

        Dim strMsg As String = String.Empty

        ' Unlike IsShowMessageDelete, no line breaks are added, so the parts run together:
        ' before-text, fixed sentence, after-text.
        If Not String.IsNullOrEmpty(p_strMsgPrevious) Then
            strMsg = p_strMsgPrevious
        End If

        strMsg &= "登録済みのため、使用できません。"

        If Not String.IsNullOrEmpty(p_strMsgAfter) Then
            strMsg &= p_strMsgAfter
        End If

        ShowInfomation(strMsg)

    End Sub

#End Region

#Region "Level 2"

    Public Shared Function IsShowMessageRowCopy() As Boolean

        ' This confirmation preselects Yes, unlike the others in this class.
        Return IsShowMessageYesNo("選択されたデータを複写します。よろしいですか？", True)

    End Function

    Public Shared Function IsShowMessageRowDelete() As Boolean

        ' Only informs the user and always returns True, so the caller cannot cancel the row
        ' deletion here.
        ShowInfomation("指定されたデータを削除します。" & vbCrLf & vbCrLf &
                       "（削除は確定ボタンを押した後に有効になります。）")

        Return True

    End Function

    ''' <summary>
    ''' 印刷前確認メッセージを表示します。
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function IsShowMessagePrePrint() As Boolean

        ' Uses the No default, so pressing Enter does not confirm printing with unconfirmed edits.
        Return IsShowMessageYesNo("現在編集されている内容があります。" & Environment.NewLine &
                                  "編集されている内容を確定してから印刷します。" & Environment.NewLine &
                                  "よろしいですか？")

    End Function

    ''' <summary>
    ''' ファイル出力完了メッセージを表示します。
    ''' </summary>
    Public Shared Sub IsShowMessageFileOutPut(Optional FilePath As String = "")

        Dim strMsgAfter As String = ""

        strMsgAfter = "出力処理が完了しました。"

        ' Without a path, only the completion sentence is shown. With a path, a blank line and
        ' "保存先：" plus the path follow.
        If FilePath <> String.Empty Then

            strMsgAfter = $"{strMsgAfter}{Environment.NewLine}{Environment.NewLine}保存先：{FilePath}"

        End If

        ShowInfomation(strMsgAfter)

    End Sub

    ''' <summary>
    ''' CSVファイル出力処理に失敗しました メッセージを表示します。
    ''' </summary>
    Public Shared Sub IsShowMessageCsvFileLockeProcessError(Optional FilePath As String = "")

        Dim strMsgAfter As String = ""

        strMsgAfter = "CSVファイル出力処理に失敗しました。"

        ' The file name and the explanation that the file is in use are added only when a path is
        ' given. Otherwise only the first sentence appears.
        If FilePath <> String.Empty Then

            strMsgAfter &= Environment.NewLine
            strMsgAfter &= Environment.NewLine
            strMsgAfter &= $"ファイル：{Environment.NewLine}{FilePath}"
            strMsgAfter &= Environment.NewLine
            strMsgAfter &= Environment.NewLine
            strMsgAfter &= Environment.NewLine
            strMsgAfter &= "他のアプリケーションが利用中のため、ファイルを保存できませんでした。"

        End If

        ShowInfomation(strMsgAfter)

    End Sub

#End Region

#Region "Level 3"

    ''' <summary>
    ''' 印刷対象のデータなしメッセージを表示します
    ''' </summary>
    Public Shared Sub IsShowMessagePrintNodata(p_IsPrintMode As ElrezoDefinition.ENM_PRINT_MODE)

        Dim strMsg As String = String.Empty

        ' An undefined enum value is treated as Print, so it gets the "印刷対象" text.
        If Not System.Enum.IsDefined(GetType(ElrezoDefinition.ENM_PRINT_MODE), p_IsPrintMode) Then
            p_IsPrintMode = ElrezoDefinition.ENM_PRINT_MODE.Print
        End If

        ' Preview and Print get the print wording; Excel, Easy_Excel and Csv get the output
        ' wording.
        Select Case p_IsPrintMode

            '画面
            Case ENM_PRINT_MODE.Preview, ENM_PRINT_MODE.Print
                strMsg = "印刷対象の明細はありませんでした。"

            'Excelデータシート, エクスポート（EMS形式）
            Case ENM_PRINT_MODE.Excel, ENM_PRINT_MODE.Easy_Excel, ENM_PRINT_MODE.Csv
                strMsg = "出力対象の明細はありませんでした。"

        End Select

        ShowInfomation(strMsg)

    End Sub

#End Region

    ''' <summary>
    ''' DB更新に失敗しました。
    ''' </summary>
    Public Shared Sub IsShowMessageDBError()

        Dim strMsg As String = ""

        strMsg &= "データベースへの更新に失敗しました。"

        ' Passes Nothing as the exception, so only the detail text is given to the shared error
        ' display.
        ShowErrorMessage(Nothing, strMsg)

    End Sub

    Public Shared Sub ShowErrorMessage(p_expErr As Exception,
                                       Optional p_strDetailMsg As String = "")

        Dim sysName As String = String.Empty

        ' Uses the same title source as the basic dialogs, not the config-file title used in
        ' GetMessage.
        sysName = ElrezoEmsInfo.SystemName
        COMLIBRARY.ComFunc.MdlError.ShowErrorMessage(p_expErr, sysName, p_strDetailMsg)

    End Sub

End Class
