' Warns that contract amounts are exceeded and, on confirmation, registers a new contract record.
' The caller fills IsStcDsp before showing the dialog. On load, SetDsp builds two grids from it,
' choosing payment-based or completion-based rows by CheckKbn. The Enter button runs UpdateData,
' which raises the construction's contract count in KF22 and inserts a matching KF25 row, each
' write on its own connection and transaction. DialogResult is True only when UpdateData returns
' True; Escape, Cancel and any error close the dialog with False.
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Windows
Imports System.Windows.Input
Imports COMLIBRARY
Imports COMWINDOW
Imports DALLAVIK.ElrezoFunc
Imports DALLAVIK.ElrezoMessage

Public Class wndCheckNyukin
    Inherits ComDialog
#Region "変数"
    ''' <summary>
    ''' Must be set by the caller before the window loads, because both the Loaded handler (through
    ''' SetDsp) and the Enter button (through UpdateData) read it with no check.
    ''' </summary>
    Public IsStcDsp As CheckNyukin.DisplayData
#End Region
    '*************************************************************************
    '	機能　：	ロード処理
    '	返り値：	　なし
    '	更新順位：　ver1.0.0
    '*************************************************************************
    Private Sub wndCheckNyukin_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' A failure while filling the grids closes the dialog at once with DialogResult False, so
        ' the caller sees it as not confirmed.
        Try
            SetDsp()
        Catch ex As Exception
            Me.DialogResult = False
            ShowErrorMessage(ex, "")
            Me.Close()
        End Try
    End Sub
    '*************************************************************************
    '	機能　：	キープレビュー処理
    '	返り値：	　なし
    '	更新順位：　ver1.0.0
    '*************************************************************************
    Private Sub wndCheckNyukin_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        Try
            Select Case e.Key
                Case Key.Escape
                    ' Marking the key handled during the tunnelling preview keeps Escape from
                    ' reaching the focused control; the dialog then closes as Cancel does.
                    e.Handled = True
                    Me.DialogResult = False
                    Me.Close()
            End Select
        Catch ex As Exception
            ShowErrorMessage(ex, "")
        End Try
    End Sub
    '*************************************************************************
    '	機能　：	保持ボタンクリック処理
    '	返り値：	　なし
    '	更新順位：　ver1.0.0
    '*************************************************************************
    Private Sub btnEnter_Click(sender As Object, e As RoutedEventArgs) Handles xbtnEnter.Click
        Try
            ' UpdateData catches its own database errors and returns False, so this Catch only
            ' sees exceptions raised outside that handling. The Finally closes the dialog in every
            ' case.
            Me.DialogResult = UpdateData()
        Catch ex As Exception
            Me.DialogResult = False
            ShowErrorMessage(ex, "")
        Finally
            Me.Close()
        End Try
    End Sub
    '*************************************************************************
    '	機能　：	キャンセルボタンクリック処理
    '	返り値：	　なし
    '	更新順位：　ver1.0.0
    '*************************************************************************
    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles xbtnCancel.Click
        ' Closes without touching either database.
        Me.DialogResult = False
        Me.Close()
    End Sub
    '*************************************************************************
    '	機能　：	表示処理
    '	返り値：	　なし
    '	更新順位：　ver1.0.0
    '*************************************************************************
    Private Sub SetDsp()
        ' Each collection becomes a grid's DataSource below; the items are built once and never
        ' updated afterwards.
        Dim KingakuList As New ObservableCollection(Of KingakuDspItems)()
        Dim KeiyakuList As New ObservableCollection(Of KeiyakuDspItems)()
        '内訳
        KingakuList.Add(New KingakuDspItems("期首契約高", True, IsStcDsp.Kishu, IsStcDsp.Kishu >= 0, "現在契約高", True, IsStcDsp.Gen, IsStcDsp.Gen >= 0))
        KingakuList.Add(New KingakuDspItems("当月迄契約高", True, IsStcDsp.CurrentContractAmount, IsStcDsp.CurrentContractAmount >= 0, "以降契約高", True, IsStcDsp.FollowingAmount, IsStcDsp.FollowingAmount >= 0))
        ' The Advance kind shows received payments (入金) against the contract amount. Any other
        ' CheckKbn value shows completed amounts (完成高) instead, with its own warning text.
        If IsStcDsp.CheckKbn = CheckNyukin.ENM_CHECK.Advance Then
            KingakuList.Add(New KingakuDspItems("当月迄入金額", True, IsStcDsp.CurrentAmount, IsStcDsp.CurrentAmount >= 0, "累計入金額", True, IsStcDsp.CumulativeAmount, IsStcDsp.CumulativeAmount >= 0))
            ' Both halves use the same label. The left shows the balance up to the current month
            ' (CurrentBalance) and the right shows Ruizan.
            KingakuList.Add(New KingakuDspItems("差引入金残", False, IsStcDsp.CurrentBalance, IsStcDsp.CurrentBalance >= 0, "差引入金残", False, IsStcDsp.Ruizan, IsStcDsp.Ruizan >= 0))
            lblMessageTop.Content = "契約高に対して未成工事受入金が多すぎます"
        Else
            KingakuList.Add(New KingakuDspItems("当月迄完成高", True, IsStcDsp.CurrentAmount, IsStcDsp.CurrentAmount >= 0, "累計完成高", True, IsStcDsp.CumulativeAmount, IsStcDsp.CumulativeAmount >= 0))
            KingakuList.Add(New KingakuDspItems("差引完成残", False, IsStcDsp.CurrentBalance, IsStcDsp.CurrentBalance >= 0, "差引完成残", False, IsStcDsp.Ruizan, IsStcDsp.Ruizan >= 0))
            lblMessageTop.Content = "契約高に対して完成高が多すぎます"
        End If
        xdgdUchiwake.DataSource = KingakuList
        '契約内容
        KeiyakuList.Add(New KeiyakuDspItems("契　約　日", Format(IsStcDsp.Date, "0000/00/00"), True))
        ' "#,##0" adds thousands separators, so 1234567 shows as "1,234,567". A negative amount
        ' keeps its minus sign and sets the flag to False.
        KeiyakuList.Add(New KeiyakuDspItems("請　負　金", IsStcDsp.ContractBalance.ToString("#,##0"), IsStcDsp.ContractBalance >= 0))
        KeiyakuList.Add(New KeiyakuDspItems("消　費　税", IsStcDsp.Shohi.ToString("#,##0"), IsStcDsp.Shohi >= 0))

        xdgdKeiyaku.DataSource = KeiyakuList
    End Sub
    '*************************************************************************
    '	機能　：	データセット処理
    '	返り値：	　成功時True
    '	更新順位：　ver1.0.0
    '*************************************************************************
    Private Function UpdateData() As Boolean
        ' Both connections are opened and both transactions begun before any read, so a failure at
        ' any step before the commits can roll back both.
        Dim conCom As New DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
        Dim conKei As New DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
        Dim strSQL As String
        Dim dt As DataTable
        Dim dr As DataRow
        Dim intContractNo As Integer = 0

        Try
            conCom.Open()
            conKei.Open()
            conCom.BeginTransaction()
            conKei.BeginTransaction()

            '契約登録件数を更新する
            strSQL = String.Format("SELECT * FROM KF22 WHERE 工事コード={0}", IsStcDsp.ConstructionCode)
            dt = conCom.GetTableSchema(strSQL, "KF22", True)
            For Each dr In dt.Rows
                ' The stored count is raised by one, with 0 passed to CnvCInt as the fallback; a
                ' count of 2 becomes 3. intContractNo keeps the value from the last matching row,
                ' and stays 0 when no row matches, which then becomes the new row's 契約No.
                intContractNo = CnvCInt(dr("契約登録件数"), 0) + 1
                CnvCInt(dr("実行予算率"), 0)
                dr("契約登録件数") = intContractNo
            Next
            ' Writes the changed KF22 rows back, using the whole-table SELECT to build the update.
            conCom.UpdateDataTable("SELECT * FROM KF22", dt)

            ' A new row is taken from this table's schema, so the insert follows KF25's column
            ' layout.
            dt = conKei.GetTableSchema("SELECT * FROM KF25", "KF25", False)

            dr = dt.NewRow()
            dr("工事コード") = IsStcDsp.ConstructionCode
            dr("登録月数") = IsStcDsp.MonthNo
            ' Links the new contract to the count just stored in KF22.
            dr("契約No") = intContractNo
            dr("契約日") = IsStcDsp.Date
            dr("請負金") = IsStcDsp.ContractBalance
            dr("消費税") = IsStcDsp.Shohi
            ' The work period start and end are both set to the contract date.
            dr("工期開始") = IsStcDsp.Date
            dr("工期終了") = IsStcDsp.Date

            ' The budget breakdown, the total, the tax category and the previous-term balance all
            ' start at zero.
            dr("実行予算材料") = 0
            dr("実行予算仮設") = 0
            dr("実行予算労務") = 0
            dr("実行予算外注") = 0
            dr("実行予算重機") = 0
            dr("実行予算経費") = 0
            dr("実行予算合計") = 0
            dr("税率区分") = 0
            dr("前期末入金残") = 0
            dt.Rows.Add(dr)
            conKei.UpdateDataTable("SELECT * FROM KF25", dt)

            ' The KF22 side commits first, then the KF25 side.
            conCom.CommitTransaction()
            conKei.CommitTransaction()
            Return True
        Catch ex As Exception
            ' Both transactions are rolled back and the error is shown. Returning False makes
            ' btnEnter_Click set DialogResult to False.
            conCom.RollbackTransaction()
            conKei.RollbackTransaction()
            ShowErrorMessage(ex, "")
            Return False
        Finally
            ' Both connections are closed whatever the outcome, after the commit or the rollback.
            conCom.Close()
            conKei.Close()
        End Try
    End Function
#Region "クラス"

    ''' <summary>
    ''' One row of the breakdown grid. It holds two label/amount pairs, each with flags that SetDsp
    ''' sets in the constructor from fixed values and sign checks.
    ''' </summary>
    Private Class KingakuDspItems
        Public Sub New(ByVal p_strLabelL As String, ByVal bColorLL As Boolean, ByVal p_lngKingakuL As Long, ByVal bColorKL As Boolean, ByVal p_strLabelR As String, ByVal bColorLR As Boolean, ByVal p_lngKingakuR As Long, ByVal bColorKR As Boolean)

            _LabelL = p_strLabelL
            _bColorLL = bColorLL
            _KingakuL = p_lngKingakuL
            _bColorKL = bColorKL
            _LabelR = p_strLabelR
            _bColorLR = bColorLR
            _KingakuR = p_lngKingakuR
            _bColorKR = bColorKR

        End Sub
        Private _LabelL As String
        Public Property LabelL() As String
            Get
                Return _LabelL
            End Get
            Set(ByVal value As String)
                _LabelL = value
            End Set
        End Property
        Private _bColorLL As Boolean
        Public Property bColorLL() As Boolean
            Get
                Return _bColorLL
            End Get
            Set(ByVal value As Boolean)
                _bColorLL = value
            End Set
        End Property
        Private _KingakuL As Long
        Public Property KingakuL() As Long
            Get
                Return _KingakuL
            End Get
            Set(ByVal value As Long)
                _KingakuL = value
            End Set
        End Property
        Private _bColorKL As Boolean
        Public Property bColorKL() As Boolean
            Get
                Return _bColorKL
            End Get
            Set(ByVal value As Boolean)
                _bColorKL = value
            End Set
        End Property
        Private _LabelR As String
        Public Property LabelR() As String
            Get
                Return _LabelR
            End Get
            Set(ByVal value As String)
                _LabelR = value
            End Set
        End Property
        Private _bColorLR As Boolean
        Public Property bColorLR() As Boolean
            Get
                Return _bColorLR
            End Get
            Set(ByVal value As Boolean)
                _bColorLR = value
            End Set
        End Property
        Private _KingakuR As Long
        Public Property KingakuR() As Long
            Get
                Return _KingakuR
            End Get
            Set(ByVal value As Long)
                _KingakuR = value
            End Set
        End Property
        Private _bColorKR As Boolean
        Public Property bColorKR() As Boolean
            Get
                Return _bColorKR
            End Get
            Set(ByVal value As Boolean)
                _bColorKR = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' One row of the contract grid. The value arrives already formatted as text, and the flag is
    ''' computed by SetDsp.
    ''' </summary>
    Private Class KeiyakuDspItems
        Public Sub New(ByVal p_strKeiyakuLabel As String, ByVal p_strKeiyakuValue As String, ByVal bColor As Boolean)
            _KeiyakuLabel = p_strKeiyakuLabel
            _KeiyakuValue = p_strKeiyakuValue
            _bColor = bColor
        End Sub
        Private _KeiyakuLabel As String
        Public Property KeiyakuLabel() As String
            Get
                Return _KeiyakuLabel
            End Get
            Set(ByVal value As String)
                _KeiyakuLabel = value
            End Set
        End Property
        Private _KeiyakuValue As String
        Public Property KeiyakuValue() As String
            Get
                Return _KeiyakuValue
            End Get
            Set(ByVal value As String)
                _KeiyakuValue = value
            End Set
        End Property
        Private _bColor As Boolean
        Public Property bColor() As Boolean
            Get
                Return _bColor
            End Get
            Set(ByVal value As Boolean)
                _bColor = value
            End Set
        End Property
    End Class
#End Region
End Class
