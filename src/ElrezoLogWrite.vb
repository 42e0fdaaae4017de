Imports DALLAVIK.ELREZOConnectionInfo
Imports COMLIBRARY
Imports System.Text

Public Class ElrezoLogWrite

    ''' <summary>
    ''' Records who touched a document, and when, in KF710, keyed by DateKbn, Tukisu and DenNo.
    ''' TorokuKbn selects the statement. A value of 0 inserts registration time and terminal. A
    ''' value of 1 or 2 updates only the modification time and terminal. A value of 3 inserts a row
    ''' that has only the modification columns filled in. The method uses the caller's connection
    ''' and neither opens nor closes it. It returns True whenever ExecuteNonQuery does not throw.
    ''' </summary>
    Public Function UpdateKF710(ByVal f_clsConKei As DataConnection _
                                , ByVal TorokuKbn As Integer _
                                , ByVal DateKbn As Integer _
                                , ByVal Tukisu As Integer _
                                , ByVal DenNo As Integer) As Boolean
        Dim sb As New StringBuilder
        Dim strSql As String
        Dim datNow As Date
        Dim strMachikName As String

        '------------------------------------------
        '更新チェック
        '------------------------------------------
        strSql = String.Format("Select * FROM KF710 WHERE データ区分 = {0} AND 月数 = {1} AND 伝票No = {2} ", DateKbn, Tukisu, DenNo)
        ' An update request for a key that has no row yet becomes case 3, so a row is inserted
        ' instead. For example, TorokuKbn 1 with no matching row becomes 3 and gives an INSERT
        ' with a NULL registration time. A request of 0 stays 0 whether or not a row already
        ' exists.
        If f_clsConKei.GetDataTable(strSql).Rows.Count = 0 _
                   AndAlso TorokuKbn <> 0 Then
            TorokuKbn = 3
        End If

        '現在時刻取得
        datNow = Now

        'コンピュータ名取得
        strMachikName = Environment.MachineName.ToUpper

        ' The INSERT has no column list, so the values depend on KF710's column order: the three
        ' key values, then registration time, registration terminal, modification time and
        ' modification terminal.
        Select Case TorokuKbn
            Case 0
                '追加
                With sb
                    .AppendLine("INSERT INTO ")
                    .AppendLine("KF710 ")
                    .AppendLine("VALUES( ")
                    'データ区分
                    .AppendLine(String.Format("  {0} ", DateKbn))
                    '月数
                    .AppendLine(String.Format(", {0} ", Tukisu))
                    ',伝票No
                    .AppendLine(String.Format(", {0} ", DenNo))
                    ',登録入力日時
                    .AppendLine(String.Format(", '{0}' ", datNow))
                    '登録入力端末
                    .AppendLine(String.Format(", '{0}' ", strMachikName))
                    ',修正入力日時
                    .AppendLine(", NULL ")
                    ',修正入力端末
                    .AppendLine(", '') ")
                End With
            ' The UPDATE leaves the registration columns as they were and changes only the
            ' modification time and terminal of the row matching all three keys.
            Case 1, 2
                '更新
                With sb
                    .AppendLine("UPDATE ")
                    .AppendLine("KF710 ")
                    .AppendLine("SET ")
                    '修正入力日時
                    .AppendLine(String.Format("  修正入力日時 = '{0}' ", datNow))
                    '修正入力端末
                    .AppendLine(String.Format(", 修正入力端末 = '{0}' ", strMachikName))
                    .AppendLine("WHERE ")
                    '----------------------------------------------------------------
                    'キー情報
                    '----------------------------------------------------------------
                    '  データ区分
                    .AppendLine(String.Format(" データ区分 = {0} ", DateKbn))
                    '月数
                    .AppendLine(String.Format(" AND 月数 = {0} ", Tukisu))
                    ',伝票No
                    .AppendLine(String.Format(" AND 伝票No = {0} ", DenNo))
                End With
            ' This fills in the modification columns and leaves the registration ones NULL or
            ' empty, which is the mirror image of case 0.
            Case 3
                '追加済から更新
                With sb
                    .AppendLine("INSERT INTO ")
                    .AppendLine("KF710 ")
                    .AppendLine("VALUES( ")
                    'データ区分
                    .AppendLine(String.Format("  {0} ", DateKbn))
                    '月数
                    .AppendLine(String.Format(", {0} ", Tukisu))
                    ',伝票No
                    .AppendLine(String.Format(", {0} ", DenNo))
                    ',登録入力日時
                    .AppendLine(", NULL ")
                    '登録入力端末
                    .AppendLine(", '' ")
                    ',修正入力日時
                    .AppendLine(String.Format(", '{0}' ", datNow))
                    ',修正入力端末
                    .AppendLine(String.Format(", '{0}') ", strMachikName))
                End With

        End Select

        ' A TorokuKbn outside 0 to 3, with a row already present, matches none of the cases above,
        ' so the builder stays empty.
        f_clsConKei.ExecuteNonQuery(sb.ToString)
        Return True

    End Function

End Class
