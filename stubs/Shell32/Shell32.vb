' Stand-in for the Windows shell's COM library (Shell32), which is not on this machine:
' only the members the updater calls. A folder, or a file named .zip, opens as a folder, and CopyHere
' unpacks the zip's items into the target folder with System.IO.Compression.
Imports System.IO.Compression

Public Class Shell

    Public Function [NameSpace](path As Object) As Folder
        Dim full As String = IO.Path.GetFullPath(path)
        If Not IO.Directory.Exists(full) AndAlso Not full.EndsWith(".zip", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return New Folder(full)
    End Function

End Class

Public Class Folder

    Private ReadOnly Path As String

    Public Sub New(path As String)
        Me.Path = path
    End Sub

    Public ReadOnly Property Items As Folder
        Get
            Return Me
        End Get
    End Property

    ' The top-level items: a folder's entries, or the first parts of the zip's entry names.
    Public ReadOnly Property Count As Integer
        Get
            If IO.Directory.Exists(Path) Then Return IO.Directory.GetFileSystemEntries(Path).Length
            Using archive = ZipFile.OpenRead(Path)
                Return archive.Entries.Select(Function(entry) entry.FullName.Split("/"c)(0)).Distinct().Count()
            End Using
        End Get
    End Property

    Public Sub CopyHere(items As Folder, Optional options As Object = Nothing)
        ZipFile.ExtractToDirectory(items.Path, Path)
    End Sub

End Class
