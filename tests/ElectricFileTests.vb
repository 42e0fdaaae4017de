Imports System.IO
Imports System.Text
Imports DALLAVIK
Imports DALLAVIK.CkrCmn.KrsEnm
Imports DALLAVIK.ElrezoElectricFile
Imports Xunit

''' <summary>
''' Job 17: electronic file attachments of vouchers (ElrezoElectricFile), on the server side: the
''' accounting database's host is this machine.
''' </summary>
Public Class ElectricFileTests

    ''' <summary>
    ''' Also the folder name under EFile where stored files land, which is why the test paths join
    ''' db.Folder, EFile and this constant.
    ''' </summary>
    Private Const STR_INSTANCE As String = "SQLEXPRESS"

    Private Shared Function NewDatabase() As TestDatabase
        Dim db As New TestDatabase
        ' Set only after TestDatabase is built, so these are the values the attachment code sees
        ' for the rest of the test.
        ELREZOConnectionInfo.HostNameKei = Environment.MachineName
        ELREZOConnectionInfo.InstanceNameKei = STR_INSTANCE
        Return db
    End Function

    ''' <summary>A voucher row with the columns the attachment code reads and writes.</summary>
    Private Shared Function NewRow(ParamArray keys As Object()) As DataRow
        ' Each column exists both plain and with a "1" suffix. The same row then serves calls
        ' without a slot and calls for slot 1. Object columns let the asserts compare boxed
        ' Integers and enum values directly.
        Dim dt As New DataTable
        For Each name As String In {"月数", "伝票日付", "伝票No", "工事コード", "契約No", "契約日", "電子ファイルINFO", "電子ファイルDATE",
                                    "電子ファイルフラグ", "電子ファイル削除フラグ", "電子ファイルID", "電子ファイル名", "電子ファイルSTATE",
                                    "電子ファイルTEMP", "電子ファイル有無"}
            dt.Columns.Add(name, GetType(Object))
            dt.Columns.Add(name & "1", GetType(Object))
        Next
        Dim dr As DataRow = dt.NewRow()
        ' Arguments are name/value pairs, so keys must have an even length. For example ("月数", 13)
        ' sets 月数 to 13.
        For i As Integer = 0 To keys.Length - 1 Step 2
            dr(CStr(keys(i))) = keys(i + 1)
        Next
        Return dr
    End Function

    ''' <summary>A file picked by the user, as the save dialog stages it.</summary>
    Private Shared Sub Stage(db As TestDatabase, kbn As Integer, tempName As String)
        ' The subfolder is the kind number padded to two digits: 40 gives "40". Stage creates no
        ' folders, so CreateDensiFileDirectory must run first or the write fails.
        File.WriteAllText(Path.Combine(db.Folder, "EFile Temp", kbn.ToString("00"), tempName), "receipt")
    End Sub

    ''' <summary>A file already stored by an earlier session.</summary>
    Private Shared Sub PutStoredFile(db As TestDatabase, fileName As String)
        ' Creates the store folder itself, because it runs before the attachment object or its
        ' folders exist.
        Dim folder As String = Path.Combine(db.Folder, "EFile", STR_INSTANCE)
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, fileName), "receipt")
    End Sub

    <Fact>
    Public Sub AFileIsStoredFoundReplacedAndLogged()
        Using db = NewDatabase()
            Dim store As String = Path.Combine(db.Folder, "EFile", STR_INSTANCE)
            ' The stored name is built as ID 2, then 1 for closing month 13, the voucher date, the
            ' same 40 as the staging folder, the voucher No padded to eight digits, and the staged
            ' file's extension.
            Dim stored As String = Path.Combine(store, "2-1-20240410-40-00000005.pdf")
            Dim ef As New ElrezoElectricFile(KRS_DATKBN.SHIIRE) With {.ID = 2}
            Assert.True(ef.CreateDensiFileDirectory())

            ' stored under the signed-on ID, closing month 13 as 1
            Stage(db, 40, "00000001.pdf")
            Dim dr As DataRow = NewRow("月数", 13, "伝票日付", 20240410, "伝票No", 5, "電子ファイルTEMP", "00000001.pdf")
            ' Add marks the row so that UpdateEFile copies the staged file into the store.
            ef.SetDataRowEFileState(dr, ENM_EFILE_STATE.Add)
            Assert.True(ef.UpdateEFile(dr))
            Assert.Equal("receipt", File.ReadAllText(stored))

            ' found again when the voucher is loaded
            ef.RefreshEFileList()
            ef.SetInitialEfileInfo(dr)
            Assert.Equal("2-1-20240410-40-00000005.pdf", dr("電子ファイル名"))
            Assert.Equal(ENM_EFILE_STATE.Initial, dr("電子ファイルSTATE"))
            Assert.Equal(2, dr("電子ファイルID"))
            Assert.Equal(Date.Today.ToString("yyyyMMdd"), dr("電子ファイルDATE"))

            ' another file picked for the voucher replaces it
            File.WriteAllText(Path.Combine(db.Folder, "EFile Temp", "40", "00000002.pdf"), "new receipt")
            dr("電子ファイルTEMP") = "00000002.pdf"
            ef.SetDataRowEFileState(dr, ENM_EFILE_STATE.Modify)
            ' A replacement with the same extension overwrites the stored file in place under the
            ' same name.
            Assert.True(ef.UpdateEFile(dr))
            Assert.Equal("new receipt", File.ReadAllText(stored))

            ' a file of another type takes the stored one's place
            Stage(db, 40, "00000003.xlsx")
            dr("電子ファイルTEMP") = "00000003.xlsx"
            ' The state is still Modify. The new extension makes the old .pdf disappear and an
            ' .xlsx appear with the same base name.
            Assert.True(ef.UpdateEFile(dr))
            Assert.False(File.Exists(stored))
            Assert.True(File.Exists(Path.ChangeExtension(stored, ".xlsx")))

            ' every step is logged, after a header, once written out
            ef.WriteLogfile()
            Dim lines As String() = File.ReadAllLines(Path.Combine(store, "Log", "EFilelog.log"), Encoding.GetEncoding("Shift-JIS"))
            Assert.Equal(5, lines.Length)
            Assert.StartsWith("年月日,", lines(0))
            Assert.Contains(",2,server,", lines(1))
            Assert.Contains("KPK1000,追加,ユーザー操作による新規追加", lines(1))
            Assert.Contains("追加,登録済みファイル変更によるファイル追加", lines(2))
            Assert.Contains("削除,登録済みファイル変更による削除," & stored, lines(4))
        End Using
    End Sub

    <Fact>
    Public Sub AStoredFileIsRenamedRepickedAndDeleted()
        Using db = NewDatabase()
            Dim store As String = Path.Combine(db.Folder, "EFile", STR_INSTANCE)
            ' Month 1 puts 0 in the second part of the name, where month 13 put 1.
            Dim oldPath As String = Path.Combine(store, "2-0-20240410-40-00000005.pdf")
            Dim newPath As String = Path.Combine(store, "2-0-20240412-40-00000005.pdf")
            PutStoredFile(db, Path.GetFileName(oldPath))
            Dim ef As New ElrezoElectricFile(KRS_DATKBN.SHIIRE) With {.ID = 2}
            Assert.True(ef.CreateDensiFileDirectory())

            ' the voucher's date changes: the stored file takes the new name
            Dim dr As DataRow = NewRow("月数", 1, "伝票日付", 20240412, "伝票No", 5, "電子ファイル名", Path.GetFileName(oldPath))
            ef.SetDataRowEFileState(dr, ENM_EFILE_STATE.Modify)
            ' Modify with no staged file only renames the file to the new date. It logs an add of
            ' the new path, then a delete of the old one.
            Assert.True(ef.UpdateEFile(dr))
            Assert.False(File.Exists(oldPath))
            Assert.Equal("receipt", File.ReadAllText(newPath))

            ' deleted, then a new file of the same type picked: it replaces the stored one
            File.WriteAllText(Path.Combine(db.Folder, "EFile Temp", "40", "00000001.pdf"), "new receipt")
            dr("電子ファイル名") = Path.GetFileName(newPath)
            dr("電子ファイルTEMP") = "00000001.pdf"
            ' ModifyAndDelete with a staged file of the same type overwrites the stored file and
            ' logs a single add.
            ef.SetDataRowEFileState(dr, ENM_EFILE_STATE.ModifyAndDelete)
            Assert.True(ef.UpdateEFile(dr))
            Assert.Equal("new receipt", File.ReadAllText(newPath))

            ' deleted
            ef.SetDataRowEFileState(dr, ENM_EFILE_STATE.Delete)
            Assert.True(ef.UpdateEFile(dr))
            Assert.False(File.Exists(newPath))

            ef.WriteLogfile()
            Dim lines As String() = File.ReadAllLines(Path.Combine(store, "Log", "EFilelog.log"), Encoding.GetEncoding("Shift-JIS"))
            ' Header, the rename's two entries, the overwrite's one and the delete's one make
            ' five.
            Assert.Equal(5, lines.Length)
            Assert.Contains("追加,明細日付変更によるファイル追加," & newPath, lines(1))
            Assert.Contains("削除,明細日付変更によるファイル削除," & oldPath, lines(2))
            Assert.Contains("追加,登録済みファイル変更によるファイル追加," & newPath, lines(3))
            Assert.Contains("削除,ユーザー操作による削除," & newPath, lines(4))
        End Using
    End Sub

    <Fact>
    Public Sub AFileOfAnotherOwnerKeepsTheSignedOnID()
        Using db = NewDatabase()
            ' The file is placed before the object is built, and no RefreshEFileList call is
            ' needed for it to be found.
            PutStoredFile(db, "3-0-20240410-40-00000005.pdf")
            Dim ef As New ElrezoElectricFile(KRS_DATKBN.SHIIRE) With {.ID = 1}
            Dim dr As DataRow = NewRow("月数", 1, "伝票日付", 20240410, "伝票No", 5)

            ef.SetInitialEfileInfo(dr)
            ef.SetInitialEfileExists(dr)

            ' The row takes the owner's ID 3 from the file name, while the object keeps its
            ' signed-on ID 1.
            Assert.Equal(3, dr("電子ファイルID"))
            Assert.Equal("有", dr("電子ファイル有無"))
            Assert.Equal(1, ef.ID)
        End Using
    End Sub

    <Fact>
    Public Sub RowsWithoutAStoredFileAreCleared()
        Using db = NewDatabase()
            Dim ef As New ElrezoElectricFile(KRS_DATKBN.SHIIRE) With {.ID = 2}
            ' No stored file matches month 1, 20240410, No 5. The stale name is therefore cleared,
            ' the ID set to 0 and the state set to None.
            Dim dr As DataRow = NewRow("月数", 1, "伝票日付", 20240410, "伝票No", 5, "電子ファイル名", "old.pdf")

            ef.SetInitialEfileInfo(dr)

            Assert.Equal(ENM_EFILE_STATE.None, dr("電子ファイルSTATE"))
            Assert.Equal(0, dr("電子ファイルID"))
            Assert.Equal("", dr("電子ファイル名"))
            ' rows with nothing to do report False
            Assert.False(ef.UpdateEFile(dr))
        End Using
    End Sub

    <Fact>
    Public Sub SetInitialEfileExistsMarksTransferVouchersWithAFile()
        Using db = NewDatabase()
            ' The name carries ID 1, kind 50 and number 00000007, so only the row with voucher No
            ' 7 matches.
            PutStoredFile(db, "1-0-20240410-50-00000007.pdf")
            Dim ef As New ElrezoElectricFile(KRS_DATKBN.FURIKAE)
            Dim withFile As DataRow = NewRow("月数", 1, "伝票日付", 20240410, "伝票No", 7)
            Dim without As DataRow = NewRow("月数", 1, "伝票日付", 20240410, "伝票No", 8)

            ef.SetInitialEfileExists(withFile)
            ef.SetInitialEfileExists(without)

            Assert.Equal("有", withFile("電子ファイル有無"))
            Assert.Equal(Date.Today.ToString("yyyyMMdd"), withFile("電子ファイルDATE"))
            ' SetInitialEfileExists fills only the presence mark and DATE. Unlike
            ' SetInitialEfileInfo, it leaves the state at None.
            Assert.Equal(ENM_EFILE_STATE.None, withFile("電子ファイルSTATE"))
            Assert.Equal("", without("電子ファイル有無"))
        End Using
    End Sub

    <Fact>
    Public Sub ContractFilesAreKeptBySlot()
        Using db = NewDatabase()
            ' Built from a form name rather than a voucher kind. Its staging folder is 90, and
            ' slot calls use the "1"-suffixed columns.
            Dim ef As New ElrezoElectricFile("KPK2000") With {.ID = 1}
            ef.CreateDensiFileDirectory()
            Stage(db, 90, "00000001.xlsx")
            Dim dr As DataRow = NewRow("工事コード", 100, "契約No", 2, "契約日", 20240401, "電子ファイルTEMP1", "00000001.xlsx")

            ef.SetDataRowEFileState(dr, ENM_EFILE_STATE.Add, 1)
            Assert.True(ef.UpdateEFile(dr, 1))
            ef.RefreshEFileList()
            ef.SetInitialEfileInfo(dr, 1)

            ' The name is built as ID, form, job code padded to eight digits, contract No padded
            ' to two, contract date, then the slot number.
            Assert.Equal("1-KPK2000-00000100-02-20240401-1.xlsx", dr("電子ファイル名1"))
            Assert.Equal(ENM_EFILE_STATE.Initial, dr("電子ファイルSTATE1"))
        End Using
    End Sub

End Class
