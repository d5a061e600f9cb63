' Stand-in for the COM class Scripting.FileSystemObject (Microsoft Scripting Runtime, scrrun.dll),
' which clsRecipe_by_air uses to move converted .RCP recipes to RCP_BACKUP. Only the members it
' calls, done on the real file system through System.IO.
Namespace Global.Scripting
    Public Interface FileSystemObject
        Function FolderExists(ByVal FolderSpec As String) As Boolean
        Sub CreateFolder(ByVal Path As String)
        Sub MoveFile(ByVal Source As String, ByVal Destination As String)
    End Interface

    Public Class FileSystemObjectClass
        Implements FileSystemObject

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean Implements FileSystemObject.FolderExists
            Return IO.Directory.Exists(FolderSpec)
        End Function

        Public Sub CreateFolder(ByVal Path As String) Implements FileSystemObject.CreateFolder
            IO.Directory.CreateDirectory(Path)
        End Sub

        Public Sub MoveFile(ByVal Source As String, ByVal Destination As String) Implements FileSystemObject.MoveFile
            IO.File.Move(Source, Destination)
        End Sub
    End Class
End Namespace
