' Writes a DataTable as UTF-8 CSV, optionally preceded by a free-text criteria line and a header
' line. Callers set the name, folder, delimiter, escape and quoting properties, then call a CsvOut
' overload. Each overload feeds the Optional-parameter CsvOut, which picks the path through a save
' dialog or directly and passes it to CreateCsv. CreateCsv reports its own errors and returns
' False.
Imports System.Text
Imports COMLIBRARY
Imports System.IO
Imports System.ComponentModel

Public Class CkrCSVOutput

#Region "列挙型"
	'２０２０／０５／１４　追加　＞＞＞
	'　引用符
	Enum ENM_QUOTATION
		None = 0	'なし
		Single_ = 1	'シングル
		Double_ = 2	'ダブル
	End Enum
	'２０２０／０５／１４　追加　＜＜＜
#End Region

#Region "プロパティ"
	'CSV出力ファイル名
	Public Property IsCsvFileName As String
	'CSV出力パス　※　タグ付き2020/01/30
	Public Property IsCsvPath As String
	''' <summary>区切り文字</summary>
	Public Property IsDelimit As Char = ","
	'２０２０／０１／２３　追加　＞＞＞
	''' <summary>区切りエスケープ</summary>
	Public Property IsDelimitEscape As Char = "，"
	'２０２０／０１／２３　追加　＜＜＜


	'２０２０／０５／１４　追加　＞＞＞
	''' <summary>引用符</summary>
	Public Property IsQuotation As ENM_QUOTATION = ENM_QUOTATION.None
	'２０２０／０５／１４　追加　＜＜＜

#End Region

#Region "プロパティ"
	''' <summary>検索項目 出力フラグ　※　タグ付き2020/03/30</summary>
	Public Property IsCriteriaWriteFlg As Boolean = True
	''' <summary>見出し項目 出力フラグ　※　タグ付き2020/03/30</summary>
	Public Property IsHeaderWriteFlg As Boolean = True
	''' <summary>ファイル保存ダイアログ表示フラグ</summary>
	Public Property IsShowSaveDialog As Boolean = True

	'２０２０／０５／１４　追加　＞＞＞
	''' <summary>引用符</summary>
	Private ReadOnly Property IsQUotationString As String
		Get
			' Case Else covers numbers cast into the enum that match no member, and those values
			' get no quoting.
			Select Case IsQuotation
				Case ENM_QUOTATION.None		:	Return String.Empty
				Case ENM_QUOTATION.Single_	:	Return "'"
				Case ENM_QUOTATION.Double_	:	Return """"
				Case Else						:	Return String.Empty
			End Select
		End Get
	End Property
	'２０２０／０５／１４　追加　＜＜＜
#End Region

#Region "変数"
	Private ReadOnly Property IsEncoding As System.Text.Encoding
		Get
			Return System.Text.Encoding.GetEncoding("UTF-8")
		End Get
	End Property
#End Region

#Region "コンストラクタ"
	''' <summary>コンストラクタ</summary>
	Public Sub New()
		'初期設定
		IsCsvPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
	End Sub
#End Region

#Region "CSV書き込み"
	''' <summary>CSV書き込み</summary>
	Public Function CsvOut(ByVal DataSource As System.Data.DataTable, ByVal Criteria As StringBuilder) As Boolean
		If Criteria Is Nothing Then
			Return CsvOut(DataSource, String.Empty)
		Else
			Return CsvOut(DataSource, Criteria.ToString)
		End If
	End Function

	Public Function CsvOut(ByVal DataSource As System.Data.DataTable, ByVal Criteria As StringBuilder, ByVal HeaderText() As String) As Boolean
		If Criteria Is Nothing Then
			Return CsvOut(DataSource, String.Empty, HeaderText)
		Else
			Return CsvOut(DataSource, Criteria.ToString, HeaderText)
		End If
	End Function

	Public Function CsvOut(ByVal DataSource As System.Data.DataTable, ByVal HeaderText() As String) As Boolean
		Return CsvOut(DataSource, String.Empty, HeaderText)
	End Function

	'２０２０／０４／０１　変更　＞＞＞
	Public Function CsvOut(ByVal DataSource As System.Data.DataTable, Optional ByVal Criteria As String = "", Optional ByVal HeaderText() As String = Nothing) As Boolean
		'２０２０／０４／０１　変更　＜＜＜
		Try
			'結果
			Dim rtn As Boolean = True

			'CSV出力パス存在チェック　※　タグ付き2020/01/30
			If COMLIBRARY.ComFunc.MdlFile.IsDirExistsCreate(IsCsvPath, True, True) = False Then
				' When the folder check returns False the path is cleared, so the dialog opens at
				' its default folder and the direct branch writes a bare file name into the
				' working directory.
				IsCsvPath = ""
			End If

			'２０２０／０４／０１　追加　＞＞＞
			'ファイル保存ダイアログ表示
			If IsShowSaveDialog = True Then
				'２０２０／０４／０１　追加　＜＜＜

				Dim Dlg As New Microsoft.Win32.SaveFileDialog

				Dlg.Filter = "CSVファイル (*.csv)|*.csv"

				Dlg.InitialDirectory = IsCsvPath
				Dlg.FileName = IsCsvFileName & ".csv"

				' ShowDialog returns a nullable Boolean, and a cancel gives False, so nothing is
				' written and rtn stays True.
				If Dlg.ShowDialog() Then
					rtn = CreateCsv(Dlg.FileName, DataSource, Criteria, HeaderText)
					If rtn = True Then
						' Only the dialog path confirms success; the direct branch below writes
						' without a message.
						ElrezoMessage.IsShowMessageFileOutPut(Dlg.FileName)
					End If
				End If

			Else
				rtn = CreateCsv(Path.Combine(IsCsvPath, IsCsvFileName & ".csv"), DataSource, Criteria, HeaderText)
			End If

			' This is True also when the dialog is cancelled. It is False only when CreateCsv
			' failed or an exception was reported.
			Return rtn
		Catch ex As Exception
			ElrezoMessage.ShowErrorMessage(ex, "")
			Return False
		End Try
	End Function
#End Region

#Region "csv作成"
	'２０２０／０４／０１　変更　＞＞＞
	Private Function CreateCsv(ByVal FileName As String, ByVal DataSource As System.Data.DataTable, ByVal Criteria As String, ByVal HeaderText() As String) As Boolean
		'２０２０／０４／０１　変更　＜＜＜
		Try
			' Append is False, so an existing file is overwritten; the Using block closes and
			' flushes the writer even when a write throws.
			Using strWriter As New StreamWriter(FileName, False, IsEncoding)	'２０２０／０１／２３　変更
				'２０２０／０４／０１　追加　＞＞＞
				'CSVタイトル
				If IsCriteriaWriteFlg = True Then
					' Criteria text is written exactly as given, on its own line, without quoting
					' or delimiter escaping.
					If String.IsNullOrEmpty(Criteria) = False Then
						strWriter.Write(Criteria)
						strWriter.Write(Environment.NewLine)
					End If
				End If

				'見出し追加
				If IsHeaderWriteFlg = True Then
					Dim MidasiText As String = String.Empty
					' Without HeaderText the header comes from the column names, each quoted. With
					' HeaderText the strings are joined by the delimiter with no quoting, and
					' their count is not matched against the columns.
					If HeaderText Is Nothing Then
						For Each col As DataColumn In DataSource.Columns

							'循環処理中の列名
							strWriter.Write(AddQuotes(col.ColumnName))

							'最後の項目以外にカンマを追加
							If DataSource.Columns(DataSource.Columns.Count - 1).ColumnName <> col.ColumnName Then
								' Column names are unique within a DataTable, so this name test
								' adds the delimiter after every column but the last.
								strWriter.Write(IsDelimit)
							End If
						Next
					Else
						MidasiText = String.Join(IsDelimit, HeaderText)

						strWriter.Write(MidasiText)

					End If

					strWriter.Write(Environment.NewLine)
				End If
				'２０２０／０４／０１　追加　＜＜＜

				'データの書き込み
				For Each row As DataRow In DataSource.Rows

					' Example with delimiter ',', escape '，' and Double quoting: a String column
					' holding x,y and an Integer column holding 5 produce "x，y","5" followed by a
					' line break.
					For Each col As DataColumn In DataSource.Columns

						'循環処理中の列の値
						'２０２０／０５／１４　追加　＞＞＞
						Dim val As String = ElrezoFunc.CnvCStr(row(col.ColumnName), "")

						'文字列の場合 区切り文字を退避
						If col.DataType Is GetType(String) Then
							' Only String-typed columns have the delimiter replaced; text from
							' other column types is written without replacement.
							val = val.Replace(IsDelimit, IsDelimitEscape)
						End If
						'２０２０／０５／１４　追加　＜＜＜

						'２０２０／０５／１４　変更　＞＞＞
						strWriter.Write(AddQuotes(val))
						'２０２０／０５／１４　変更　＜＜＜

						'２０２０／０５／１４　追加　＞＞＞
						'最後の項目以外にカンマを追加
						If DataSource.Columns(DataSource.Columns.Count - 1).ColumnName <> col.ColumnName Then
							strWriter.Write(IsDelimit)
						End If
						'２０２０／０５／１４　追加　＜＜＜
					Next

					strWriter.Write(Environment.NewLine)
				Next row
			End Using

			Return True
		Catch ioEx As IO.IOException
			' An IOException, such as a file held open elsewhere, gets its own message; CsvOut
			' then returns False without showing a second message.
			ElrezoMessage.IsShowMessageCsvFileLockeProcessError(FileName)
			Return False
		Catch ex As Exception
			ElrezoMessage.ShowErrorMessage(ex, "")
			Return False
		End Try
	End Function

	'２０２０／０５／１４　追加　＞＞＞
	''' <summary>文字列を引用符で囲む</summary>
	Private Function AddQuotes(ByVal val As String) As String
		Return IsQUotationString & val & IsQUotationString
	End Function
	'２０２０／０５／１４　追加　＜＜＜

#End Region

End Class
