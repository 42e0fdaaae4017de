Imports System.IO
Imports DALLAVIK

''' <summary>
''' Does the host program's part for the library, against the SQL Server stand-in: builds a small
''' database of one company, sets up what CkrInit would (it cannot run here), then prints a
''' construction's status, the current processing month, a date as era text and an input-log stamp.
''' </summary>
Module Program

    Private m_strConnection As String

    Sub Main()
        Console.OutputEncoding = New Text.UTF8Encoding(False)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dallavik-example")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        m_strConnection = "Data Source=" & Path.Combine(folder, "suite.db")

        ' The company: fiscal 2024, purchases now in month 3 (June 2024), and construction 101 with a
        ' contract of 10,000,000 plus 1,000,000 tax, completed and booked provisionally in full.
        Call New COMLIBRARY.DataConnection(m_strConnection).ExecuteNonQuery(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")))
        Insert("CF000", "ID", 1, "年表示", ElrezoDefinition.ENM_YEAR_DSP.Gengou,
               "年号4年号名称", "平成", "年号4西暦変換数値", 1988, "年号4西暦日付範囲開始年月日", 19890108, "年号4西暦日付範囲終了年月日", 20190430,
               "年号5年号名称", "令和", "年号5西暦変換数値", 2018, "年号5西暦日付範囲開始年月日", 20190501, "年号5西暦日付範囲終了年月日", 20991231)
        Insert("KF02", "ID", 1, "経理現在年度", 2024, "現在月数システム4", 3)
        Insert("KF05", "処理月数", 3, "年月", 202406)
        Insert("KF10", "内部科目コード", 900, "科目名", "完成工事高", "工事要素区分", 9, "貸借区分", 2)
        Insert("KF22", "工事コード", 101, "工事名", "駅前ビル新築工事", "登録月数", 1, "未成工事取扱区分", 0)
        Insert("KF25", "工事コード", 101, "登録月数", 1, "契約No", 1, "請負金", 10000000, "消費税", 1000000)
        Insert("KF80", "工事コード", 101, "内部科目コード", 900, "借方", 0, "貸方", 10000000, "消費税", 1000000)
        Insert("KF76", "月数", 3, "貸方工事コード", 101, "貸方科目コード", 900, "貸方金額", 10000000, "貸方外税消費税", 1000000,
               "貸方内税消費税", 0, "削除ＦＬＧ", 1)

        ' What CkrInit does at start-up: one SQLite file serves every connection string.
        ELREZOConnectionInfo.ConnectionStringCom = m_strConnection
        ELREZOConnectionInfo.ConnectionStringKei = m_strConnection
        ELREZOConnectionInfo.ConnectionStringJuk = m_strConnection
        ELREZOConnectionInfo.ConnectionStringKyu = m_strConnection
        ElrezoEmsInfo.DataPath = folder & Path.DirectorySeparatorChar
        ElrezoEmsInfo.CF000 = New COMLIBRARY.DataConnection(m_strConnection).GetDataTable("SELECT * FROM CF000 WHERE ID=1")
        ElrezoEmsInfo.NengoKbn = CType(ElrezoFunc.CnvCInt(ElrezoEmsInfo.CF000.Rows(0)("年表示")), ElrezoDefinition.ENM_YEAR_DSP)

        Console.WriteLine("工事 101 {0}: {1}", ElrezoFunc.GetKojiName_KF22(101), ElrezoCmnFunc.GetKansei(3, 101))
        Console.WriteLine("処理月: {0}", ElrezoCmnFunc.GetKeiriShoriYM(True, ElrezoDefinition.ENM_SHORIYM_CTRLMODE.Siire))
        Console.WriteLine("伝票日付 20240615: {0}", ElrezoFunc.ConvertDate.ConvertDateToStringAuto(20240615, ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthAndDay))

        Dim con As New COMLIBRARY.DataConnection(m_strConnection)
        Call New ElrezoLogWrite().UpdateKF710(con, 0, 40, 3, 1)
        Dim row As DataRow = con.GetDataTable("SELECT * FROM KF710").Rows(0)
        Console.WriteLine("入力ログ: データ区分 {0} 月数 {1} 伝票No {2} 登録 {3} {4}",
                          row("データ区分"), row("月数"), row("伝票No"), row("登録入力日時"), row("登録入力端末"))
    End Sub

    ''' <summary>
    ''' Adds one row, given as column and value pairs, through the library's own table update.
    ''' </summary>
    Private Sub Insert(ByVal table As String, ParamArray columnsAndValues As Object())
        Dim columns = Enumerable.Range(0, columnsAndValues.Length \ 2).Select(Function(i) CStr(columnsAndValues(2 * i))).ToList()
        Dim con As New COMLIBRARY.DataConnection(m_strConnection)
        Dim sql As String = String.Format("SELECT {0} FROM {1}", String.Join(", ", columns), table)
        Dim dt As DataTable = con.GetTableSchema(sql, table, False)
        Dim dr As DataRow = dt.NewRow()
        For i As Integer = 0 To columns.Count - 1
            dr(columns(i)) = columnsAndValues(2 * i + 1)
        Next
        dt.Rows.Add(dr)
        con.UpdateDataTable(sql, dt)
    End Sub

End Module
