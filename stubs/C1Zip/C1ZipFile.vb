' Stand-in for ComponentOne's C1Zip (C1ZipFile, its entries), over System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Namespace C1.C1Zip

    ''' <summary>A zip file on disk; every change made through Entries is written to it at once.</summary>
    Public Class C1ZipFile
        Friend ZipPath As String
        Private ReadOnly _Entries As New C1ZipEntryCollection(Me)

        Public ReadOnly Property Entries As C1ZipEntryCollection
            Get
                Return _Entries
            End Get
        End Property

        ''' <summary>Makes a new, empty zip file (replacing one there) and opens it.</summary>
        Public Sub Create(fileName As String)
            Using New ZipArchive(File.Create(fileName), ZipArchiveMode.Create)
            End Using
            ZipPath = Path.GetFullPath(fileName)
        End Sub

        Public Sub Open(fileName As String)
            IO.Compression.ZipFile.OpenRead(fileName).Dispose()
            ZipPath = Path.GetFullPath(fileName)
        End Sub

        Public Sub Close()
            ZipPath = Nothing
        End Sub
    End Class

    ''' <summary>The entries of a zip, named with "/" between folders ("\" in a name given is read as "/").</summary>
    Public Class C1ZipEntryCollection
        Implements IEnumerable

        Private ReadOnly Owner As C1ZipFile

        Friend Sub New(owner As C1ZipFile)
            Me.Owner = owner
        End Sub

        Private Sub Use(write As Boolean, work As Action(Of ZipArchive))
            Using zip As ZipArchive = IO.Compression.ZipFile.Open(Owner.ZipPath, If(write, ZipArchiveMode.Update, ZipArchiveMode.Read))
                work(zip)
            End Using
        End Sub

        Private Shared Function Find(zip As ZipArchive, name As String) As ZipArchiveEntry
            Return zip.Entries.FirstOrDefault(Function(e) String.Equals(e.FullName, name.Replace("\"c, "/"c), StringComparison.OrdinalIgnoreCase))
        End Function

        Private Shared Function Need(zip As ZipArchive, name As String) As ZipArchiveEntry
            Dim e As ZipArchiveEntry = Find(zip, name)
            If e Is Nothing Then Throw New ArgumentException("No entry " & name & " in the zip.")
            Return e
        End Function

        Private Sub AddAs(files As String(), names As String())
            Use(True, Sub(zip)
                          For i As Integer = 0 To files.Length - 1
                              Dim old As ZipArchiveEntry = Find(zip, names(i))
                              If old IsNot Nothing Then old.Delete()
                              zip.CreateEntryFromFile(files(i), names(i).Replace("\"c, "/"c))
                          Next
                      End Sub)
        End Sub

        ''' <summary>Adds a file under its own name.</summary>
        Public Sub Add(fileName As String)
            AddAs({fileName}, {Path.GetFileName(fileName)})
        End Sub

        Public Sub Add(fileName As String, newName As String)
            AddAs({fileName}, {newName})
        End Sub

        ''' <summary>Adds a file keeping the last pathLevels folders of its path in its name.</summary>
        Public Sub Add(fileName As String, pathLevels As Integer)
            Dim folders As String() = Path.GetDirectoryName(fileName).Split(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            AddAs({fileName}, {String.Join("/", folders.Skip(Math.Max(0, folders.Length - pathLevels)).Concat({Path.GetFileName(fileName)}))})
        End Sub

        ''' <summary>Adds the files of a folder matching pattern, named from that folder down.</summary>
        Public Sub AddFolder(folder As String, Optional pattern As String = "*", Optional includeSubfolders As Boolean = True)
            Dim root As String = Path.GetFullPath(folder)
            Dim files As String() = Directory.GetFiles(root, pattern, If(includeSubfolders, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            AddAs(files, files.Select(Function(f) f.Substring(root.Length).TrimStart(Path.DirectorySeparatorChar)).ToArray())
        End Sub

        Public Function Contains(name As String) As Boolean
            Dim found As Boolean
            Use(False, Sub(zip) found = Find(zip, name) IsNot Nothing)
            Return found
        End Function

        Public Sub Remove(name As String)
            Use(True, Sub(zip) Need(zip, name).Delete())
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Dim n As Integer
                Use(False, Sub(zip) n = zip.Entries.Count)
                Return n
            End Get
        End Property

        ''' <summary>
        ''' This collection has no indexer, unlike ComponentOne's, which gives an entry by index or
        ''' by name; entries can only be reached by enumerating.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As List(Of C1ZipEntry) = Nothing
            Use(False, Sub(zip) list = zip.Entries.Select(Function(e) New C1ZipEntry(e.FullName)).ToList())
            Return list.GetEnumerator()
        End Function

        Private Shared Sub Save(entry As ZipArchiveEntry, destFile As String)
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(destFile)))
            entry.ExtractToFile(destFile, True)
        End Sub

        ''' <summary>Extracts an entry to destFile, or by its name beside the zip file.</summary>
        Public Sub Extract(name As String, Optional destFile As String = Nothing)
            Use(False, Sub(zip)
                           Dim e As ZipArchiveEntry = Need(zip, name)
                           Save(e, If(destFile, Path.Combine(Path.GetDirectoryName(Owner.ZipPath), e.FullName.Replace("/"c, Path.DirectorySeparatorChar))))
                       End Sub)
        End Sub

        ''' <summary>Extracts every entry by its name under folder, replacing files there.</summary>
        Public Sub ExtractFolder(folder As String)
            Use(False, Sub(zip)
                           For Each e As ZipArchiveEntry In zip.Entries
                               If e.Name <> "" Then Save(e, Path.Combine(folder, e.FullName.Replace("/"c, Path.DirectorySeparatorChar)))
                           Next
                       End Sub)
        End Sub
    End Class

    ''' <summary>
    ''' This entry carries only FileName, unlike ComponentOne's C1ZipEntry, which also gives sizes,
    ''' date, CRC and comment.
    ''' </summary>
    Public Class C1ZipEntry
        Public ReadOnly Property FileName As String

        Friend Sub New(fileName As String)
            Me.FileName = fileName
        End Sub
    End Class

End Namespace
