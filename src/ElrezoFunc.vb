' Gathers shared helpers that screens call statically: Nothing- and DBNull-tolerant conversions of
' loosely typed values, mapping between enum members and WPF radio buttons through their Tag text,
' kana normalization measured in Shift_JIS bytes, decimal rounding, date range checks that report
' through ElrezoMessage, and single-value master lookups over three connection strings. Many
' methods build on one another: KANAConvert chains StrConv, StrConv2 and Del_HanZenString, and the
' master lookups pass every scalar through CnvCStr and sometimes CnvCInt. The nested ConvertDate
' class turns yyyyMMdd integers or strings into western or era text, and its table-driven era path
' reads ElrezoEmsInfo.CF000, so those rows must be loaded first. Shared state is limited to the
' public fields STR_DEFAULT_DATE, G_Font and the kana tables; STR_DEFAULT_DATE sets both the
' earliest accepted date and the date shown as blank.
Imports System.Runtime.InteropServices
Imports System.Text
Imports COMLIBRARY.Definition
Imports Infragistics.Windows.Controls
Imports Infragistics.Windows.DataPresenter
Imports Infragistics.Windows.Editors

''' <summary>
''' 基本処理関数集
''' </summary>
''' <remarks></remarks>
Public Class ElrezoFunc

#Region " 定数定義 "
    Public Enum ENM_DOKUJI_KBN
        Teikyo = 0
        Dokuji
    End Enum
    Public Enum ENM_PRINT_FONT
        Gothic = 0
        Roman
    End Enum
#End Region

#Region " 変数"
    ''' <summary>
    ''' Upper bound for CheckDateTimeValue; as a Private Const it cannot change at run time, unlike
    ''' the lower bound below.
    ''' </summary>
    Private Const STR_MAX_DATE As String = "2099/12/31"
    ''' <summary>
    ''' Writable shared value used three ways: as the lower bound in CheckDateTimeValue, as the date
    ''' ConvertDateValue shows as blank or swaps for DBNull, and as the date it substitutes on
    ''' request. It must stay in yyyy/MM/dd form, because it is parsed with ParseExact and compared
    ''' as text with dates formatted that way.
    ''' </summary>
    Public Shared STR_DEFAULT_DATE As String = "1900/01/01"
    ''' <summary>
    ''' G_Font is a shared, writable setting that defaults to Gothic (0); any code that changes it
    ''' changes it for every later reader in the process.
    ''' </summary>
    Public Shared G_Font As ENM_PRINT_FONT = ENM_PRINT_FONT.Gothic
#End Region

#Region " 型変換 "

    ''' <summary>
    ''' Byte型変換関数
    ''' </summary>
    ''' <param name="p_object">変換前値</param>
    ''' <param name="p_default">デフォルト値(0)</param>
    ''' <returns>変換後値</returns>
    ''' <remarks></remarks>
    Public Shared Function CnvCByte(ByVal p_object As Object, Optional ByVal p_default As Byte = 0) As Byte

        ' IsNothing is tested first so the later ToString call never runs on Nothing; values
        ' failing any check, such as DBNull, "abc" or "", return p_default. A number outside 0 to
        ' 255, such as 300, passes the checks, and CByte then throws OverflowException.
        If IsNothing(p_object) OrElse
            IsDBNull(p_object) OrElse
            Not IsNumeric(p_object) OrElse
            String.IsNullOrWhiteSpace(p_object.ToString()) Then

            Return p_default
        End If

        Return CByte(p_object)

    End Function

    ''' <summary>
    ''' Short型変換関数
    ''' </summary>
    ''' <param name="p_object">変換前値</param>
    ''' <param name="p_default">デフォルト値(0)</param>
    ''' <returns>変換後値</returns>
    ''' <remarks></remarks>
    Public Shared Function CnvCShort(ByVal p_object As Object, Optional ByVal p_default As Short = 0) As Short

        ' Same guard as CnvCByte; numbers outside the Short range, such as 40000, still pass it
        ' and make CShort throw OverflowException.
        If IsNothing(p_object) OrElse
            IsDBNull(p_object) OrElse
            Not IsNumeric(p_object) OrElse
            String.IsNullOrWhiteSpace(p_object.ToString()) Then

            Return p_default
        End If

        Return CShort(p_object)

    End Function

    ''' <summary>
    ''' Int型変換関数
    ''' </summary>
    ''' <param name="p_object">変換前値</param>
    ''' <param name="p_default">デフォルト値(0)</param>
    ''' <returns>変換後値</returns>
    ''' <remarks></remarks>
    Public Shared Function CnvCInt(ByVal p_object As Object, Optional ByVal p_default As Integer = 0) As Integer

        If IsNothing(p_object) OrElse
            IsDBNull(p_object) OrElse
            Not IsNumeric(p_object) OrElse
            String.IsNullOrWhiteSpace(p_object.ToString()) Then

            Return p_default
        End If

        ' CInt rounds fractions to the nearest even integer, so "2.5" returns 2 and "3.5" returns
        ' 4.
        Return CInt(p_object)

    End Function

    ''' <summary>
    ''' Long型変換関数
    ''' </summary>
    ''' <param name="p_object">変換前値</param>
    ''' <param name="p_default">デフォルト値(0)</param>
    ''' <returns>変換後値</returns>
    ''' <remarks></remarks>
    Public Shared Function CnvCLng(ByVal p_object As Object, Optional ByVal p_default As Integer = 0) As Long

        If IsNothing(p_object) OrElse
            IsDBNull(p_object) OrElse
            Not IsNumeric(p_object) OrElse
            String.IsNullOrWhiteSpace(p_object.ToString()) Then

            ' p_default is declared Integer and widened to Long here, so a default beyond the
            ' Integer range cannot be passed.
            Return p_default
        End If

        Return CLng(p_object)

    End Function

    ''' <summary>
    ''' Decimal型変換関数
    ''' </summary>
    ''' <param name="p_object">変換前値</param>
    ''' <param name="p_default">デフォルト値(0)</param>
    ''' <returns>変換後値</returns>
    ''' <remarks></remarks>
    Public Shared Function CnvCDec(ByVal p_object As Object, Optional ByVal p_default As Integer = 0) As Decimal

        If IsNothing(p_object) OrElse
           IsDBNull(p_object) OrElse
           Not IsNumeric(p_object) OrElse
           String.IsNullOrWhiteSpace(p_object.ToString()) Then

            ' The default is also an Integer here, so it widens to a whole-number Decimal; a
            ' fractional default cannot be given.
            Return p_default
        End If

        Return CDec(p_object)

    End Function

    ''' <summary>
    ''' String型変換関数
    ''' </summary>
    ''' <param name="p_object">変換前値</param>
    ''' <param name="p_default">デフォルト値(空文字)</param>
    ''' <returns>変換後値</returns>
    ''' <remarks></remarks>
    Public Shared Function CnvCStr(ByVal p_object As Object, Optional ByVal p_default As String = "") As String

        ' Unlike the numeric converters, only null-or-empty text falls back to p_default;
        ' whitespace such as "  " is returned unchanged.
        If IsNothing(p_object) OrElse
           IsDBNull(p_object) OrElse
           String.IsNullOrEmpty(p_object.ToString()) Then

            Return p_default
        End If

        Return CStr(p_object)

    End Function

    ''' <summary>
    ''' 数値列挙用Enum値変換
    ''' </summary>
    ''' <typeparam name="EnumType">変換対象Enum名(ジェネリクス)</typeparam>
    ''' <param name="p_obj">変換対象オブジェクト値</param>
    ''' <param name="p_default">デフォルト値</param>
    ''' <returns>変換後Enum定数値</returns>
    ''' <remarks>変換元が値の範囲内であればEnum値を返す。範囲外の場合にデフォルト値を返す。</remarks>
    Public Shared Function CnvEnumValue(Of EnumType)(ByVal p_obj As Object, ByVal p_default As EnumType) As EnumType

        ' Any input CnvCInt cannot read becomes 0, so for ENM_DOKUJI_KBN the input "x" returns
        ' Teikyo rather than p_default; only numbers naming no member, such as 5, give p_default.
        ' Enum.IsDefined expects the value to match the enum's underlying type, so EnumType should
        ' be Integer-based.
        If [Enum].IsDefined(GetType(EnumType), CnvCInt(p_obj)) Then
            Return DirectCast([Enum].ToObject(GetType(EnumType), CnvCInt(p_obj)), EnumType)
        Else
            Return p_default
        End If

    End Function

#End Region

    ''' <summary>
    ''' 文字列→日付変換
    ''' </summary>
    ''' <param name="p_strPar">対象文字</param>
    ''' <param name="p_strFormat">対象フォーマット</param>
    ''' <returns>変換後日付</returns>
    ''' <remarks></remarks>
    Public Shared Function CnvDateToStr(ByVal p_strPar As String, Optional ByVal p_strFormat As String = "yyyy/MM/dd") As Date

        ' ParseExact needs the whole string to match the format, so "20240401" with the default
        ' "yyyy/MM/dd" throws FormatException; the invariant culture keeps "/" a plain slash
        ' whatever the user's settings.
        Return Date.ParseExact(p_strPar, p_strFormat, System.Globalization.CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' ラジオボタンEnum変換
    ''' </summary>
    ''' <param name="items">対象コントローラ</param>
    ''' <param name="type">対象Enum型</param>
    ''' <returns>ラジオボタンに割り当てられたEnumの値</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertRadioValueToENUM(ByVal items As Windows.Controls.UIElementCollection, ByVal type As Type) As Object

        ' Takes the first value Enum.GetValues yields, ordered by underlying value, as the
        ' fallback, so for a non-empty enum the result is a member even when no radio is checked.
        Dim result As Object = Nothing
        Dim isInit As Boolean = False
        '初期値取得
        For Each val As Object In [Enum].GetValues(type)
            If Not isInit Then
                result = val
                Exit For
            End If
        Next

        ' The For Each casts every child to Control, so a panel holding a non-Control element such
        ' as a TextBlock throws InvalidCastException; a checked radio also needs a Tag and a
        ' non-null IsChecked.
        For Each item As Windows.Controls.Control In items
            Dim radio As Windows.Controls.RadioButton = TryCast(item, Windows.Controls.RadioButton)
            If Not radio Is Nothing Then
                If radio.IsChecked.Value Then
                    For Each val As Object In [Enum].GetValues(type)
                        ' Matching compares the member name with the Tag text, case-sensitively;
                        ' if several radios are checked, the last one in child order wins.
                        If [Enum].GetName(type, val) = radio.Tag.ToString() Then
                            result = val
                        End If
                    Next
                End If
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' ラジオボタンEnum変換
    ''' </summary>
    ''' <param name="panel">対象コントローラ</param>
    ''' <param name="type">対象Enum型</param>
    ''' <returns>ラジオボタンに割り当てられたEnumの値</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertRadioValueToENUM(ByVal panel As Object, ByVal type As Type) As Object

        Dim result As Object = Nothing
        ' Only StackPanel, DockPanel and WrapPanel are searched, and only their direct children;
        ' any other container, or radios nested deeper, leave the result Nothing.
        Dim stackPanel As Windows.Controls.StackPanel = TryCast(panel, Windows.Controls.StackPanel)

        If Not stackPanel Is Nothing Then
            result = ConvertRadioValueToENUM(stackPanel.Children, type)
        Else
            Dim dockPanel As Windows.Controls.DockPanel = TryCast(panel, Windows.Controls.DockPanel)
            If Not dockPanel Is Nothing Then
                result = ConvertRadioValueToENUM(dockPanel.Children, type)
            Else
                Dim wrapPanel As Windows.Controls.WrapPanel = TryCast(panel, Windows.Controls.WrapPanel)
                If Not wrapPanel Is Nothing Then
                    result = ConvertRadioValueToENUM(wrapPanel.Children, type)
                End If
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' ラジオボタンEnum変換
    ''' </summary>
    ''' <typeparam name="EnumType">Enum型</typeparam>
    ''' <param name="panel">対象コントローラ</param>
    ''' <returns>ラジオボタンに割り当てられたEnumの値</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertRadioValueToENUM(Of EnumType)(ByVal panel As Object) As EnumType

        ' When the inner call returns Nothing, DirectCast yields EnumType's default, i.e. the
        ' value 0.
        Return DirectCast(ConvertRadioValueToENUM(panel, GetType(EnumType)), EnumType)

    End Function

    ''' <summary>
    ''' ラジオボタンのチェック状態をセットする
    ''' </summary>
    ''' <param name="items">対象コントローラ</param>
    ''' <param name="type">対象Enum型</param>
    ''' <param name="value">チェック対象の値</param>
    ''' <remarks></remarks>
    Public Shared Sub IsCheckedEnumValue(ByVal items As Windows.Controls.UIElementCollection, ByVal type As Type, ByVal value As Integer)

        Dim target As String = String.Empty
        ' A value that names no member leaves target empty, which unchecks every radio whose Tag
        ' text is not empty.
        If [Enum].IsDefined(type, value) Then
            target = [Enum].GetName(type, value)
        End If

        For Each item As Windows.Controls.Control In items
            Dim radio As Windows.Controls.RadioButton = TryCast(item, Windows.Controls.RadioButton)
            If Not radio Is Nothing Then
                ' Each radio is set explicitly, not only the match, so a previous selection is
                ' cleared even when radios are not grouped.
                radio.IsChecked = (radio.Tag.ToString() = target)
            End If
        Next

    End Sub

    ''' <summary>
    ''' ラジオボタンのチェック状態をセットする
    ''' </summary>
    ''' <param name="panel">対象コントローラ</param>
    ''' <param name="type">対象Enum型</param>
    ''' <param name="value">チェック対象の値</param>
    ''' <remarks></remarks>
    Public Shared Sub IsCheckedEnumValue(ByVal panel As Object, ByVal type As Type, ByVal value As Integer)

        ' Dispatches on the same three panel types as ConvertRadioValueToENUM; any other object is
        ' ignored without error.
        Dim stackPanel As Windows.Controls.StackPanel = TryCast(panel, Windows.Controls.StackPanel)
        If Not stackPanel Is Nothing Then
            IsCheckedEnumValue(stackPanel.Children, type, value)
        Else
            Dim dockPanel As Windows.Controls.DockPanel = TryCast(panel, Windows.Controls.DockPanel)
            If Not dockPanel Is Nothing Then
                IsCheckedEnumValue(dockPanel.Children, type, value)
            Else
                Dim wrapPanel As Windows.Controls.WrapPanel = TryCast(panel, Windows.Controls.WrapPanel)
                If Not wrapPanel Is Nothing Then
                    IsCheckedEnumValue(wrapPanel.Children, type, value)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' 文字列（全角）をよみ（大文字・半角カナ）に変換する
    ''' </summary>
    ''' <param name="strKana">かな文字列</param>
    ''' <returns>文字列(よみ)</returns>
    ''' <remarks></remarks>
    Public Shared Function KANAConvert(ByVal strKana As String) As String

        Dim strTmp As String = String.Empty

        ' Nothing or empty input returns an empty string before any conversion runs.
        If String.IsNullOrEmpty(strKana) Then
            Return strTmp
        End If

        ' Steps run in a fixed order: upper-case Latin, hiragana to katakana, full-width to
        ' half-width, small half-width kana to large, then removal of every character still two
        ' bytes in Shift_JIS. StrConv2 must follow the Narrow step because its tables hold
        ' half-width kana. Example: "ちょっと" becomes "チョット", then "ﾁｮｯﾄ", then "ﾁﾖﾂﾄ"; kanji survive
        ' Narrow unchanged and are dropped by the last step.
        strTmp = strKana.ToUpper()
        strTmp = StrConv(strTmp, VbStrConv.Katakana)
        strTmp = StrConv(strTmp, VbStrConv.Narrow)
        strTmp = StrConv2(strTmp, ChangeType.StoLKanaHerf)
        strTmp = Del_HanZenString(strTmp, 1)

        Return strTmp

    End Function

#Region " 文字列変換 "

    ''' <summary>
    ''' 大文字と小文字の文字を入れ替える関数の処理内容を定数化
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ChangeType
        ''' <summary>
        ''' StoL values enlarge small kana and LtoS values shrink large ones; the KanaHerf values
        ''' use the half-width katakana tables, the others the full-width katakana or hiragana
        ''' tables, and SmallToLarge and LargeToSmall apply all three at once.
        ''' </summary>
        StoLKanaHerf
        StoLKataKana
        StoLHiraGana
        LtoSKanaHerf
        LtoSKataKana
        LtoSHiraGana
        SmallToLarge
        LargeToSmall
    End Enum

    ''' <summary>
    ''' Parallel tables: each entry in a SMALL table pairs with the same index in its LARGE table,
    ''' so index 0 pairs ｯ with ﾂ. All six hold nine entries, which the conversion loops rely on;
    ''' being public and writable, a change to one affects every caller.
    ''' </summary>
    Public Shared KATAKANA_H_SMALL As String() = {"ｯ", "ｧ", "ｨ", "ｩ", "ｪ", "ｫ", "ｬ", "ｭ", "ｮ"}
    Public Shared KATAKANA_SMALL As String() = {"ッ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ャ", "ュ", "ョ"}
    Public Shared HIRAGANA_SMALL As String() = {"っ", "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "ゃ", "ゅ", "ょ"}
    Public Shared KATAKANA_H_LARGE As String() = {"ﾂ", "ｱ", "ｲ", "ｳ", "ｴ", "ｵ", "ﾔ", "ﾕ", "ﾖ"}
    Public Shared KATAKANA_LARGE As String() = {"ツ", "ア", "イ", "ウ", "エ", "オ", "ヤ", "ユ", "ヨ"}
    Public Shared HIRAGANA_LARGE As String() = {"つ", "あ", "い", "う", "え", "お", "や", "ゆ", "よ"}

    ''' <summary>
    ''' 文字列の小文字と大文字を入れ替える関数（改良版）
    ''' </summary>
    ''' <param name="str">入れ替え元の文字列</param>
    ''' <param name="Conversion">変換種別</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Shared Function StrConv2(ByVal str As String, ByVal Conversion As ChangeType) As String
        'StringBuilderクラスの新しいインスタンスを作成
        Dim sbBuilder As New StringBuilder()
        '処理ごとに文字列を変換する。
        Select Case Conversion
            ' Each case appends the result of one replacement pass, so the builder only carries
            ' that single string through to ToString.
            Case ChangeType.StoLKanaHerf
                sbBuilder.Append(ChangeString(str, KATAKANA_H_SMALL, KATAKANA_H_LARGE))
            Case ChangeType.StoLKataKana
                sbBuilder.Append(ChangeString(str, KATAKANA_SMALL, KATAKANA_LARGE))
            Case ChangeType.StoLHiraGana
                sbBuilder.Append(ChangeString(str, HIRAGANA_SMALL, HIRAGANA_LARGE))
            Case ChangeType.LtoSKanaHerf
                sbBuilder.Append(ChangeString(str, KATAKANA_H_LARGE, KATAKANA_H_SMALL))
            Case ChangeType.LtoSKataKana
                sbBuilder.Append(ChangeString(str, KATAKANA_LARGE, KATAKANA_SMALL))
            Case ChangeType.LtoSHiraGana
                sbBuilder.Append(ChangeString(str, HIRAGANA_LARGE, HIRAGANA_SMALL))
            Case ChangeType.SmallToLarge
                sbBuilder.Append(ChangeSmallToLarge(str))
            Case ChangeType.LargeToSmall
                sbBuilder.Append(ChangeLargeToSmall(str))
            Case Else
                ' A value outside the enum, such as CType(99, ChangeType), lands here and returns
                ' an empty string rather than the input.
                sbBuilder.Length = 0
        End Select
        '変換された値を返す。
        Return sbBuilder.ToString()
    End Function

    ''' <summary>
    ''' 文字列中の指定文字を対応する文字に置き換える関数
    ''' </summary>
    ''' <param name="str">入れ替え元の文字列</param>
    ''' <param name="oldStrings">置換前の文字一覧</param>
    ''' <param name="newStrings">置換後の文字一覧</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Shared Function ChangeString(ByVal str As String, ByVal oldStrings As String(), ByVal newStrings As String()) As String

        Dim sbBuilder As New StringBuilder()

        sbBuilder.Append(str)

        ' Pairs are matched by index, so newStrings must be at least as long as oldStrings; each
        ' pass replaces every occurrence before the next pair runs. The small and large tables
        ' share no characters, so pass order does not change the result.
        For s As Integer = 0 To oldStrings.GetLength(0) - 1
            sbBuilder = sbBuilder.Replace(oldStrings(s), newStrings(s))
        Next s

        Return sbBuilder.ToString()

    End Function

    ''' <summary>
    ''' 文字列中の小文字を大文字に変換する関数
    ''' </summary>
    ''' <param name="str">入れ替え元の文字列</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Shared Function ChangeSmallToLarge(ByVal str As String) As String

        Dim sbBuilder As New StringBuilder()

        sbBuilder.Append(str)

        ' Runs the half-width, full-width katakana and hiragana pairs in turn, so mixed text such
        ' as "ｯッっ" becomes "ﾂツつ" in one call.
        For s As Integer = 0 To KATAKANA_H_SMALL.GetLength(0) - 1
            sbBuilder = sbBuilder.Replace(KATAKANA_H_SMALL(s), KATAKANA_H_LARGE(s))
        Next s

        For s As Integer = 0 To KATAKANA_SMALL.GetLength(0) - 1
            sbBuilder = sbBuilder.Replace(KATAKANA_SMALL(s), KATAKANA_LARGE(s))
        Next s

        For s As Integer = 0 To HIRAGANA_SMALL.GetLength(0) - 1
            sbBuilder = sbBuilder.Replace(HIRAGANA_SMALL(s), HIRAGANA_LARGE(s))
        Next s

        Return sbBuilder.ToString()

    End Function

    ''' <summary>
    ''' 文字列中の大文字を小文字に変換する関数
    ''' </summary>
    ''' <param name="str">入れ替え元の文字列</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Shared Function ChangeLargeToSmall(ByVal str As String) As String

        Dim sbBuilder As New StringBuilder()

        sbBuilder.Append(str)

        ' The loop bound comes from the SMALL table while the LARGE one is indexed, which holds
        ' because both have nine entries. The mapping ignores context, so "アイ" becomes "ァィ".
        For s As Integer = 0 To KATAKANA_H_SMALL.GetLength(0) - 1
            sbBuilder = sbBuilder.Replace(KATAKANA_H_LARGE(s), KATAKANA_H_SMALL(s))
        Next s

        For s As Integer = 0 To KATAKANA_SMALL.GetLength(0) - 1
            sbBuilder = sbBuilder.Replace(KATAKANA_LARGE(s), KATAKANA_SMALL(s))
        Next s

        For s As Integer = 0 To HIRAGANA_SMALL.GetLength(0) - 1
            sbBuilder = sbBuilder.Replace(HIRAGANA_LARGE(s), HIRAGANA_SMALL(s))
        Next s

        Return sbBuilder.ToString()

    End Function

    ''' <summary>
    ''' 全半角チェック関数
    ''' </summary>
    ''' <param name="PIstrChkstr">対象文字列</param>
    ''' <param name="PIintChktype">[0]:半角 [1]:全角</param>
    ''' <returns>戻り値　[0]:指定型無 [>0]:位置</returns>
    ''' <remarks></remarks>
    Public Shared Function Chk_HanZenString(ByVal PIstrChkstr As String, ByVal PIintChktype As Integer) As Integer

        Dim enc As System.Text.Encoding
        Dim intResult As Integer
        Dim intLen As Integer
        Dim w_str As String
        Dim s As Integer

        ' A character counts as half-width when Shift_JIS encodes it in one byte; characters
        ' Shift_JIS lacks are encoded as the replacement "?" and so also count as one byte.
        enc = System.Text.Encoding.GetEncoding("Shift_JIS")
        intResult = 0

        ' PIstrChkstr must not be Nothing, since Length is read directly; an empty string skips
        ' the loop and returns 0.
        intLen = PIstrChkstr.Length

        ' Positions are 1-based to match Mid, which leaves 0 free to mean none found: for "AあB",
        ' type 1 returns 2 and type 0 returns 1, while "ああ" with type 0 returns 0.
        s = 1
        Do While s <= intLen
            w_str = Mid(PIstrChkstr, s, 1)
            If enc.GetByteCount(w_str) = 1 Then
                If PIintChktype = 0 Then
                    intResult = s
                    Exit Do
                End If
            Else
                If PIintChktype = 1 Then
                    intResult = s
                    Exit Do
                End If
            End If
            s = s + 1
        Loop

        Return intResult

    End Function

    ''' <summary>
    ''' 文字列より指定された文字を削除
    ''' </summary>
    ''' <param name="PIstrChkstr">対象文字列</param>
    ''' <param name="PIintChktype">PIntype 0:半角削除  1:全角削除</param>
    ''' <returns>削除後の文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function Del_HanZenString(ByVal PIstrChkstr As String, ByVal PIintChktype As Integer) As String

        Dim enc As System.Text.Encoding
        Dim intLen As Integer
        Dim s As Integer
        Dim w_str As String

        enc = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim OutVal As String = ""
        ' OutVal shrinks as characters are removed while PIstrChkstr is read unchanged, so two
        ' indexes advance together: s is the 1-based position in the original, intPos the 0-based
        ' position in OutVal.
        OutVal = PIstrChkstr
        intLen = PIstrChkstr.Length

        s = 1
        Dim intPos As Integer = 0
        Do While s <= intLen
            w_str = Mid(PIstrChkstr, s, 1)
            If enc.GetByteCount(w_str) = 1 Then
                If PIintChktype = 0 Then
                    OutVal = OutVal.Remove(intPos, 1)
                    ' Stepping intPos back cancels the increment below, keeping it on the
                    ' character that slid into the removed slot. Trace for "AあB", type 0: 'A' is
                    ' removed at 0 (intPos stays 0), 'あ' is kept (intPos 1), 'B' is removed at 1,
                    ' leaving "あ".
                    intPos = intPos - 1
                End If
            Else
                If PIintChktype = 1 Then
                    OutVal = OutVal.Remove(intPos, 1)
                    intPos = intPos - 1
                End If
            End If

            s = s + 1
            intPos = intPos + 1

        Loop

        Return OutVal

    End Function

    ''' <summary>
    ''' Counts Shift_JIS bytes: ASCII and half-width kana take one, full-width characters two, so
    ''' LenB("ｱA") is 2 and so is LenB("あ"). Nothing makes GetByteCount throw ArgumentNullException.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

#End Region

    ''' <summary>
    ''' 丸め処理
    ''' </summary>
    ''' <typeparam name="TInput">入力値の型</typeparam>
    ''' <typeparam name="TOutput">出力値の型</typeparam>
    ''' <param name="p_inValue">丸め対象値</param>
    ''' <param name="p_intMode">丸めモード</param>
    ''' <param name="p_HasuShori">端数処理区分</param>
    ''' <param name="parameter">丸めパラメータ</param>
    ''' <returns>丸め結果</returns>
    ''' <remarks>引数をTDoubleに変換できる数値型またはnullに変換できる型T、定数に変換できるTDoubleに制約</remarks>
    Public Shared Function RoundEx(Of TInput, TOutput)(ByVal p_inValue As TInput _
      , ByVal p_intMode As ENM_ROUND_MODE _
      , ByVal p_HasuShori As CkrCmn.KrsEnm.KRS_HASUSHORI,
      ByVal parameter As Integer) As TOutput

        ' Rounding works on the absolute value and restores the sign afterwards, so every kind is
        ' symmetric around zero: truncation turns -1.5 into -1, not -2, and ceiling turns -1.2
        ' into -2.
        Dim areaValue As Object 'TInput型からコンバート不可能なため一旦object
        Dim roundedValue As Decimal = 0
        Dim isMinus As Boolean = False
        Dim shiftLength As Integer = 0
        Dim absoluteValue As Decimal = 0

        'マイナス判定
        areaValue = p_inValue
        ' CDec needs p_inValue convertible to Decimal; Nothing becomes 0 and returns 0, while a
        ' non-numeric string throws InvalidCastException.
        If Math.Sign(CDec(areaValue)) = -1 Then isMinus = True

        '以下マイナス判定用に絶対値取得処理を追加 2009/03/09
        absoluteValue = Math.Abs(CDec(areaValue))

        '判定は絶対値を使う 2009/03/09
        If absoluteValue <> 0 Then
            '丸める桁数
            Select Case p_intMode
                ' shiftLength is the power of ten applied before rounding. Value keeps parameter
                ' decimals: 1234.567 with parameter 2 scales to 123456.7, truncation gives 123456,
                ' and dividing back gives 1234.56. DecPoint rounds at the 10^parameter place:
                ' parameter 2 turns 1234.567 into 12.34567, which rounds to 12 and returns 1200.
                Case ENM_ROUND_MODE.Value
                    shiftLength = parameter
                Case ENM_ROUND_MODE.DecPoint
                    shiftLength = -parameter
                Case ENM_ROUND_MODE.DecPosition
                    ' DecPosition keeps parameter significant digits by subtracting the
                    ' integer-part digit count, 1 + floor(log10). For 1234.567 and parameter 3
                    ' that is 3 - 4 = -1, so 123.4567 rounds to 123 and returns 1230; for 0.0456
                    ' the count is -1, giving shift 4. Zero is kept out of this block because
                    ' Log10(0) is negative infinity, which cannot become a Decimal.
                    shiftLength = parameter - (1 + Convert.ToInt32(Math.Floor(CDec(Math.Log10(absoluteValue))))) '丸める桁の位置 - (整数部の桁数)
            End Select

            absoluteValue = absoluteValue * CType(Math.Pow(10, shiftLength), Decimal)
            ' A rounding kind not listed here leaves the scaled value as it is, so dividing back
            ' returns the input without rounding.
            Select Case p_HasuShori
                Case CkrCmn.KrsEnm.KRS_HASUSHORI.KIRISUTE
                    absoluteValue = Math.Floor(absoluteValue)
                Case CkrCmn.KrsEnm.KRS_HASUSHORI.SISYAGONYU
                    ' AwayFromZero makes 2.5 round to 3, where the default banker's rounding would
                    ' give 2.
                    absoluteValue = Math.Round(absoluteValue, MidpointRounding.AwayFromZero)
                Case CkrCmn.KrsEnm.KRS_HASUSHORI.KIRIAGE
                    absoluteValue = Math.Ceiling(absoluteValue)
            End Select
            absoluteValue = absoluteValue / CType(Math.Pow(10, shiftLength), Decimal)
        End If

        If isMinus Then
            roundedValue = absoluteValue * -1
        Else
            roundedValue = absoluteValue
        End If

        Dim t As Type = GetType(TOutput)
        Dim result As Object = roundedValue
        If result Is Nothing AndAlso t.IsValueType Then
            Return Nothing
        Else
            Return CType(result, TOutput)
        End If
    End Function
    ''' <summary>
    ''' 丸め処理
    ''' </summary>
    ''' <param name="p_decValue">丸め対象値</param>
    ''' <param name="p_intMode">丸めモード</param>
    ''' <param name="p_intType">丸め区分</param>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RoundEx(ByVal p_decValue As Decimal, ByVal p_intMode As ENM_ROUND_MODE, ByVal p_intType As CkrCmn.KrsEnm.KRS_HASUSHORI, ByVal parameter As Integer) As Decimal
        ' Decimal-only entry that fixes both type parameters to Decimal, so callers need no
        ' generic arguments.
        Return RoundEx(Of Decimal, Decimal)(p_decValue, p_intMode, p_intType, parameter)
    End Function

#Region " SQL "

    'サブ関数
    '抽出SQL作成に使用
    Public Shared Function Code_Format(p_intLen As Integer, p_strName As String) As String

        Dim strFormat As String = ""
        strFormat = strFormat.PadLeft(p_intLen, "0"c)

        ' Builds a T-SQL expression that zero-pads a column to p_intLen characters: for 4 and
        ' "code" it yields RIGHT('0000' + CONVERT(varchar, code), 4), turning 12 into "0012" and
        ' 12345 into "2345". p_strName is inserted verbatim, so it must be a valid column
        ' expression.
        Return "RIGHT('" & strFormat & "' + CONVERT(varchar, " & p_strName & "), " & p_intLen & ")"

    End Function

    ''' <summary>
    ''' 日付値が未定または規定値（1900/01/01）の場合、空白を返す
    ''' </summary>
    ''' <param name="p_objDate">対象値</param>
    ''' <returns>空白（未定または規定値の場合）</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertDateValue(ByVal p_objDate As Object) As String

        Dim strDefaultDate As String = ""
        ' DBNull yields an empty result, while Nothing passes this test and CDate turns it into
        ' Date.MinValue, formatted "0001/01/01". The invariant format keeps the slash literal so
        ' the text compares reliably with STR_DEFAULT_DATE.
        If p_objDate IsNot DBNull.Value Then
            strDefaultDate = CDate(p_objDate).ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        ' Only an exact match with the default date, time of day ignored by the format, is
        ' blanked; any other date, earlier ones included, is returned as text.
        If strDefaultDate = STR_DEFAULT_DATE Then
            Return String.Empty
        End If

        Return strDefaultDate

    End Function

    ''' <summary>
    ''' 日付値が未定または規定値（1900/01/01）の場合、DBNULLを返す
    ''' </summary>
    ''' <param name="p_objDate">対象値</param>
    ''' <param name="p_blnRetVal">規定値有のとき、True：規定値（1900/01/01）を返す、False：DBNULLを返す</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertDateValue(ByVal p_objDate As Object, ByVal p_blnRetVal As Boolean) As Object

        Dim RetVal As Object = DBNull.Value
        Dim strDefaultDate As String = ""

        If p_objDate IsNot DBNull.Value Then
            strDefaultDate = CDate(p_objDate).ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        ' An empty string here arises only from DBNull, so DBNull and the default date are treated
        ' alike: p_blnRetVal True gives the default as a Date, False gives DBNull.
        If String.IsNullOrEmpty(strDefaultDate) OrElse strDefaultDate = STR_DEFAULT_DATE Then
            If p_blnRetVal Then
                RetVal = Date.ParseExact(STR_DEFAULT_DATE, "yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)
            Else
                RetVal = DBNull.Value
            End If
        Else
            ' Other values are returned as passed, not converted, so a string input stays a
            ' string.
            RetVal = p_objDate
        End If

        Return RetVal

    End Function

#End Region

#Region " 日付チェック "


    Public Shared Function CheckDateTimeValue(ByRef p_txtDate As XamDateTimeEditor, Optional ByVal p_strItemName As String = "日付") As Boolean

        ' For a stand-alone editor an empty value counts as an error, so the field is required;
        ' each failure shows its message and returns True, and the range test runs only for a
        ' valid value.
        If IsNothing(p_txtDate.Value) OrElse p_txtDate.Value Is DBNull.Value Then
            ElrezoMessage.ShowInfomation($"{p_strItemName}が未入力です。")
            Return True
        End If

        If Not p_txtDate.IsValueValid Then
            ElrezoMessage.ShowInfomation($"{p_strItemName}が正しく入力されていません。")
            Return True
        End If

        Return CheckDateTimeValue(CDate(p_txtDate.Value), p_strItemName)

    End Function

    ''' <summary>
    ''' 日付チェック
    ''' </summary>
    ''' <param name="p_celSubject">対象コントロール</param>
    ''' <returns>True:問題あり False:問題なし</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckDateTimeValue(ByRef p_celSubject As Cell, Optional ByVal p_strItemName As String = "日付") As Boolean

        ' Unlike the editor overload, an empty cell passes, so grid dates are optional. The cell's
        ' editor must be a XamDateTimeEditor, since a failed TryCast leaves txtDate Nothing and
        ' the next line reads its Value.
        Dim txtDate As XamDateTimeEditor = TryCast(CellValuePresenter.FromCell(p_celSubject).Editor, XamDateTimeEditor)
        If IsNothing(txtDate.Value) OrElse
            txtDate.Value Is DBNull.Value Then
            Return False
        End If
        If Not txtDate.IsValueValid Then
            ElrezoMessage.ShowInfomation($"{p_strItemName}が正しく入力されていません。")
            Return True
        End If

        Return CheckDateTimeValue(CDate(txtDate.Value), p_strItemName)

    End Function

    ''' <summary>
    ''' 日付チェック
    ''' </summary>
    ''' <param name="p_dteSubject">対象コントロール</param>
    ''' <returns>True:問題あり False:問題なし</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckDateTimeValue(ByRef p_dteSubject As DateTime, Optional ByVal p_strItemName As String = "日付") As Boolean

        Dim strMsg As String = String.Empty
        Dim isError As Boolean = False
        ' Both bounds are parsed on each call and STR_DEFAULT_DATE is read fresh, so changing it
        ' at run time moves the lower bound.
        Dim datMAXDate As Date = Date.ParseExact(STR_MAX_DATE, "yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)
        Dim datMINDate As Date = Date.ParseExact(STR_DEFAULT_DATE, "yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)

        If IsNothing(p_dteSubject) Then
            Return False
        End If

        ' The bounds are inclusive at midnight: 1900/01/01 passes, yet 2099/12/31 10:00 fails
        ' because it is later than 2099/12/31 00:00. isError stops the second test once the first
        ' has failed, so at most one message shows.
        If Not isError AndAlso p_dteSubject < datMINDate Then
            strMsg = $"{p_strItemName}が最小値を超えています。"
            strMsg &= Environment.NewLine
            strMsg &= Environment.NewLine
            strMsg &= $"入力できる下限は「{STR_DEFAULT_DATE}」までです。"
            isError = True
        End If

        If Not isError AndAlso p_dteSubject > datMAXDate Then
            strMsg = $"{p_strItemName}が最大値を超えています。"
            strMsg &= Environment.NewLine
            strMsg &= Environment.NewLine
            strMsg &= $"入力できる上限は「{STR_MAX_DATE}」までです。"
            isError = True
        End If

        If isError Then
            ElrezoMessage.ShowInfomation(strMsg)
        End If

        Return isError

    End Function

    ''' <summary>
    ''' Returns True only when the start is strictly later than the end, so equal dates pass, and
    ''' so does an empty end.
    ''' </summary>
    Public Shared Function CompareDateTimeValue(ByVal p_txtStartDate As XamDateTimeEditor, p_txtEndDate As XamDateTimeEditor, Optional ByVal p_strStartName As String = "開始日", Optional ByVal p_strEndName As String = "終了日") As Boolean

        Dim isError As Boolean = False

        ' AndAlso skips the comparison when the end is Nothing. A Nothing start goes through CDate
        ' as Date.MinValue and so never exceeds the end, while DBNull in either editor makes CDate
        ' throw InvalidCastException.
        If Not IsNothing(p_txtEndDate.Value) AndAlso CDate(p_txtStartDate.Value) > CDate(p_txtEndDate.Value) Then
            ElrezoMessage.ShowInfomation($"{p_strStartName}が、{p_strEndName}を超えています。")
            isError = True
        End If

        Return isError

    End Function

    ''' <summary>
    ''' 開始日と終了日比較
    ''' </summary>
    ''' <param name="p_celStartDate">開始日</param>
    ''' <param name="p_celEndDate">終了日</param>
    ''' <returns>True:問題あり False:問題なし</returns>
    ''' <remarks></remarks>
    Public Shared Function CompareDateTimeValue(ByVal p_celStartDate As Cell, p_celEndDate As Cell, Optional ByVal p_strStartName As String = "開始日", Optional ByVal p_strEndName As String = "終了日") As Boolean

        ' If either cell's editor is not a XamDateTimeEditor, the pair is reported as having no
        ' problem, without any comparison.
        Dim txtStartDate As XamDateTimeEditor = TryCast(CellValuePresenter.FromCell(p_celStartDate).Editor, XamDateTimeEditor)
        If IsNothing(txtStartDate) Then
            Return False
        End If

        Dim txtEndDate As XamDateTimeEditor = TryCast(CellValuePresenter.FromCell(p_celEndDate).Editor, XamDateTimeEditor)
        If IsNothing(txtEndDate) Then
            Return False
        End If

        Return CompareDateTimeValue(txtStartDate, txtEndDate, p_strStartName, p_strEndName)

    End Function

#End Region

#Region " ファイル関連 "

    Public Shared Function CheckFileUnLocked(ByVal strTargetFile As String) As Boolean
        Try
            ' Returns True only when IsFileUnLocked reports the file free; a locked file shows a
            ' close-and-retry message naming the path, and any exception is shown as an error.
            ' Both failure paths return False.
            If Not COMLIBRARY.ComFunc.MdlFile.IsFileUnLocked(strTargetFile) Then
                ElrezoMessage.ShowInfomation(
                    "出力先に存在するファイルは、別のプログラムによって" + vbCrLf +
                    "開かれています。" + vbCrLf +
                    vbCrLf +
                    "出力先のファイルを閉じてから、再度実行してください。" + vbCrLf +
                    vbCrLf +
                    "→ " + strTargetFile + vbCrLf)

                Return False
            End If

        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
            Return False
        End Try

        'ファイルがロックされていない場合
        Return True
    End Function

#End Region

#Region " マスター取得 "

    Private Shared Function GetCmnMasterScaler(ByVal strSql As String) As String
        ' Each lookup opens a new DataConnection on the common connection string, and the scalar
        ' goes through CnvCStr, so a Nothing or DBNull result comes back as an empty string.
        Dim conMaster As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringCom)
        Return CnvCStr(conMaster.ExecuteScaler(strSql), "")
    End Function

    Public Shared Function GetKojiName_KF22(ByVal KojiCode As Integer) As String
        ' Codes are Integers interpolated into the SQL text, so only their digits reach the query.
        Dim strSql As String = $"select 工事名 from KF22 where 工事コード={KojiCode}"
        Return GetCmnMasterScaler(strSql)
    End Function

    Public Shared Function GetKojiRyakuName_KF22(ByVal KojiCode As Integer) As String
        Dim strSql As String = $"select 略名称 from KF22 where 工事コード={KojiCode}"
        Return GetCmnMasterScaler(strSql)
    End Function

    '基本マスター取得
    Private Shared Function GetCkrMasterScaler(ByVal strSql As String) As String
        ' Same pattern on ConnectionStringKei; the KF10, KF12, KF13, KF20 and KF21 lookups use it,
        ' while KF22 uses the common connection.
        Dim conMaster As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKei)
        Return CnvCStr(conMaster.ExecuteScaler(strSql), "")
    End Function

    Public Shared Function GetKamokuCode_KF10(ByVal NaibuKamokuCode As Integer) As Integer
        Dim strSql As String = $"select 科目コード from KF10 where 内部科目コード={NaibuKamokuCode}"
        ' A missing row gives an empty string, which CnvCInt turns into 0, so 0 also means not
        ' found.
        Return CnvCInt(GetCkrMasterScaler(strSql))
    End Function

    Public Shared Function GetNaibuKamokuCode_KF10(ByVal KamokuCode As Integer) As Integer
        Dim strSql As String = $"select 内部科目コード from KF10 where 科目コード={KamokuCode}"
        Return CnvCInt(GetCkrMasterScaler(strSql))
    End Function

    Public Shared Function GetKamokuName_KF10(ByVal KamokuCode As Integer, Optional ByVal GetNaibuKamokuMode As Boolean = True) As String
        Dim strSql As String
        ' GetNaibuKamokuMode defaults to True, so by default KamokuCode is matched against 内部科目コード
        ' rather than 科目コード.
        If GetNaibuKamokuMode Then
            strSql = $"select 科目名 from KF10 where 内部科目コード={KamokuCode}"
        Else
            strSql = $"select 科目名 from KF10 where 科目コード={KamokuCode}"
        End If
        Return GetCkrMasterScaler(strSql)
    End Function

    Public Shared Function GetHojoName_KF12(ByVal NaibuKamokuCode As Integer, ByVal HojoCode As Integer) As String
        Dim strSql As String
        ' The KF10 count acts as a guard: when NaibuKamokuCode has no KF10 row, KF12 is never
        ' queried and an empty string returns. CInt of the count text works because COUNT always
        ' yields a number.
        Dim strCnt As String = ElrezoFunc.GetCkrMasterScaler($"select count(内部科目コード) from KF10 where 内部科目コード={NaibuKamokuCode}")
        Dim i As Integer = CInt(strCnt)
        If i > 0 Then
            strSql = $"select 補助名称 from KF12 where 内部科目コード={NaibuKamokuCode} and 補助コード={HojoCode}"
            Return GetCkrMasterScaler(strSql)
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Function GetHojoRyakuName_KF12(ByVal NaibuKamokuCode As Integer, ByVal HojoCode As Integer) As String

        Dim strSql As String
        ' Same KF10 guard as GetHojoName_KF12, returning 略名称 instead of 補助名称.
        Dim strCnt As String = ElrezoFunc.GetCkrMasterScaler($"select count(内部科目コード) from KF10 where 内部科目コード={NaibuKamokuCode}")
        Dim i As Integer = CInt(strCnt)
        If i > 0 Then
            strSql = $"select 略名称 from KF12 where 内部科目コード={NaibuKamokuCode} and 補助コード={HojoCode}"
            Return GetCkrMasterScaler(strSql)
        Else
            Return String.Empty
        End If

    End Function

    Public Shared Function GetHattyushaName_KF13(ByVal HattyushaCode As Integer) As String
        Dim strSql As String = $"select 発注者名 from KF13 where 発注者コード={HattyushaCode}"
        Return GetCkrMasterScaler(strSql)
    End Function

    Public Shared Function GetGyoshuName_KF20(ByVal GyoshuCode As Integer) As String
        Dim strSql As String = $"select 業種名 from KF20 where 業種コード={GyoshuCode}"
        Return GetCkrMasterScaler(strSql)
    End Function

    Public Shared Function GetTantoName_KF21(ByVal TantoCode As Integer) As String
        Dim strSql As String = $"select 担当者名 from KF21 where 担当者コード={TantoCode}"
        Return GetCkrMasterScaler(strSql)
    End Function

    '給与マスター取得
    Private Shared Function GetCkyMasterScaler(ByVal strSql As String) As String
        ' The SF lookups below use ConnectionStringKyu and filter by 会社コード and 処理月数 as well as the
        ' code.
        Dim conMaster As New COMLIBRARY.DataConnection(ELREZOConnectionInfo.ConnectionStringKyu)
        Return CnvCStr(conMaster.ExecuteScaler(strSql), "")
    End Function

    Public Shared Function GetShainName_SF200(ByVal CompCd As Integer, ByVal SyoriTuki As Integer, ByVal ShainCode As Integer) As String
        Dim strSql As String = $"select 社員名 from SF200 where 会社コード = {CompCd} AND 処理月数 = {SyoriTuki} AND 社員コード={ShainCode}"
        Return GetCkyMasterScaler(strSql)
    End Function

    Public Shared Function GetShozokuName_SF030(ByVal CompCd As Integer, ByVal SyoriTuki As Integer, ByVal ShozokuCode As Integer) As String
        ' ShozokuCode packs two levels: integer division and Mod by 100 split 1203 into 部コード 12
        ' and 課コード 3.
        Dim bumonCode As Integer = ShozokuCode \ 100
        Dim kaCode As Integer = ShozokuCode Mod 100
        ' The self-join fetches the row with 課コード 0 under the same 部コード and joins both names with
        ' '：'. If that row is missing, B.所属名 is NULL and, under SQL Server's default null
        ' concatenation, so is the whole name, which comes back as an empty string.
        Dim strSql As String = "SELECT B.所属名 + '：' + A.所属名 AS 所属名 FROM SF030 AS A" &
            " LEFT JOIN SF030 AS B ON A.会社コード = B.会社コード AND A.処理月数 = B.処理月数 AND A.部コード = B.部コード AND B.課コード = 0 " &
            $" WHERE A.会社コード = {CompCd} AND A.処理月数 = {SyoriTuki} AND A.部コード={bumonCode} AND A.課コード = {kaCode}"
        Return GetCkyMasterScaler(strSql)
    End Function

    Public Shared Function GetGinkoName_SF020(ByVal CompCd As Integer, ByVal SyoriTuki As Integer, ByVal GinkoCode As Integer) As String
        ' Only the row with 支店コード 0 is read, so the name returned is the bank-level entry.
        Dim strSql As String = $"select 名称 from SF020 where 会社コード = {CompCd} AND 処理月数 = {SyoriTuki} AND 銀行コード={GinkoCode} AND 支店コード=0"
        Return GetCkyMasterScaler(strSql)
    End Function

#End Region

#Region "ConvertDate"
    Public Class ConvertDate
        Public Shared Function ConvertDateToStringAuto(ByVal p_intDate As Integer, ByVal p_enmConvType As ElrezoDefinition.ENM_GNEGO_CONV, Optional ByVal p_GengouMode As Boolean = True) As String

            Try
                Dim strConvDate As String = String.Empty

                ' Era output is used only when the shared NengoKbn setting is Gengou and the
                ' caller has not passed p_GengouMode False; otherwise the western path runs.
                If ElrezoEmsInfo.NengoKbn = ElrezoDefinition.ENM_YEAR_DSP.Gengou AndAlso p_GengouMode Then
                    '元号モード
                    strConvDate = convertEra(p_intDate, p_enmConvType)
                Else
                    '西暦モード
                    Dim outdate As DateTime
                    ' p_intDate is read as yyyyMMdd: 20240401 with YearAndMonth gives "2024年4月"
                    ' and with MonthAndDayDelimiterSlash "4/1". A value that is not a real date,
                    ' such as 20240231, or a type not listed below, returns an empty string.
                    If DateTime.TryParseExact(p_intDate.ToString(), "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, outdate) Then

                        Select Case p_enmConvType
                            Case ElrezoDefinition.ENM_GNEGO_CONV.YearOnly
                                strConvDate = $"{outdate:yyyy年}"
                            Case ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonth
                                strConvDate = $"{outdate:yyyy年M月}"
                            Case ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthAndDay
                                strConvDate = $"{outdate:yyyy年M月d日}"
                            Case ElrezoDefinition.ENM_GNEGO_CONV.MonthAndDay
                                strConvDate = $"{outdate:M月d日}"
                            Case ElrezoDefinition.ENM_GNEGO_CONV.MonthAndDayDelimiterSlash
                                strConvDate = $"{outdate:M/d}"
                            Case ElrezoDefinition.ENM_GNEGO_CONV.DelimiterHyphen
                                strConvDate = $"{outdate:yyyy-M-d}"
                        End Select
                    End If
                End If

                Return strConvDate
            Catch ex As Exception
                Return String.Empty
            End Try

        End Function

        Public Shared Function convertEra(ByVal p_intDate As Integer, ByVal p_enmConvType As ElrezoDefinition.ENM_GNEGO_CONV, Optional ByRef p_conCom As COMLIBRARY.DataConnection = Nothing) As String
            Dim outdate As DateTime
            ' Checks the integer as yyyyMMdd before delegating; an invalid date gives an empty
            ' string, and p_conCom is passed through as given.
            If DateTime.TryParseExact(p_intDate.ToString(), "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, outdate) Then
                Return convertEra(outdate, p_enmConvType, p_conCom)
            Else
                Return String.Empty
            End If
        End Function

        Public Shared Function convertEra(ByVal p_datDate As Date, ByVal p_enmConvType As ElrezoDefinition.ENM_GNEGO_CONV, ByRef p_conCom As COMLIBRARY.DataConnection) As String

            Try
                Dim convdate As String = String.Empty

                ' Each CF000 row carries up to five era slots, each with a name, a year offset and
                ' an inclusive yyyyMMdd range, tried from slot 5 down to 1. Exit For leaves only
                ' the slot loop, so later rows are still checked and the last matching row decides
                ' the result.
                For Each row As DataRow In ElrezoEmsInfo.CF000.Rows
                    For iCnt As Integer = 5 To 1 Step -1

                        Dim strGengoCol As String = $"年号{iCnt}年号名称"
                        Dim strSeirekiCol As String = $"年号{iCnt}西暦変換数値"
                        Dim strSeirekiKaishiCol As String = $"年号{iCnt}西暦日付範囲開始年月日"
                        Dim strSeirekiShuryoCol As String = $"年号{iCnt}西暦日付範囲終了年月日"

                        ' A slot with an empty name is skipped before its range columns are
                        ' parsed; a named slot whose range text is not yyyyMMdd makes CnvDateToStr
                        ' throw, and the catch returns an empty string.
                        If Not String.IsNullOrEmpty(row(strGengoCol).ToString()) AndAlso
                           (p_datDate >= CnvDateToStr(row(strSeirekiKaishiCol).ToString(), "yyyyMMdd")) AndAlso
                           (p_datDate <= CnvDateToStr(row(strSeirekiShuryoCol).ToString(), "yyyyMMdd")) Then

                            If p_enmConvType = ElrezoDefinition.ENM_GNEGO_CONV.GengoOnly Then
                                convdate = row(strGengoCol).ToString()
                                Exit For
                            End If

                            ' The era year is the western year minus the slot's offset: with an
                            ' offset of 1000, 1234 gives 234. It is not zero-padded, so
                            ' YearAndMonthValue for era year 6 and April gives "604".
                            Dim era_year As Integer = p_datDate.Year - CnvCInt(row(strSeirekiCol))
                            ' Types not listed here, such as MonthAndDay, leave convdate unset for
                            ' the matching slot.
                            Select Case p_enmConvType
                                Case ElrezoDefinition.ENM_GNEGO_CONV.YearOnly
                                    'yyyy年
                                    convdate = $"{row(strGengoCol).ToString()}{era_year}年"
                                Case ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonth
                                    'yyyy年M月
                                    convdate = $"{row(strGengoCol).ToString()}{era_year}年{p_datDate.Month}月"
                                Case ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthAndDay
                                    'yyyy年M月d日
                                    convdate = $"{row(strGengoCol).ToString()}{era_year}年{p_datDate.Month}月{p_datDate.Day}日"
                                Case ElrezoDefinition.ENM_GNEGO_CONV.DelimiterHyphen
                                    'yyyy-M-d
                                    convdate = $"{row(strGengoCol).ToString()}{era_year}-{p_datDate.Month}-{p_datDate.Day}"

                                Case ElrezoDefinition.ENM_GNEGO_CONV.YearValue
                                    'yyyy
                                    convdate = $"{era_year}"
                                Case ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthDelimiterSlash
                                    'yyyy/M
                                    convdate = $"{era_year}/{p_datDate.Month}"
                                Case ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthValue
                                    'yyyyMM
                                    convdate = $"{era_year}{p_datDate.Month:00}"
                                Case ElrezoDefinition.ENM_GNEGO_CONV.YearAndMonthAndDayValue
                                    'yyyyMMdd
                                    convdate = $"{era_year}{p_datDate.Month:00}{p_datDate.Day:00}"
                            End Select
                            Exit For
                        End If
                    Next
                Next

                Return convdate
            Catch ex As Exception
                Return String.Empty
            End Try

        End Function

        Public Shared Function convertEra(ByVal strDate As String, Optional ByVal intDateKbn As Integer = 0) As String

            'R00/01/01
            '12345678910

            'R000101
            '12345678

            Dim G_STRGENGOKIGOU As String() = {" ", "M", "T", "S", "H", "R"}

            Dim strDate2 As String = String.Empty
            Dim intGengou As Integer
            Dim intyear As Integer
            Dim intmonth As Integer
            Dim intday As Integer
            Dim datdate As Date

            ' Nothing, empty or blank input returns an empty string; other input is routed by its
            ' length, and any parse failure inside is caught and returns an empty string.
            If ConvertDate.IsNull(strDate) Then
                Return ""
            End If

            Try
                Dim strWork As String = strDate
                ' JapaneseCalendar supplies era numbers and era years, while the ja-JP culture
                ' given that calendar lets the g specifier print the era name.
                Dim dtfml As System.Globalization.JapaneseCalendar = New System.Globalization.JapaneseCalendar
                Dim dtfdsp As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", False)
                dtfdsp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                strDate2 = ""

                Select Case strWork.Length
                    ' Seven characters are read as era number, two-digit era year, month and day,
                    ' and turned into western yyyyMMdd: "4310430" is era 4 year 31, April 30,
                    ' giving "20190430".
                    Case 7
                        intGengou = Integer.Parse(strWork.Substring(0, 1))
                        intyear = Integer.Parse(strWork.Substring(1, 2))
                        intmonth = Integer.Parse(strWork.Substring(3, 2))
                        intday = Integer.Parse(strWork.Substring(5, 2))
                        datdate = dtfml.ToDateTime(intyear, intmonth, intday, 0, 0, 0, 0, intGengou)
                        strDate2 = datdate.ToString("yyyyMMdd")

                    ' Eight characters are read as western yyyyMMdd and split into era parts;
                    ' intDateKbn picks the output: 0 the era number plus digits, 1 and 3 the
                    ' culture's era text via g, 2 the era letter from G_STRGENGOKIGOU. "20190430"
                    ' gives "4310430" with 0 and "H310430" with 2; a kbn outside 0 to 3 returns an
                    ' empty string.
                    Case 8
                        intyear = Integer.Parse(strWork.Substring(0, 4))
                        intmonth = Integer.Parse(strWork.Substring(4, 2))
                        intday = Integer.Parse(strWork.Substring(6, 2))
                        datdate = New Date(intyear, intmonth, intday)
                        intGengou = dtfml.GetEra(datdate)
                        intyear = dtfml.GetYear(datdate)
                        intmonth = dtfml.GetMonth(datdate)

                        Select Case intDateKbn
                            Case 0
                                'gyy MM dd
                                strDate2 = ""
                                strDate2 &= intGengou.ToString()
                                strDate2 &= intyear.ToString("00")
                                strDate2 &= intmonth.ToString("00")
                                strDate2 &= datdate.ToString("dd")
                            Case 1
                                'gyyMMdd
                                strDate2 = datdate.ToString("gyyMMdd", dtfdsp)
                            Case 2
                                'gyy MM dd
                                strDate2 = ""
                                ' G_STRGENGOKIGOU is indexed by the JapaneseCalendar era number,
                                ' index 0 being a blank placeholder; an era beyond the table
                                ' throws and the catch returns an empty string.
                                strDate2 &= G_STRGENGOKIGOU(intGengou)
                                strDate2 &= intyear.ToString("00")
                                strDate2 &= intmonth.ToString("00")
                                strDate2 &= datdate.ToString("dd")
                            Case 3
                                'gyy年MM月dd日
                                strDate2 = datdate.ToString("gyy年MM月dd日", dtfdsp)
                        End Select

                    Case 9
                        ' Nine characters are read as the slashed era form: "431/04/30" loses its
                        ' slashes to become "4310430", then gives "2019/04/30".
                        strWork = strWork.Replace("/", "")

                        If IsNothing(strWork) Then
                            strDate2 = ""
                        Else

                            intGengou = Integer.Parse(strWork.Substring(0, 1))
                            intyear = Integer.Parse(strWork.Substring(1, 2))
                            intmonth = Integer.Parse(strWork.Substring(3, 2))
                            intday = Integer.Parse(strWork.Substring(5, 2))
                            datdate = dtfml.ToDateTime(intyear, intmonth, intday, 0, 0, 0, 0, intGengou)
                            strDate2 = datdate.ToString("yyyy/MM/dd")
                        End If

                    Case 10

                        ' Ten characters are taken as western yyyy/MM/dd; convertSlash strips the
                        ' slashes, or returns an empty string for an invalid date, in which case
                        ' Substring throws and the catch returns an empty string. Outputs mirror
                        ' the eight-character case with slashes, so "2019/04/30" with kbn 2 gives
                        ' "H31/04/30".
                        strWork = ConvertDate.convertSlash(strWork)

                        If IsNothing(strWork) Then
                            strDate2 = ""
                        Else

                            intyear = Integer.Parse(strWork.Substring(0, 4))
                            intmonth = Integer.Parse(strWork.Substring(4, 2))
                            intday = Integer.Parse(strWork.Substring(6, 2))
                            datdate = New Date(intyear, intmonth, intday)
                            intGengou = dtfml.GetEra(datdate)
                            intyear = dtfml.GetYear(datdate)
                            intmonth = dtfml.GetMonth(datdate)

                            Select Case intDateKbn
                                Case 0
                                    'gyy/MM/dd
                                    strDate2 = ""
                                    strDate2 &= intGengou.ToString()
                                    strDate2 &= intyear.ToString("00")
                                    strDate2 &= "/"
                                    strDate2 &= intmonth.ToString("00")
                                    strDate2 &= "/"
                                    strDate2 &= datdate.ToString("dd")
                                Case 1
                                    'gyy/MM/dd
                                    strDate2 = datdate.ToString("gyy/MM/dd", dtfdsp)
                                Case 2
                                    'gyy/MM/dd
                                    strDate2 = ""
                                    strDate2 &= G_STRGENGOKIGOU(intGengou)
                                    strDate2 &= intyear.ToString("00")
                                    strDate2 &= "/"
                                    strDate2 &= intmonth.ToString("00")
                                    strDate2 &= "/"
                                    strDate2 &= datdate.ToString("dd")
                                Case 3
                                    'gyy年MM月dd日
                                    strDate2 = datdate.ToString("gyy年MM月dd日", dtfdsp)
                            End Select

                        End If
                    ' Lengths other than 7 to 10 return an empty string.
                    Case Else
                End Select

                Return strDate2
            Catch ex As Exception
                Return ""
            End Try

        End Function

        Public Shared Function convertSlash(ByVal strDate As String) As String
            Dim strDate2 As String = strDate
            Dim datdate As Date

            If ConvertDate.IsNull(strDate2) Then
                Return ""
            End If

            ' Toggles between the two forms: text without a slash is read as yyyyMMdd and returned
            ' as yyyy/MM/dd, so "20240401" gives "2024/04/01", while text with a slash is read as
            ' yyyy/MM/dd and returned without slashes. Text that fails to parse returns an empty
            ' string.
            If strDate2.IndexOf("/", 0) = -1 Then
                Try
                    datdate = Date.ParseExact(strDate, "yyyyMMdd", New System.Globalization.CultureInfo("ja-JP"))
                    strDate2 = datdate.ToString("yyyy/MM/dd")

                Catch ex As Exception
                    Return ""
                End Try

            Else

                Try
                    datdate = Date.ParseExact(strDate, "yyyy/MM/dd", New System.Globalization.CultureInfo("ja-JP"))
                    strDate2 = datdate.ToString("yyyyMMdd")

                Catch ex As Exception
                    Return ""
                End Try

            End If

            Return strDate2

        End Function

        Public Shared Function IsNull(ByVal strChk As String) As Boolean

            ' Nothing, empty and whitespace-only strings all count as null, so "  " returns True.
            If IsNothing(strChk) Then
                Return True
            End If

            If strChk Is String.Empty Then
                Return True
            End If

            If strChk.Trim = "" Then
                Return True
            End If

            Return False

        End Function

    End Class

#End Region


End Class
