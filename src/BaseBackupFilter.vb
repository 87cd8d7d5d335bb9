Imports System.IO

''' <summary>
''' The filter for a folder, and for a file that no other filter claims: a folder gives every
''' file under it, subfolders included, and a file gives itself.
''' </summary>
Public Class BaseBackupFilter
    Implements IBackupFilter

    Public Function GetFilesFromFile(ByVal piFile As FileInfo) As List(Of FileInfo) Implements IBackupFilter.GetFilesFromFile
        Return New List(Of FileInfo)(New FileInfo() {piFile})
    End Function

    Public Function GetFilesFromFolder(ByVal piDirectory As DirectoryInfo) As List(Of FileInfo) Implements IBackupFilter.GetFilesFromFolder
        Return New List(Of FileInfo)(piDirectory.GetFiles("*", SearchOption.AllDirectories))
    End Function

    ''' <summary>
    ''' It claims no extension, so FindFilter never picks it.
    ''' </summary>
    Public Function GetExtensions() As String() Implements IBackupFilter.GetExtensions
        Return New String() {}
    End Function

End Class
