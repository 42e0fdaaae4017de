''' <summary>
''' Exception whose constructor also passes its message to ElrezoMessage.ShowInfomation, even before
''' any Throw.
''' </summary>
Class DbInfoFileErrorException
    Inherits Exception

    Public Sub New(msg As String)
        MyBase.New(msg)
        ElrezoMessage.ShowInfomation(msg)
    End Sub

End Class
