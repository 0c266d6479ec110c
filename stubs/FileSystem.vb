' Stand-in for one member of Visual Basic's run-time library. Under Mono,
' My.Computer.FileSystem.DeleteFile(path, UIOption, RecycleOption) throws DirectoryNotFoundException
' (it deletes through DeleteDirectory), while Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile with
' the same arguments works. My.Computer.FileSystem is shadowed by a class with just the members that
' Form1 calls, each handed on to Microsoft.VisualBasic.FileIO.FileSystem. The My namespace is the
' program's own, so src/SampleManager.vbproj compiles this file; the stubs library leaves it out.
Imports System.Collections.ObjectModel
Imports Microsoft.VisualBasic.FileIO

Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New ComputerFileSystem
    End Class

    Friend Class ComputerFileSystem
        Public ReadOnly Property Drives As ReadOnlyCollection(Of IO.DriveInfo)
            Get
                Return Microsoft.VisualBasic.FileIO.FileSystem.Drives
            End Get
        End Property

        Public Function GetDirectories(directory As String) As ReadOnlyCollection(Of String)
            Return Microsoft.VisualBasic.FileIO.FileSystem.GetDirectories(directory)
        End Function

        Public Sub RenameFile(file As String, newName As String)
            Microsoft.VisualBasic.FileIO.FileSystem.RenameFile(file, newName)
        End Sub

        Public Sub RenameDirectory(directory As String, newName As String)
            Microsoft.VisualBasic.FileIO.FileSystem.RenameDirectory(directory, newName)
        End Sub

        Public Sub DeleteFile(file As String, showUI As UIOption, recycle As RecycleOption)
            Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(file, showUI, recycle)
        End Sub

        Public Sub DeleteDirectory(directory As String, showUI As UIOption, recycle As RecycleOption)
            Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(directory, showUI, recycle)
        End Sub
    End Class
End Namespace
