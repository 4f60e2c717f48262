' Stand-in for the host's file helper (the global FileSys), over System.IO, on paths as HostProject.LocalPath maps them.
Partial Public Class FileSysHelper
    Public Function FileExists(file As String) As Boolean
        Return IO.File.Exists(HostProject.LocalPath(file))
    End Function

    Public Function ReadAllText(file As String, encoding As Text.Encoding) As String
        Return IO.File.ReadAllText(file, encoding)
    End Function

    ''' <summary>Deletes a file; the stand-in has no recycle bin, so it is deleted for good.</summary>
    Public Sub DeleteFile(file As String, Optional showUI As FileIO.UIOption = FileIO.UIOption.OnlyErrorDialogs, Optional recycle As FileIO.RecycleOption = FileIO.RecycleOption.DeletePermanently)
        IO.File.Delete(file)
    End Sub

    Public Sub CreateDirectory(dir As String)
        IO.Directory.CreateDirectory(HostProject.LocalPath(dir))
    End Sub

    ''' <summary>Copies a folder with its files and subfolders into dest.</summary>
    Public Sub CopyDirectory(source As String, dest As String, overwrite As Boolean)
        IO.Directory.CreateDirectory(dest)
        For Each f As String In IO.Directory.GetFiles(source)
            IO.File.Copy(f, IO.Path.Combine(dest, IO.Path.GetFileName(f)), overwrite)
        Next
        For Each d As String In IO.Directory.GetDirectories(source)
            CopyDirectory(d, IO.Path.Combine(dest, IO.Path.GetFileName(d)), overwrite)
        Next
    End Sub

    Public Function DirectoryExists(dir As String) As Boolean
        Return IO.Directory.Exists(HostProject.LocalPath(dir))
    End Function

    Public Sub CopyFile(source As String, dest As String)
        IO.File.Copy(HostProject.LocalPath(source), HostProject.LocalPath(dest))
    End Sub
End Class
