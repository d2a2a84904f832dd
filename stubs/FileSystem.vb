' Stand-in for My.Computer.FileSystem under Mono, whose DeleteFile(file, UIOption, RecycleOption)
' calls DeleteDirectory and throws for a file. It carries only the members that the forms call;
' each hands on to the runtime's own, DeleteFile to Microsoft.VisualBasic.FileIO.FileSystem.
Imports Microsoft.VisualBasic.FileIO

Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New FileSystemStandIn
    End Class

    Friend Class FileSystemStandIn
        Private ReadOnly runtime As MyServices.FileSystemProxy = New Devices.ServerComputer().FileSystem

        Public ReadOnly Property SpecialDirectories As MyServices.SpecialDirectoriesProxy
            Get
                Return runtime.SpecialDirectories
            End Get
        End Property

        Public Function FileExists(ByVal file As String) As Boolean
            Return runtime.FileExists(file)
        End Function

        Public Function GetFileInfo(ByVal file As String) As IO.FileInfo
            Return runtime.GetFileInfo(file)
        End Function

        Public Function GetTempFileName() As String
            Return runtime.GetTempFileName()
        End Function

        Public Function ReadAllText(ByVal file As String) As String
            Return runtime.ReadAllText(file)
        End Function

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            FileIO.FileSystem.DeleteFile(file, showUI, recycle)
        End Sub
    End Class
End Namespace
