' Stand-in for the host's file helper (the global FileSys), over System.IO.
Partial Public Class FileSysHelper
    Public Function FileExists(file As String) As Boolean
        Return IO.File.Exists(file)
    End Function

    Public Function ReadAllText(file As String, encoding As Text.Encoding) As String
        Return IO.File.ReadAllText(file, encoding)
    End Function

    ''' <summary>Deletes a file; the stand-in has no recycle bin, so it is deleted for good.</summary>
    Public Sub DeleteFile(file As String, Optional showUI As FileIO.UIOption = FileIO.UIOption.OnlyErrorDialogs, Optional recycle As FileIO.RecycleOption = FileIO.RecycleOption.DeletePermanently)
        IO.File.Delete(file)
    End Sub

    Public Sub CreateDirectory(dir As String)
        IO.Directory.CreateDirectory(dir)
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
End Class
