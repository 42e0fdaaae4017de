''' <summary>
''' Holds an ElrezoConfigSetting built from an empty string; no members use it yet.
''' </summary>
Public Class CkrUserConfig
    Private m_Config As ElrezoConfigSetting

    Public Sub New()
        m_Config = New ElrezoConfigSetting(String.Empty)

    End Sub


#Region "Methods ver10"

#End Region


End Class
