' Stand-in for the Windows shell's COM library (Shell32), which is not on this machine:
' only the members the updater calls. A zip file opens as a folder, and CopyHere
' unpacks its items into the target folder with System.IO.Compression.
Imports System.IO.Compression

Public Class Shell

    Public Function [NameSpace](path As Object) As Folder
        Return New Folder(CStr(path))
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

    Public Sub CopyHere(items As Folder, Optional options As Object = Nothing)
        ZipFile.ExtractToDirectory(items.Path, Path)
    End Sub

End Class
