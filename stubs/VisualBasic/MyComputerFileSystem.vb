' Stand-in for one member of Mono's Microsoft.VisualBasic run-time: its
' My.Computer.FileSystem.DeleteFile(file, showUI, recycle) looks for a folder of that name and
' throws DirectoryNotFoundException instead of deleting the file. A project that calls it compiles
' this file in (<Compile Include="..\stubs\VisualBasic\MyComputerFileSystem.vb" Link="..." />);
' its My.Computer.FileSystem is then this class, which hands DeleteFile on to the run-time's
' FileIO.FileSystem.DeleteFile (which works) and the other members to the run-time's own object.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As FileSystemStandIn
            Get
                Return New FileSystemStandIn(MyBase.FileSystem)
            End Get
        End Property
    End Class

    Friend Class FileSystemStandIn
        Private ReadOnly _runtime As Microsoft.VisualBasic.MyServices.FileSystemProxy

        Public Sub New(ByVal runtime As Microsoft.VisualBasic.MyServices.FileSystemProxy)
            _runtime = runtime
        End Sub

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As FileIO.UIOption, ByVal recycle As FileIO.RecycleOption)
            FileIO.FileSystem.DeleteFile(file, showUI, recycle)
        End Sub

        Public Function GetFiles(ByVal directory As String) As ObjectModel.ReadOnlyCollection(Of String)
            Return _runtime.GetFiles(directory)
        End Function
    End Class
End Namespace
