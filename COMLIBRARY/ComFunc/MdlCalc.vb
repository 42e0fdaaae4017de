Imports COMLIBRARY.Definition

Namespace ComFunc

    ''' <summary>
    ''' 数値変換・計算
    ''' </summary>
    Public Module MdlCalc

#Region "型変換"
        ''' <summary>
        ''' Integer型変換（Nothing・DBNull・数値以外は既定値）
        ''' </summary>
        Public Function CnvCInt(ByVal p_object As Object, Optional ByVal p_default As Integer = 0) As Integer
            If Not IsNumber(p_object) Then
                Return p_default
            End If
            Return CInt(p_object)
        End Function

        ''' <summary>
        ''' Long型変換（Nothing・DBNull・数値以外は既定値）
        ''' </summary>
        Public Function CnvCLng(ByVal p_object As Object, Optional ByVal p_default As Long = 0) As Long
            If Not IsNumber(p_object) Then
                Return p_default
            End If
            Return CLng(p_object)
        End Function

        ''' <summary>
        ''' Decimal型変換（Nothing・DBNull・数値以外は既定値）
        ''' </summary>
        Public Function CnvCDec(ByVal p_object As Object, Optional ByVal p_default As Decimal = 0) As Decimal
            If Not IsNumber(p_object) Then
                Return p_default
            End If
            Return CDec(p_object)
        End Function

        Private Function IsNumber(ByVal p_object As Object) As Boolean
            Return p_object IsNot Nothing AndAlso Not IsDBNull(p_object) AndAlso IsNumeric(p_object)
        End Function
#End Region

#Region "丸め"
        ''' <summary>
        ''' 丸め処理。Fix and Value keep p_intDigits decimal places, DecPoint rounds to a multiple of
        ''' 10 to the power p_intDigits. Up moves away from zero, Cut toward zero and Down toward
        ''' negative infinity: -1.5 at 0 places gives -2, -1 and -2.
        ''' </summary>
        Public Function RoundEx(ByVal p_decValue As Decimal, ByVal p_enmMode As ENM_ROUND_MODE, ByVal p_enmType As ENM_ROUND_TYPE, ByVal p_intDigits As Integer) As Decimal
            Dim intShift As Integer = If(p_enmMode = ENM_ROUND_MODE.DecPoint, -p_intDigits, p_intDigits)
            Dim decScale As Decimal = CDec(Math.Pow(10, intShift))
            Dim decValue As Decimal = p_decValue * decScale

            Select Case p_enmType
                Case ENM_ROUND_TYPE.Up
                    decValue = If(decValue < 0, Math.Floor(decValue), Math.Ceiling(decValue))
                Case ENM_ROUND_TYPE.Cut
                    decValue = Math.Truncate(decValue)
                Case ENM_ROUND_TYPE.Down
                    decValue = Math.Floor(decValue)
            End Select

            Return decValue / decScale
        End Function
#End Region

    End Module

End Namespace
