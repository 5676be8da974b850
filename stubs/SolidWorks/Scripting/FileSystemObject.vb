' Stand-in for Windows' scripting runtime (Scripting.FileSystemObject), as far as the add-in calls it.
Namespace Scripting

    ''' <summary>Answers whether files and folders exist; Windows paths ("C:\Lib\x.mdb") are read with "/" where that is the separator.</summary>
    Public Class FileSystemObject
        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return IO.File.Exists(Native(FileSpec))
        End Function

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return IO.Directory.Exists(Native(FolderSpec))
        End Function

        Private Shared Function Native(ByVal path As String) As String
            If path Is Nothing Then Return ""
            If IO.Path.DirectorySeparatorChar = "/"c Then Return path.Replace("\"c, "/"c)
            Return path
        End Function
    End Class

End Namespace
