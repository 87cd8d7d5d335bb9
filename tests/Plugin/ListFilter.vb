Imports System.IO

''' <summary>
''' A .LST file lists file names, one a line, relative to its own folder.
''' </summary>
Public Class ListFilter
    Implements IBackupFilter

    Public Function GetFilesFromFile(ByVal piFile As FileInfo) As List(Of FileInfo) Implements IBackupFilter.GetFilesFromFile
        Return File.ReadAllLines(piFile.FullName).Select(Function(l) New FileInfo(Path.Combine(piFile.DirectoryName, l))).ToList()
    End Function

    Public Function GetFilesFromFolder(ByVal piDirectory As DirectoryInfo) As List(Of FileInfo) Implements IBackupFilter.GetFilesFromFolder
        Return New List(Of FileInfo)
    End Function

    Public Function GetExtensions() As String() Implements IBackupFilter.GetExtensions
        Return New String() {".LST"}
    End Function

End Class
