Imports System.Windows
Imports System.Windows.Controls

Public Class CKRBASELIBConfig
    Implements IDisposable

    Const STR_BASELIB_CONFIG_NAME As String = "DALLAVIK.config"

    ''' <summary>
    ''' These public instance fields are the persisted settings. Both WriteSettingXML and
    ''' GetBaseLibConfigValue find them by reflection (public, instance, declared on this class
    ''' only), and each one is stored under its own field name. Adding a public field here adds a
    ''' setting, and renaming one loses the value stored under the old name.
    ''' </summary>
    Public FUELCODE_FieldWidth As Double
    Public FUELNAME_FieldWidth As Double
    Public FUELUNIT_FieldWidth As Double
    Public FUELCUTCOEFFICIENT_FieldWidth As Double

    ''' <summary>
    ''' These are also Double, so they are written with ToString and read back through the CDbl
    ''' branch, the same as the widths above.
    ''' </summary>
    Public DIALOG_TOP As Double
    Public DIALOG_LEFT As Double

    ''' <summary>
    ''' Loads the stored values straight away, so a new instance already holds what is in the file.
    ''' Fields with no stored key keep their defaults (0 for Double).
    ''' </summary>
    Public Sub New()
        GetBaseLibConfigValue()
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        '破棄します。
    End Sub

#Region "コンフィグファイル出力"
    '相対パス
    Public Sub WriteSettingXML()
        ' An exception raised while any field is being written is reported, and the method stops.
        ' Save is called only after the loop, and auto-save is turned off, so none of the values
        ' from that call reach the file.
        Try
            Dim cs As New ElrezoConfigSetting(CKRBASELIBConfig.STR_BASELIB_CONFIG_NAME)

            '自動保存は設定時にせずに、後でSave
            cs.IsAlwaysSave = False
            'クラスの中身を書き出し
            Dim memberInf As Reflection.FieldInfo() = Me.GetType().GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            ' Each field is stored as the text from ToString, which is the form
            ' GetBaseLibConfigValue parses back. For example, a Double of 120.5 is stored as
            ' "120.5" under the key FUELCODE_FieldWidth.
            For Each member As Reflection.MemberInfo In memberInf
                Dim value As Object = Me.GetType().InvokeMember(member.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.GetField, Nothing, Me, Nothing)
                cs.SetValue(member.Name, value.ToString())
            Next

            '設定を保存
            cs.Save()

            cs = Nothing
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub
#End Region

#Region "コンフィグファイル読込"
    '相対パス
    Public Sub GetBaseLibConfigValue()
        Try
            Dim cs As New ElrezoConfigSetting(CKRBASELIBConfig.STR_BASELIB_CONFIG_NAME)
            Dim member As Reflection.FieldInfo
            Dim value As Object
            For Each member In Me.GetType().GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
                '設定から値を取得
                value = cs.GetValue(member.Name)
                ' If the file has no entry for a field name, that field keeps its current value.
                If value IsNot Nothing Then
                    '文字列から値への変換
                    '値が変換できない場合はエラーとする。
                    Dim val As Object = Nothing
                    ' The conversion is chosen by the field type's short name. Boolean is True
                    ' only for the exact text "True". Visibility maps "Visible" to Visible and any
                    ' other text to Collapsed. CInt and CDbl throw on non-numeric text, and the
                    ' catch then ends the whole load, so later fields stay unread. A type not
                    ' listed here leaves val as Nothing, and SetValue then resets the field to its
                    ' default.
                    Select Case member.FieldType.Name
                        Case "Boolean"
                            val = If(CStr(value) = "True", True, False)
                        Case "Visibility"
                            val = If(CStr(value) = "Visible", Visibility.Visible, Visibility.Collapsed)
                        Case "Int32"
                            val = CInt(value)
                        Case "Double"
                            val = CDbl(value)
                        Case "DataGridLength"
                            val = If(value Is Nothing, New DataGridLength(), CType(value, DataGridLength))
                        Case "DataGridLengthUnitType"
                            ' Text that matches none of these five names leaves val as Nothing.
                            Select Case value.ToString()
                                Case "Auto"
                                    val = DataGridLengthUnitType.Auto
                                Case "Pixel"
                                    val = DataGridLengthUnitType.Pixel
                                Case "SizeToCells"
                                    val = DataGridLengthUnitType.SizeToCells
                                Case "SizeToHeader"
                                    val = DataGridLengthUnitType.SizeToHeader
                                Case "Star"
                                    val = DataGridLengthUnitType.Star
                            End Select
                    End Select

                    '取得できた場合クラスにのみセット
                    member.SetValue(Me, val)
                End If
            Next
            cs = Nothing
        Catch ex As Exception
            ElrezoMessage.ShowErrorMessage(ex, "")
        End Try
    End Sub

#End Region
End Class
