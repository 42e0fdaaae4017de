' A dialog that shows four running totals from IsStcDsp in a grid and returns the user's choice
' through DialogResult. The caller must set IsStcDsp before the window loads, because the Loaded
' handler reads it to build one KingakuDspItems row per amount. Enter closes with True, while
' Cancel, Escape and any failure while building the rows close with False.
Imports COMWINDOW
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports Infragistics.Windows.DataPresenter

Public Class wndCheckNyukin2
    Inherits ComDialog
    ''' <summary>
    ''' Holds the amounts to display; it is read only in SetDsp at load time, so changes made after
    ''' loading are not shown.
    ''' </summary>
    Public IsStcDsp As CheckNyukin2.CheckDisplayState


    ''' <summary>
    ''' Row type bound to the amount grid: a label, the amount already formatted as text, and a flag
    ''' that is True when the amount is zero or more.
    ''' </summary>
    Private Class KingakuDspItems

        Private _KingakuLabel As String
        Private _KingakuValue As String
        Private _bColor As Boolean

        Public Sub New(ByVal p_strKingakuLabel As String, p_strKingakuValue As String, bColor As Boolean)
            _KingakuLabel = p_strKingakuLabel
            _KingakuValue = p_strKingakuValue
            _bColor = bColor
        End Sub

        Public Property KingakuLabel() As String
            Get
                Return _KingakuLabel
            End Get
            Set(ByVal Value As String)
                _KingakuLabel = Value
            End Set
        End Property

        Public Property KingakuValue() As String
            Get
                Return _KingakuValue
            End Get
            Set(ByVal Value As String)
                _KingakuValue = Value
            End Set
        End Property

        Public Property bColor() As Boolean
            Get
                Return _bColor
            End Get
            Set(ByVal Value As Boolean)
                _bColor = Value
            End Set
        End Property

    End Class

#Region "イベント"

    ''' <summary>
    ''' ロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub wndCheckNyukin_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try

            Me.SetDsp()

        Catch ex As Exception
            ' Any error from SetDsp, such as display data that was never set, ends the dialog with
            ' False after the error is shown.
            Me.DialogResult = False
            ElrezoMessage.ShowErrorMessage(ex, "")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' 全体用キーイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub wndCheckNyukin_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        Try

            Select Case e.Key
                Case Key.Escape
                    ' Marking the key handled stops Escape from reaching the focused control; all
                    ' other keys pass through untouched.
                    e.Handled = True
                    Me.DialogResult = False
                    Me.Close()

            End Select

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Enterボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles xbtnEnter.Click
        Try

            ' The Finally block closes the window whether or not setting the result succeeded.
            Me.DialogResult = True

        Catch ex As Exception
            Me.DialogResult = False
            ElrezoMessage.ShowErrorMessage(ex, "")

        Finally
            Me.Close()

        End Try

    End Sub
    ''' <summary>
    ''' キャンセルボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles xbtnCancel.Click


        Me.DialogResult = False

        Me.Close()


    End Sub

#End Region

#Region "画面描画"
    ''' <summary>
    ''' Builds the four rows in a fixed order and binds them as the grid's data source. Each amount
    ''' uses the #,##0 format, which adds grouping and no decimals, so 1234567 shows as 1,234,567
    ''' with bColor True, and -5000 shows as -5,000 with bColor False. Zero shows as 0 and counts as
    ''' non-negative.
    ''' </summary>
    Private Sub SetDsp()

        Dim itemsForKingaku As New ObservableCollection(Of KingakuDspItems)()

        itemsForKingaku.Add(New KingakuDspItems("期首未収入金", IsStcDsp.Kishu.ToString("#,##0"), IsStcDsp.Kishu >= 0))

        itemsForKingaku.Add(New KingakuDspItems("当月迄完成高", IsStcDsp.Kansei.ToString("#,##0"), IsStcDsp.Kansei >= 0))
        itemsForKingaku.Add(New KingakuDspItems("当月迄入金額", IsStcDsp.DepositTotal.ToString("#,##0"), IsStcDsp.DepositTotal >= 0))
        itemsForKingaku.Add(New KingakuDspItems("差引入金残", IsStcDsp.DepositBalance.ToString("#,##0"), IsStcDsp.DepositBalance >= 0))

        Me.xdgdKingaku.DataSource = itemsForKingaku
    End Sub

#End Region

End Class
