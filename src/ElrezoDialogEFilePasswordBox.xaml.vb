Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' A modal dialog that checks the password typed for one of three IDs against the row with that ID
''' in KF08. DialogResult becomes True only when the password matches. A wrong password keeps the
''' dialog open so the user can try again.
''' </summary>
Public Class ElrezoDialogEFilePasswordBox : Inherits COMWINDOW.ComDialog

    ''' <summary>
    ''' Set from the selected combo item before the lookup, so it holds the chosen ID even when the
    ''' password turns out not to match.
    ''' </summary>
    Public Property ID As Integer

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 画面が開始された時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ElrezoDialogPasswordBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            'ID一覧
            Dim lstIDCombItems As New List(Of IDComboItems)

            ' Builds the items with values 1 to 3, each shown with its circled-digit label.
            For j = 1 To 3
                Dim strDspValue As String
                Select Case j
                    Case 1
                        strDspValue = "①"
                    Case 2
                        strDspValue = "②"
                    Case 3
                        strDspValue = "③"
                    Case Else
                        strDspValue = ""
                End Select
                Dim clsIDComboItems As New IDComboItems(j, strDspValue)
                lstIDCombItems.Add(clsIDComboItems)

            Next

            Me.xcmbID.ItemsSource = lstIDCombItems              'ID一覧
            ' Selects the first item (value 1), so SelectedItem is normally filled in when Enter
            ' is pressed.
            Me.xcmbID.SelectedIndex = 0

            Me.xtxtPassword.Focus()

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' 確定ボタンClick処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnEnter_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles xbtnEnter.Click
        Try
            ' Uses ConnectionStringKei. The connection is opened only inside the inner Try, so its
            ' Finally closes it on every path.
            Dim clsConKei As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
            Dim strSQL As String
            Dim strPassword As String = String.Empty
            'Idを取得
            Dim IdComb As IDComboItems = TryCast(Me.xcmbID.SelectedItem, IDComboItems)

            If IdComb Is Nothing Then
                ElrezoMessage.ShowInfomation("[ID]が選択されていません。")
                Return
            Else
                ID = IdComb.Val
            End If

            ' ID is an Integer taken from the combo item, so only one of the values 1 to 3 is
            ' placed in this query.
            strSQL = String.Format("SELECT * FROM KF08 WHERE ID={0}", ID)

            Try
                clsConKei.Open()

                Using drKF08 = clsConKei.ExecuteReader(strSQL)
                    ' When there are no rows, the user sees a message and the handler returns. The
                    ' Finally below still closes the connection.
                    If drKF08.HasRows Then
                        While drKF08.Read()
                            ' strPassword ends up holding the value from the last row read.
                            ' CnvCStr with String.Empty turns a missing column value into an empty
                            ' string.
                            strPassword = ElrezoFunc.CnvCStr(drKF08("権限パスワード"), String.Empty)
                            drKF08.NextResult()
                        End While
                    Else
                        ElrezoMessage.ShowInfomation("ID、パスワードが登録されていません。")
                        Return
                    End If
                End Using

            Finally
                clsConKei.Close()
            End Try

            ' This is a plain string equality check, so it is case-sensitive, as the message below
            ' tells the user. The typed password goes through CnvCStr with an empty default before
            ' the comparison.
            If ElrezoFunc.CnvCStr(Me.xtxtPassword.Password, "") = strPassword Then
                DialogResult = True
                Me.Close()
            Else
                ElrezoMessage.ShowInfomation("入力されたパスワードは認識できません。" & Environment.NewLine _
                                          & Environment.NewLine _
                                          & "確認して再度パスワードを入力してください。" & Environment.NewLine _
                                          & Environment.NewLine _
                                          & "※パスワードは大文字と小文字を区別します。" & Environment.NewLine)
            End If

        Catch ex As Exception
            ' Any failure while checking closes the dialog with DialogResult False, the same
            ' result as Cancel.
            DialogResult = False
            ElrezoMessage.ShowErrorMessage(ex, "")
            Me.Close()
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles xbtnCancel.Click
        DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' This method has no Handles clause here. When it is wired to a key event, Escape closes the
    ''' dialog with False.
    ''' </summary>
    Private Sub DialogPreviewKeyDown(sender As Object, e As KeyEventArgs)
        Try
            Select Case e.Key
                Case Key.Escape
                    DialogResult = False
                    Me.Close()

            End Select

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' 【パスワード入力】テキストボックスプレヴュキー押下イベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub xtxtPassword_PreviewKeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs) Handles xtxtPassword.PreviewKeyDown

        Try
            Select Case e.Key
                Case Input.Key.Enter
                    ' Enter is replaced by a synthetic Tab key-down fed through InputManager, so
                    ' focus moves on to the next control. Marking the original event handled stops
                    ' the Enter from being processed any further.
                    Dim arg As New KeyEventArgs(e.KeyboardDevice, e.InputSource, e.Timestamp, Input.Key.Tab)
                    arg.RoutedEvent = Input.Keyboard.KeyDownEvent
                    Input.InputManager.Current.ProcessInput(arg)
                    e.Handled = True
            End Select

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' ID用コンボエディタドロップダウンクローズイベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub xcmbID_DropDownClosed(sender As Object, e As RoutedEventArgs) Handles xcmbID.DropDownClosed

        Try
            ' After a choice from the list, focus goes back to the password box so the user can
            ' type straight away.
            Me.xtxtPassword.Focus()
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' ID用コンボエディタプレビュキー押下イベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub xcmbID_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles xcmbID.PreviewKeyDown
        Try
            Select Case e.Key
                Case Input.Key.Enter
                    ' This is the same Enter-to-Tab conversion as on the password box, so Enter in
                    ' the ID combo moves focus on.
                    Dim arg As New KeyEventArgs(e.KeyboardDevice, e.InputSource, e.Timestamp, Input.Key.Tab)
                    arg.RoutedEvent = Input.Keyboard.KeyDownEvent
                    Input.InputManager.Current.ProcessInput(arg)
                    e.Handled = True
            End Select

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub
End Class


''' <summary>
''' IDコンボボックスの値を格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class IDComboItems
    ''' <summary>
    ''' Assigns the backing fields of the auto-properties directly.
    ''' </summary>
    Public Sub New(p_intValue As Integer, p_strDsp As String)
        _Val = p_intValue
        _DspVal = p_strDsp
    End Sub

    Property Val As Integer

    Property DspVal As String

End Class
