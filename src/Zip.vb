' Packs a list of files into a fresh zip archive, storing each under its directory relative to a
' root folder. ZipFolder deletes any existing archive, has AddFiles add the files, then saves;
' files outside the root are logged as warnings and skipped.
Imports Ionic.Zip

Friend Class Zip

    Private Sub New()
    End Sub

    Friend Shared Sub ZipFolder(ByVal piFolder As System.IO.DirectoryInfo, _
    ByVal piFiles As List(Of System.IO.FileInfo), ByVal piZipFile As String)

        If IO.File.Exists(piZipFile) Then IO.File.Delete(piZipFile)

        Using oLZipFile As ZipFile = New ZipFile(piZipFile)
            AddFiles(oLZipFile, piFolder, piFiles)
            oLZipFile.Save()
        End Using
    End Sub

    Private Shared Sub AddFiles(ByVal piZipFile As ZipFile, ByVal piRootFolder As System.IO.DirectoryInfo, _
    ByVal piFiles As List(Of System.IO.FileInfo))

        For Each oLFile As System.IO.FileInfo In piFiles
            ' The trailing separator keeps a sibling folder such as C:\Data2 from matching the
            ' root C:\Data.
            If oLFile.FullName.StartsWith(piRootFolder.FullName.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar) Then piZipFile.AddFile(oLFile.FullName, oLFile.DirectoryName.Substring(piRootFolder.FullName.Length)) _
            Else My.Application.Log.WriteEntry(String.Format("Skipping {0}", oLFile.FullName), TraceEventType.Warning)
        Next
    End Sub
End Class
