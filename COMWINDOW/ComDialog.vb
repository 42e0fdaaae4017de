Imports System.Windows

''' <summary>
''' The suite's dialog window. Every dialog sizes to its content and opens centred on its owner
''' unless its XAML says otherwise.
''' </summary>
Public Class ComDialog
    Inherits Window

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        SizeToContent = SizeToContent.WidthAndHeight
        WindowStartupLocation = WindowStartupLocation.CenterOwner
    End Sub

End Class
