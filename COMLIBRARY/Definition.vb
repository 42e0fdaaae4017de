''' <summary>
''' 共通定義
''' </summary>
Public Class Definition

    ''' <summary>
    ''' 丸めモード（丸める桁の決め方）
    ''' </summary>
    Public Enum ENM_ROUND_MODE
        ''' <summary>小数点以下の桁数</summary>
        Value
        ''' <summary>整数部の桁位置（10のべき乗）</summary>
        DecPoint
        ''' <summary>有効桁数</summary>
        DecPosition
        ''' <summary>小数点以下の桁数で固定</summary>
        Fix
    End Enum

    ''' <summary>
    ''' 丸め区分
    ''' </summary>
    Public Enum ENM_ROUND_TYPE
        ''' <summary>切り上げ（0から遠ざける）</summary>
        Up
        ''' <summary>切り捨て（0に近づける）</summary>
        Cut
        ''' <summary>負の無限大方向へ</summary>
        Down
    End Enum

End Class
