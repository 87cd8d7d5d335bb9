''' <summary>
''' Two contracts: a worker backs up a given file list for the form and offers a menu name and click
''' handler; a filter expands a file or folder into files.
''' </summary>
Public Interface IBackupWorker
    Sub BackupFiles(ByVal piForm As SelectiveBackupForm, ByVal piFiles As List(Of System.IO.FileInfo))
    Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Function MenuName() As String
End Interface

Public Interface IBackupFilter
    Function GetFilesFromFile(ByVal piFile As System.IO.FileInfo) As List(Of System.IO.FileInfo)
    Function GetFilesFromFolder(ByVal piDirectory As System.IO.DirectoryInfo) As List(Of System.IO.FileInfo)
    Function GetExtensions() As String()
End Interface
