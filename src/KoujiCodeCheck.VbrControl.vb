Imports CKRVBRCONTROL

Partial Public Class KoujiCodeCheck

    Partial Public Class CodeDeleteCheck

        ''' <summary>
        ''' The report control of the code-check list, created by XlsPrintMain.
        ''' </summary>
        Private Shared m_objVbrControl As ElrezoVbrControl

    End Class

End Class
