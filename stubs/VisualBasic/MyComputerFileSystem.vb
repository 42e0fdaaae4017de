' Stand-in for one member of Visual Basic's run-time library for Mono, built into DALLAVIK only where
' the build is not on Windows: Mono's My.Computer.FileSystem.DeleteFile(file, UIOption, RecycleOption)
' calls DeleteDirectory on the file and throws. My.Computer.FileSystem here hands the two members that
' src/ calls on to the shared Microsoft.VisualBasic.FileIO.FileSystem, which works under Mono.
Imports Microsoft.VisualBasic.FileIO

Namespace My

    Partial Friend Class MyComputer

        Private ReadOnly m_FileSystem As New MyFileSystem

        Public Shadows ReadOnly Property FileSystem As MyFileSystem
            Get
                Return m_FileSystem
            End Get
        End Property

    End Class

    ''' <summary>The members of My.Computer.FileSystem that src/ calls.</summary>
    Friend Class MyFileSystem

        Public Sub DeleteFile(file As String, showUI As UIOption, recycle As RecycleOption)
            FileIO.FileSystem.DeleteFile(file, showUI, recycle)
        End Sub

        Public Sub DeleteDirectory(directory As String, showUI As UIOption, recycle As RecycleOption, onUserCancel As UICancelOption)
            FileIO.FileSystem.DeleteDirectory(directory, showUI, recycle, onUserCancel)
        End Sub

    End Class

End Namespace
